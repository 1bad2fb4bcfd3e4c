' Reprints a summary-price job order from the front end and serves the web-service steps that
' fetch, finalise and direct-print job-order lines by print number. RePrintOrderSummaryPrice fills
' a printer-detail temp table for the transaction and reads the order rows back, retrying both
' steps together. It then prints up to two summary slips, drops the temp table and may notify the
' front print manager. WebService_GetOrderSummaryPriceListFromDB groups stored job-order lines by
' PrintNo into printer layout entries. It also returns the PrintNo values as a comma-separated
' string, which has the form WebService_MoveFinishJobOrderToRealTable and
' WebService_PrintJobOrderToPrinterName take as their group argument. Every database call goes
' through the shared clsVariable.POSDBUtil and clsVariable.POSConn.
Imports MySql.Data.MySqlClient
Imports POSDBSQLFront.POSUtilSQL
Imports pRoMiSeUtil.pRoMiSeUtil
Imports pRoMiSeProgramProperty.ProgramPropertyFunction
Imports pRoMiSeProgramProperty.ProgramPropertyStructure
Imports POSPrintJobOrder.JobOrderSQL
Imports POSDBSQLFront.POSManageTransaction
Imports POSDBSQLFront.POSShopProperty
Imports POSOrderProcessSQL.OrderProcessSQL
Imports FrontUtil
Imports FrontUtil.clsUtilData
Imports POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage
Imports POSPrintJobOrder.PrintJobOrderModule

Partial Public Class POSPrintJobOrder

    'Print Job Order ใบสรุป ราคาสินค้าทั้งหมด
    Public Function RePrintOrderSummaryPrice(ByVal transID As Integer, ByVal comID As Integer, ByVal strOrderID As String _
                                             , ByVal saleMode As Integer _
                                             , ByVal tableID As Integer, ByVal strTableNo As String, ByVal noCustomer As Integer, ByVal customerName As String _
                                             , ByVal orderStaffID As Integer, ByVal orderStaffCode As String, ByVal orderStaffFirstName As String, ByVal orderStaffLastName As String, ByVal currentSaleDate As Date _
                                             , ByVal orderFromComID As Integer, ByVal frontFunctionID As Integer _
                                             , ByVal isSplitTransaction As Boolean, ByVal noSubmitOrder As Integer _
                                             , ByVal isFromTempTable As Boolean _
                                             , ByRef resultText As String) As Boolean

        ' Both printer ID arrays are given zero length further down, not left as Nothing, before
        ' they are passed to the temp-table insert.
        Dim emptyExtraPrinterIDList() As String
        Dim bolFindOrderInTemp As Boolean
        Dim bolResult As Boolean
        Dim dtOrderDetail As DataTable
        Dim dtOrderForPrint As DataTable
        Dim dtOrderHead As DataTable

        ' Read once, before the retry loop, so every retry passes the same value to
        ' GetOrderForPrint.
        Dim tmpProgramPropertyValue As Integer = GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 26, 0)

        ' The temp-order flag is True only when the data is not from the temp table and the sale
        ' mode is WaitFood. For example, isFromTempTable = False with WaitFood gives True, and
        ' isFromTempTable = True gives False for any sale mode. The flag reaches the insert,
        ' GetOrderForPrint and both slip calls.
        If isFromTempTable = True Then
            bolFindOrderInTemp = False
        Else
            If saleMode = POSTypeClass.SaleMode.WaitFood Then
                bolFindOrderInTemp = True
            Else
                bolFindOrderInTemp = False
            End If
        End If

        Dim emptyPrinterIDList() As String
        Dim printDate As Date
        Dim tryCount As Integer
        Dim strTableNoForMergeTable As String
        Dim receiptReferenceNo As String
        Dim OrderStaffName As String
        Dim listOfPrinterName As String
        Dim queueNo As String

        ' A blank queue number is used only for an order with a table on the main counter
        ' interface. For example, tableID = 5 on MainCounter gives "", while tableID = 0 on
        ' MainCounter still looks up the queue number.
        If tableID <> 0 And clsUtilData.POSCurrentInterface = POSTypeClass.ShopType.MainCounter Then
            queueNo = ""
        Else
            queueNo = GetTransactionQueueNo(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, isFromTempTable)
        End If

        ' Only a property value of exactly 2 looks up the bill reference number. Any other value,
        ' 1 included, leaves it blank on the slip.
        If GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, ProgramProperty.PrintBillReceiptReferenceNo, 0) = 2 Then
            receiptReferenceNo = CheckAndGetBillReceiptReferenceNo(transID, comID, currentSaleDate)
        Else
            receiptReferenceNo = ""
        End If

        'ถ้าเป็นการรวมโต๊ะ ให้แสดง Table Name ที่โดนเลือกไปรวมโต๊ะเอง
        If clsUtilData.POSMainSystemCompany = POSTypeClass.MainSystemForCompany.MainForCoffeeShop Then
            ' The helper returns an empty string unless the transaction has more than one table
            ' row.
            strTableNoForMergeTable = GetAllTableNoForMergeTable(transID, comID)
        Else
            strTableNoForMergeTable = ""
        End If

        ' The staff text is the code and first name joined by one space, or the first name alone
        ' when the format hides the code. For example, "S01" and "Ann" give "S01 Ann". The last
        ' name is never part of it.
        If jobOrderFormat.NotPrintOrderStaffCode = True Then
            OrderStaffName = orderStaffFirstName
        Else
            OrderStaffName = orderStaffCode & " " & orderStaffFirstName
        End If

        ' The print time comes from the database server clock, not the local machine.
        printDate = GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        ' Emptied here so nothing from an earlier call is left in the class-level list during this
        ' reprint.
        arrayPOSOrderToPrint.Clear()
        dtOrderHead = New DataTable
        dtOrderDetail = New DataTable
        dtOrderForPrint = New DataTable
        ' ReDim to -1 gives arrays with zero elements.
        ReDim emptyPrinterIDList(-1)
        ReDim emptyExtraPrinterIDList(-1)

        ' The outer Try covers printing and cleanup. The inner loop retries only the insert and
        ' the read. Each retry runs the insert again before reading again.
        Try
            bolResult = False
            tryCount = 0
            Do While bolResult = False
                Try
                    InsertAllTransactionDataIntoPrinterDetailTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, strOrderID _
                                                                  , emptyPrinterIDList _
                                                                  , isFromTempTable _
                                                                  , 0, "" _
                                                                  , 0 _
                                                                  , False _
                                                                  , bolFindOrderInTemp _
                                                                  , orderFromComID _
                                                                  , emptyExtraPrinterIDList _
                                                                  , 1)

                    dtOrderForPrint = GetOrderForPrint(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, strOrderID _
                                                       , clsUtilData.POSComputerProperty("RecordInOrderBook") _
                                                       , clsUtilData.POSShopProperty("HasCheckerSystem") _
                                                       , clsUtilData.POSDisplayPriceAtProductSetParent _
                                                       , clsUtilData.POSAssignSeatWhenOrder, clsUtilData.POSAssignGroupNoWhenOrder _
                                                       , orderFromComID _
                                                       , dtOrderHead, dtOrderDetail _
                                                       , isSplitTransaction _
                                                       , bolHasPrinterFromPrintByTableZone _
                                                       , tmpProgramPropertyValue _
                                                       , isFromTempTable _
                                                       , False, clsUtilData.POSComputerProperty("PrintToKitchen"), bolFindOrderInTemp _
                                                        , clsUtilData.dtOrderDetailField)

                    ' Set only after both the insert and GetOrderForPrint have returned, so a
                    ' failure in either one triggers a retry.
                    bolResult = True
                Catch ex As Exception
                    ' Each failure is logged with its retry number before the limit is checked.
                    tryCount += 1
                    InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, "Error when try to List Order For RePrintOrderSummaryPrice." & vbLf & _
                                      "Order From ComputerID = " & orderFromComID & ", TransactionID = " & transID & ", ComputerID = " & comID & " #Retry " & tryCount _
                                       & vbLf & ex.ToString)
                    ' Failures 1 and 2 loop again. The third failure gives tryCount = 3, which is
                    ' above 2, so the method gives up after three attempts in all.
                    If tryCount > 2 Then
                        ' The dialog is skipped when the code runs for the print manager, which
                        ' has no user to answer it.
                        If clsVariable.FromPrintManager = False Then
                            MessageDialog("Error when try to get list of order for reprint." & vbLf & ex.Message, "Error", MessageBoxIcon.Error)
                        End If
                        ' This return leaves the loop straight away, so the outer Catch is not run
                        ' and resultText keeps the value the caller passed in.
                        Return False
                    End If
                End Try
            Loop

            ' Properties 44 and 59 each print one summary slip when above zero, using their text
            ' value as the printer list. The two calls differ only in the True/False argument, so one
            ' reprint gives zero, one or two slips from the same order data and print time.
            If GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, ProgramProperty.PrintInquiryOrder, 0) > 0 Then
                listOfPrinterName = GetProgramPropertyTextValue(clsUtilData.POSProgramPropertyList, ProgramProperty.PrintInquiryOrder, "")
                GenerateAndPrintReceiptForPrintSummaryPrice(saleMode, transID, comID, dtOrderForPrint, dtOrderDetail, tableID, strTableNo, strTableNoForMergeTable, "", OrderStaffName, noCustomer, customerName _
                                                            , queueNo, receiptReferenceNo, listOfPrinterName, "", "", noSubmitOrder, frontFunctionID _
                                                            , isFromTempTable, printDate, orderFromComID, New DataTable, New DataTable, clsUtilData.POSCurrentDate, True, bolFindOrderInTemp)
            End If

            If GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, ProgramProperty.PrintProductPriceForCustomer, 0) > 0 Then
                listOfPrinterName = GetProgramPropertyTextValue(clsUtilData.POSProgramPropertyList, ProgramProperty.PrintProductPriceForCustomer, "")
                GenerateAndPrintReceiptForPrintSummaryPrice(saleMode, transID, comID, dtOrderForPrint, dtOrderDetail, tableID, strTableNo, strTableNoForMergeTable, "", OrderStaffName, noCustomer, customerName _
                                                            , queueNo, receiptReferenceNo, listOfPrinterName, "", "", noSubmitOrder, frontFunctionID _
                                                            , isFromTempTable, printDate, orderFromComID, New DataTable, New DataTable, clsUtilData.POSCurrentDate, False, bolFindOrderInTemp)
            End If

            ' The temp table is keyed by the ordering computer. This line is reached only when
            ' both slip calls finish without throwing.
            DropTablePrintOrderDetailTemp(clsVariable.POSDBUtil, clsVariable.POSConn, orderFromComID)
            ' The print manager is notified only when a job-order-to-DB feature is on and the call
            ' did not come from the web service.
            If clsUtilData.POSJobOrderToDBFeature <> JobOrderToDBFeature_Data.NoneFeature And Not clsVariable.FromWebService Then
                SendMessageToFrontPrintManager(transID, comID, orderFromComID, orderStaffID, tableID, "RePrintOrderSummaryPrice")
            End If
            ' An empty resultText together with True marks success.
            resultText = ""

            Return True
        Catch ex As Exception
            ' Any exception from printing, cleanup or notification lands here. The message carries
            ' the front function, the transaction and both computer IDs, and is logged before
            ' False is returned.
            resultText = "Error At ReprintJobOrderFunction(FrontFunctionID = " & frontFunctionID & ")" & vbLf & "TransactionID = " & transID & ", ComputerID = " & comID _
                            & ", Order From ComputerID = " & orderFromComID & vbLf & ex.ToString
            InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, resultText)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Works in two passes. The first pass splits the rows into one list of PrintJobOrder_Data per
    ''' PrintNo. The second pass turns each list into printer layout entries at the same index of
    ''' printJobDataList. The PrintNo values are returned in printJobDataGroupOfPrintNo, and
    ''' resultText is never written.
    ''' </summary>
    Public Function WebService_GetOrderSummaryPriceListFromDB(ByVal transID As Integer, ByVal transComID As Integer, ByVal fromComputerID As Integer _
                                                                , ByRef printJobDataList() As List(Of POSTypeClass.PrintDataListToPrinter_Data) _
                                                                , ByRef printJobDataGroupOfPrintNo As String _
                                                                , ByRef resultText As String) As Boolean
        Dim realPrintDataList() As List(Of PrintJobOrder_Data)
        Dim previousPrintNo As Integer
        Dim dtPrintOrder As DataTable
        Dim rowIndex As Integer
        Dim isRedColor As Boolean
        ' One server timestamp is taken and used for the line query.
        Dim dateBegin As Date = GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        Dim newPrintFont As Drawing.Font
        Dim printJobDataListForPrintDirectToPrinterName As POSTypeClass.PrintDataListToPrinter_Data
        Dim groupOfPrintNo As String
        Dim receiptDateText As String = FormatDateTimeForMySQL(dateBegin)
        Dim printJobOrderLogMsg As String

        ' This query runs before the Try, so an exception here goes to the caller and is neither
        ' logged nor turned into False.
        dtPrintOrder = GetPrintJobOrderLineDetailForPrint(clsVariable.POSDBUtil, clsVariable.POSConn,
                                                    transID, transComID, True, -99, dateBegin, True, "")

        groupOfPrintNo = ""

        ' With both arrays emptied first, a query with no rows gives an empty printJobDataList, an
        ' empty group string and True.
        ReDim printJobDataList(-1)
        ReDim realPrintDataList(-1)

        Try
            ' -1 is the starting value, so the first row always opens a new group as long as no
            ' PrintNo equals -1.
            previousPrintNo = -1
            For rowIndex = 0 To dtPrintOrder.Rows.Count - 1
                ' A new group starts whenever PrintNo differs from the row before, so rows must
                ' arrive grouped by PrintNo. For example, PrintNo 5, 5, 7 gives two lists and "5,
                ' 7, ". A sequence such as 5, 7, 5 would give three lists and repeat 5 in the
                ' string.
                If previousPrintNo <> dtPrintOrder.Rows(rowIndex)("PrintNo") Then
                    ' ReDim Preserve grows the array by one slot and keeps the earlier lists.
                    ReDim Preserve realPrintDataList(realPrintDataList.Length)
                    realPrintDataList(realPrintDataList.Length - 1) = New List(Of PrintJobOrder_Data)

                    groupOfPrintNo &= dtPrintOrder.Rows(rowIndex)("PrintNo") & ", "
                End If

                ' Any nonzero IsRedColor sets the red-colour flag of the line.
                If dtPrintOrder.Rows(rowIndex)("IsRedColor") = 0 Then
                    isRedColor = False
                Else
                    isRedColor = True
                End If

                ' Each row is appended to the most recently opened list, which is the group of its
                ' PrintNo.
                realPrintDataList(realPrintDataList.Length - 1).Add(PrintJobOrder_Data.NewPrintOrderData(dtPrintOrder.Rows(rowIndex)("LeftText") _
                                                                                                      , dtPrintOrder.Rows(rowIndex)("CenterText") _
                                                                                                      , dtPrintOrder.Rows(rowIndex)("RightText") _
                                                                                                      , dtPrintOrder.Rows(rowIndex)("JobOrderLineType") _
                                                                                                      , isRedColor, dtPrintOrder.Rows(rowIndex)("UseFontType")))


                previousPrintNo = dtPrintOrder.Rows(rowIndex)("PrintNo")
            Next

        Catch ex As Exception
            ' On a conversion or read error, the PrintNo values gathered so far go into the log.
            ' The method returns False with printJobDataList still empty, because it is filled
            ' only in the second pass.
            printJobOrderLogMsg = "Error At GetOrderSummaryPriceListFromDB Function. JobOrderComputerID = " & fromComputerID _
                               & ", TransactionID = " & transID & ", ComputerID = " & transComID & ", PrintNo IN (" & groupOfPrintNo & ") " & vbLf & ex.ToString
            InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, printJobOrderLogMsg)
            Return False
        End Try
        printJobOrderLogMsg = "WebService_GetOrderSummaryPriceListFromDB : Get Order Summary List From DB For TransactionID = " & transID & ", ComputerID = " & transComID
        clsUtilData.WriteJobOrderToLogFile(printJobOrderLogMsg, "", clsVariable.LogFileExtName)

        ' This one entry variable is reused for every line. Each Case overwrites it before the add
        ' at the end of the loop, except the component Case Else and the outer Case Else, which
        ' only set its PrintLineType to -100.
        printJobDataListForPrintDirectToPrinterName = New POSTypeClass.PrintDataListToPrinter_Data

        ' Second pass. Index rowIndex here is a group index, not a row number, so output list i
        ' matches input group i.
        For rowIndex = 0 To realPrintDataList.Length - 1
            ReDim Preserve printJobDataList(rowIndex)
            printJobDataList(rowIndex) = New List(Of POSTypeClass.PrintDataListToPrinter_Data)
            For Each currentOrder As PrintJobOrder_Data In realPrintDataList(rowIndex)
                ' Each line type picks a layout (left, centre, across the page, two or three
                ' columns, dot line, blank line or barcode) and a font.
                Select Case currentOrder.LineType
                    Case JobOrderLineType.TransactionName
                        printJobDataListForPrintDirectToPrinterName = POSTypeClass.PrintDataListToPrinter_Data.NewPrintReceiptDataForPrintLeft(currentOrder.PrintAtLeft, clsUtilData.POSJobOrderTransactionNameFont, False)

                    Case JobOrderLineType.HeaderDateTime
                        ' A header whose right text is empty takes the whole width. Otherwise the
                        ' date and time print as two columns.
                        If currentOrder.PrintAtRight = "" Then
                            printJobDataListForPrintDirectToPrinterName = POSTypeClass.PrintDataListToPrinter_Data.NewPrintReceiptDataForPrintAcrossPage(currentOrder.PrintAtLeft, clsUtilData.POSJobOrderHeaderFont)
                        Else
                            printJobDataListForPrintDirectToPrinterName = POSTypeClass.PrintDataListToPrinter_Data.NewPrintReceiptDataFor2Column(currentOrder.PrintAtLeft, currentOrder.PrintAtRight, clsUtilData.POSJobOrderHeaderFont)
                        End If

                    Case JobOrderLineType.TABLENAME
                        printJobDataListForPrintDirectToPrinterName = POSTypeClass.PrintDataListToPrinter_Data.NewPrintReceiptDataForPrintAcrossPage(currentOrder.PrintAtLeft, clsUtilData.POSJobOrderTransactionNameFont)

                    Case JobOrderLineType.MergeTable_LEFT
                        ' Coffee-shop systems print the merged-table text left-aligned. Other
                        ' systems centre it, both in the transaction-name font.
                        If clsUtilData.POSMainSystemCompany = POSTypeClass.MainSystemForCompany.MainForCoffeeShop Then
                            printJobDataListForPrintDirectToPrinterName = POSTypeClass.PrintDataListToPrinter_Data.NewPrintReceiptDataForPrintLeft(currentOrder.PrintAtLeft, clsUtilData.POSJobOrderTransactionNameFont, False)
                        Else
                            printJobDataListForPrintDirectToPrinterName = POSTypeClass.PrintDataListToPrinter_Data.NewPrintReceiptDataForPrintCenter(currentOrder.PrintAtLeft, POSJobOrderTransactionNameFont, False)
                        End If

                    Case JobOrderLineType.MergeTable_LeftAndRight
                        ' Coffee-shop systems use two columns in the transaction-name font. Other
                        ' systems use three columns with an empty first column and the detail
                        ' font.
                        If clsUtilData.POSMainSystemCompany = POSTypeClass.MainSystemForCompany.MainForCoffeeShop Then
                            printJobDataListForPrintDirectToPrinterName = POSTypeClass.PrintDataListToPrinter_Data.NewPrintReceiptDataFor2Column(currentOrder.PrintAtLeft, currentOrder.PrintAtRight, clsUtilData.POSJobOrderTransactionNameFont)
                        Else
                            printJobDataListForPrintDirectToPrinterName = POSTypeClass.PrintDataListToPrinter_Data.NewPrintReceiptDataFor3Column("", currentOrder.PrintAtLeft, currentOrder.PrintAtRight, clsUtilData.POSJobOrderDetailFont)
                        End If

                    ' An empty left text becomes "<COPY>". Otherwise a left-aligned "<COPY>" line
                    ' comes first. In both branches the three-column line built after End If
                    ' follows, with the left text in its middle column.
                    Case JobOrderLineType.Header_COPY
                        If currentOrder.PrintAtLeft = "" Then
                            currentOrder.PrintAtLeft = "<COPY>"
                        Else
                            printJobDataListForPrintDirectToPrinterName = POSTypeClass.PrintDataListToPrinter_Data.NewPrintReceiptDataForPrintLeft("<COPY>", POSJobOrderTransactionNameFont, False)
                            printJobDataList(rowIndex).Add(printJobDataListForPrintDirectToPrinterName)
                        End If

                        printJobDataListForPrintDirectToPrinterName = POSTypeClass.PrintDataListToPrinter_Data.NewPrintReceiptDataFor3Column("", currentOrder.PrintAtLeft, currentOrder.PrintAtRight, POSJobOrderTransactionNameFont)

                    Case JobOrderLineType.OrderDetail_THREECOLUMN
                        ' The font comes from the row's UseFontType applied to the base font
                        ' passed in, so each line type has its own base font.
                        newPrintFont = SetFontForPrintJobOrder(currentOrder.UseFontType, POSJobOrderDetailFont)
                        printJobDataListForPrintDirectToPrinterName = POSTypeClass.PrintDataListToPrinter_Data.NewPrintReceiptDataFor3Column(currentOrder.PrintAtLeft, currentOrder.PrintAtCenter, currentOrder.PrintAtRight, newPrintFont)

                    Case JobOrderLineType.COMMENT_Group_CENTER
                        newPrintFont = SetFontForPrintJobOrder(currentOrder.UseFontType, clsUtilData.POSJobOrderTransactionNameFont)
                        printJobDataListForPrintDirectToPrinterName = POSTypeClass.PrintDataListToPrinter_Data.NewPrintReceiptDataForPrintCenter(currentOrder.PrintAtCenter, newPrintFont, False)

                    Case JobOrderLineType.MESSAGE_TO_KITCHEN
                        newPrintFont = SetFontForPrintJobOrder(currentOrder.UseFontType, POSJobOrderDetailFont)
                        printJobDataListForPrintDirectToPrinterName = POSTypeClass.PrintDataListToPrinter_Data.NewPrintReceiptDataForPrintCenter(currentOrder.PrintAtCenter, newPrintFont, False)

                    ' This type is laid out exactly like OrderDetail_THREECOLUMN, as three columns
                    ' in the detail font.
                    Case JobOrderLineType.OrderDetail_ONECOLUMN_CENTER_SET_COMPONENT
                        newPrintFont = SetFontForPrintJobOrder(currentOrder.UseFontType, clsUtilData.POSJobOrderDetailFont)
                        printJobDataListForPrintDirectToPrinterName = POSTypeClass.PrintDataListToPrinter_Data.NewPrintReceiptDataFor3Column(currentOrder.PrintAtLeft, currentOrder.PrintAtCenter, currentOrder.PrintAtRight, newPrintFont)

                    Case JobOrderLineType.OrderDetail_TWOCOLUMN
                        newPrintFont = SetFontForPrintJobOrder(currentOrder.UseFontType, clsUtilData.POSJobOrderDetailFont)
                        printJobDataListForPrintDirectToPrinterName = POSTypeClass.PrintDataListToPrinter_Data.NewPrintReceiptDataFor2Column(currentOrder.PrintAtLeft, currentOrder.PrintAtRight, newPrintFont)

                    ' Summary price lines print as two columns, the same as OrderDetail_TWOCOLUMN.
                    Case JobOrderLineType.OrderSummaryPrice_TWOCOLUMN
                        newPrintFont = SetFontForPrintJobOrder(currentOrder.UseFontType, clsUtilData.POSJobOrderDetailFont)
                        printJobDataListForPrintDirectToPrinterName = POSTypeClass.PrintDataListToPrinter_Data.NewPrintReceiptDataFor2Column(currentOrder.PrintAtLeft, currentOrder.PrintAtRight, newPrintFont)

                    Case JobOrderLineType.OrderDetail_COMMENT
                        newPrintFont = SetFontForPrintJobOrder(currentOrder.UseFontType, clsUtilData.POSJobOrderCommentFont)
                        printJobDataListForPrintDirectToPrinterName = POSTypeClass.PrintDataListToPrinter_Data.NewPrintReceiptDataForPrintAcrossPage(currentOrder.PrintAtLeft, newPrintFont)

                    Case JobOrderLineType.OrderDetail_COMPONENT
                        newPrintFont = SetFontForPrintJobOrder(currentOrder.UseFontType, clsUtilData.POSJobOrderComponentFont)

                        ' Setting 1 prints the component text across the page, and setting 2 adds
                        ' its right-hand text as a second column. Any other value adds no line, as
                        ' the printer draws none.
                        Select Case clsUtilData.POSShopProperty("PrintProductComponentAmountToKitchen")
                            Case 1
                                printJobDataListForPrintDirectToPrinterName = POSTypeClass.PrintDataListToPrinter_Data.NewPrintReceiptDataForPrintAcrossPage(currentOrder.PrintAtLeft, newPrintFont)
                            Case 2
                                printJobDataListForPrintDirectToPrinterName = POSTypeClass.PrintDataListToPrinter_Data.NewPrintReceiptDataFor2Column(currentOrder.PrintAtLeft, currentOrder.PrintAtRight, newPrintFont)
                            Case Else
                                printJobDataListForPrintDirectToPrinterName.PrintLineType = -100
                        End Select

                    Case JobOrderLineType.Header_REPRINT
                        newPrintFont = SetFontForPrintJobOrder(currentOrder.UseFontType, clsUtilData.POSJobOrderDetailFont)
                        ' The centre text is wrapped in markers. For example, "REPRINT" prints as
                        ' "## REPRINT ##".
                        currentOrder.PrintAtCenter = "## " & currentOrder.PrintAtCenter & " ##"
                        printJobDataListForPrintDirectToPrinterName = POSTypeClass.PrintDataListToPrinter_Data.NewPrintReceiptDataForPrintCenter(currentOrder.PrintAtCenter, newPrintFont, False)

                    ' A DOTLINE row gives three entries: a dot line, the centred text, and a
                    ' second dot line. The first two are added here, and the last is added by the
                    ' shared check after the Select.
                    Case JobOrderLineType.DOTLINE
                        printJobDataListForPrintDirectToPrinterName = POSTypeClass.PrintDataListToPrinter_Data.NewPrintReceiptDataForDotLine(clsUtilData.POSJobOrderDetailFont)
                        printJobDataList(rowIndex).Add(printJobDataListForPrintDirectToPrinterName)

                        newPrintFont = SetFontForPrintJobOrder(currentOrder.UseFontType, clsUtilData.POSJobOrderDetailFont)
                        printJobDataListForPrintDirectToPrinterName = POSTypeClass.PrintDataListToPrinter_Data.NewPrintReceiptDataForPrintCenter(currentOrder.PrintAtCenter, newPrintFont, False)
                        printJobDataList(rowIndex).Add(printJobDataListForPrintDirectToPrinterName)

                        printJobDataListForPrintDirectToPrinterName = POSTypeClass.PrintDataListToPrinter_Data.NewPrintReceiptDataForDotLine(clsUtilData.POSJobOrderDetailFont)

                    Case JobOrderLineType.DOTLINE_NoTEXT
                        printJobDataListForPrintDirectToPrinterName = POSTypeClass.PrintDataListToPrinter_Data.NewPrintReceiptDataForDotLine(clsUtilData.POSJobOrderDetailFont)

                    Case JobOrderLineType.Line_NoTEXT
                        printJobDataListForPrintDirectToPrinterName = POSTypeClass.PrintDataListToPrinter_Data.NewPrintReceiptDataForBlankLine(clsUtilData.POSJobOrderDetailFont)

                    Case JobOrderLineType.BARCODE
                        printJobDataListForPrintDirectToPrinterName = POSTypeClass.PrintDataListToPrinter_Data.NewPrintReceiptDataForPrintBarCode(currentOrder.PrintAtLeft, clsUtilData.POSJobOrderDetailFont)

                    Case Else                                                ' Normal คนสั่ง
                        printJobDataListForPrintDirectToPrinterName.PrintLineType = -100
                End Select

                ' Every entry added here is the one the matching Case built last. Entries added
                ' inside a Case are not passed through this check.
                If printJobDataListForPrintDirectToPrinterName.PrintLineType <> -100 Then ' ถ้าไม่ใช่ NoPrint ให้ Add รายการนี้ เข้ามาการเตรียม พิมพ์
                    printJobDataList(rowIndex).Add(printJobDataListForPrintDirectToPrinterName)
                End If
            Next
        Next

        ' The trailing ", " is cut off. For example, "5, 7, " becomes "5, 7".
        If groupOfPrintNo <> "" Then groupOfPrintNo = Mid(groupOfPrintNo, 1, Len(groupOfPrintNo) - 2)
        printJobDataGroupOfPrintNo = groupOfPrintNo
        printJobOrderLogMsg = "WebService_GetOrderSummaryPriceListFromDB : PrintJobDataGroupOfPrintNo = '" & groupOfPrintNo & "', TransactionID = " & transID & ", ComputerID = " & transComID
        clsUtilData.WriteJobOrderToLogFile(printJobOrderLogMsg, " ", clsVariable.LogFileExtName)

        Return True
    End Function

    ''' <summary>
    ''' Moves the printed job-order rows for the given PrintNo group from the working table to the
    ''' real table, using one database transaction per attempt.
    ''' </summary>
    Public Function WebService_MoveFinishJobOrderToRealTable(ByVal transID As Integer, ByVal transComID As Integer, ByVal fromComputerID As Integer _
                                                                , ByVal printJobDataGroupOfPrintNo As String _
                                                                , ByRef resultText As String) As Boolean
        ' An empty group string means there is nothing to move, so True is returned without any
        ' database call.
        If printJobDataGroupOfPrintNo = "" Then Return True

        Dim moveAllGroupOfPrintNoSuccess As Boolean
        Dim mySQLTransaction As MySqlTransaction
        Dim tryCount As Integer
        Dim datePrint As String
        Dim printJobOrderLogMsg As String

        printJobOrderLogMsg = "WebService_MoveFinishJobOrderToRealTable : For TransactionID = " & transID & ", ComputerID = " & transComID _
            & ", GroupOfPrintNo = '" & printJobDataGroupOfPrintNo & "', FromComputerID = " & fromComputerID
        clsUtilData.WriteJobOrderToLogFile(printJobOrderLogMsg, "", clsVariable.LogFileExtName)

        ' The print date is fixed once, before the loop, so every attempt writes the same
        ' timestamp.
        datePrint = FormatDateTimeForMySQL(GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))
        moveAllGroupOfPrintNoSuccess = False
        tryCount = 0

        ' Each attempt opens a Serializable transaction on the shared connection. It commits on
        ' success and rolls back on any exception.
        Do While moveAllGroupOfPrintNoSuccess = False
            mySQLTransaction = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
            Try
                MovePrintJobOrderDetailToRealTable(clsVariable.POSDBUtil, clsVariable.POSConn, mySQLTransaction _
                                                    , clsVariable.dtPrintJobOrderField _
                                                    , transID, transComID, printJobDataGroupOfPrintNo, "", datePrint, POSComputerID, 2)

                '2. Commit Database Transaction
                mySQLTransaction.Commit()
                moveAllGroupOfPrintNoSuccess = True

            Catch ex As Exception
                tryCount += 1
                mySQLTransaction.Rollback()

                printJobOrderLogMsg = "Error At Move PrintJobOrder Data To Real Table From WebService. JobOrderComputerID = " & fromComputerID _
                                        & ", TransactionID = " & transID & ", ComputerID = " & transComID _
                                        & ", PrintNo IN (" & printJobDataGroupOfPrintNo & ") #Retry " & tryCount _
                                        & vbLf & ex.ToString
                InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, printJobOrderLogMsg)
                clsUtilData.WriteJobOrderToLogFile(printJobOrderLogMsg, " ", clsVariable.LogFileExtName)
                '3.  ถ้า เกิด Error ให้ลอง Rollback 3 ครั้ง
                If tryCount > 3 Then
                    resultText = ex.ToString
                    Return False
                End If
            End Try
        Loop

        Return True
    End Function

    ''' <summary>
    ''' Points the group's job-order lines at the given printer name, then reads them back and
    ''' prints them in the format the configured print form needs.
    ''' </summary>
    Public Function WebService_PrintJobOrderToPrinterName(ByVal transID As Integer, ByVal transComID As Integer, ByVal fromComputerID As Integer _
                                                                , ByVal printJobDataGroupOfPrintNo As String _
                                                                , ByVal printToPrinterName As String _
                                                                , ByRef resultText As String) As Boolean
        Dim dtPrintOrderHospitalForm As DataTable
        Dim dateBegin As Date
        Dim printJobOrderLogMsg As String

        printJobOrderLogMsg = "WebService_PrintJobOrderToPrinterName : For GroupOfPrintNo = '" & printJobDataGroupOfPrintNo & "', ToPrinterName = '" & printToPrinterName & "'"
        clsUtilData.WriteJobOrderToLogFile(printJobOrderLogMsg, "", clsVariable.LogFileExtName)

        '1. Update PrintName Of Job Order Detail Data
        UpdatePrinterNameInPrintJobOrderLineDetail(clsVariable.POSDBUtil, clsVariable.POSConn _
                                                        , transID, transComID, True, printJobDataGroupOfPrintNo, printToPrinterName)

        '2. Get PrintJob Order Detail Data For DirectPrint to PrinterName
        dateBegin = GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)

        ' The hospital government form uses its own query and print routine. Every other format
        ' reads line details and uses the common print process. Either way, this method returns
        ' what the print routine returns.
        If clsVariable.JobOrderPrintForm = JobOrderPrintFormat.HospitalGovernment Then
            dtPrintOrderHospitalForm = GetPrintJobOrderDetailForPrintHospitalForm(clsVariable.POSDBUtil, clsVariable.POSConn _
                                                                          , transID, transComID, True, dateBegin, False, printJobDataGroupOfPrintNo)
            Return PrintJobOrderForHospitalFormFromDBToPrinter(transID, transComID, True, dateBegin, dtPrintOrderHospitalForm, resultText)
        Else
            dtPrintOrderHospitalForm = GetPrintJobOrderLineDetailForPrint(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                            transID, transComID, True, -99, dateBegin, False, printJobDataGroupOfPrintNo)

            ' The row count is logged before printing, so the log shows how many lines were found
            ' for the group.
            printJobOrderLogMsg = "WebService_PrintJobOrderToPrinterName : GetPrintJobOrderLineDetail = " & dtPrintOrderHospitalForm.Rows.Count
            clsUtilData.WriteJobOrderToLogFile(printJobOrderLogMsg, "", clsVariable.LogFileExtName)

            Return PrintJobOrderFromDBToPrinterProcess(transID, transComID, dateBegin, dtPrintOrderHospitalForm, resultText)
        End If
    End Function

    ''' <summary>
    ''' Joins the table names of a transaction with "+" only when it has more than one table. For
    ''' example, "A1" and "A2" give "A1+A2", while a single table or no table gives "".
    ''' </summary>
    Private Function GetAllTableNoForMergeTable(ByVal transID As Integer, ByVal transComID As Integer) As String
        Dim dtTempTransactionTable As DataTable
        Dim indexRow As Integer
        Dim rtnStr As String

        dtTempTransactionTable = GetTableNoForTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)
        rtnStr = ""
        If dtTempTransactionTable.Rows.Count > 1 Then
            For indexRow = 0 To dtTempTransactionTable.Rows.Count - 1
                rtnStr &= dtTempTransactionTable.Rows(indexRow)("TableName") & "+"
            Next
            ' Mid cuts off the single trailing "+" left by the loop.
            rtnStr = Mid(rtnStr, 1, Len(rtnStr) - 1)
        End If
        Return rtnStr
    End Function

End Class
