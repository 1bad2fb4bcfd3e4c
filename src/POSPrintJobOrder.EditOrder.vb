' Builds and sends the kitchen or job-order slip for one edited order line, plus helpers used when
' printing summary prices and order copies. PrintEditOrder first stages the transaction rows into
' the printer-detail temp table and reads them back. It then picks a printer from the first
' returned row and fills the shared arrayPOSOrderToPrint list with header, product and comment
' entries. Next it either saves the job to the database and notifies the print manager, or prints
' directly through PrintJobOrderToPrinter. Last, it records reprint history. pdocJobOrder and
' arrayPOSOrderToPrint are shared state: the list must be filled and the printer name set before
' Print is called, and the list is cleared afterwards.
Imports System.Data.OleDb
Imports pRoMiSeUtil.pRoMiSeUtil
Imports POSMySQL.POSControl
Imports MySql.Data.MySqlClient
Imports POSTypeClass.POSDataType
Imports PrintUtilNET
Imports C1.Win.C1BarCode
Imports POSDBSQLFront.POSUtilSQL
Imports POSDBSQLFront.POSManageTransaction
Imports FrontUtil.POSLanguageFunction
Imports FrontCenterObjectLib
Imports POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage
Imports pRoMiSeProgramProperty.ProgramPropertyFunction
Imports POSOrderProcessSQL.POSOrderProcessSQLFunction
Imports System.Drawing.Printing
Imports MyXPButton
Imports FrontUtil.clsUtilData
Imports FrontUtil.clsOtherTaxCalculation

Partial Public Class POSPrintJobOrder
    'Print Order Copy Setting

#Region "Print Product Set Order"

    ''' <summary>
    ''' Only the first row returned for the order is turned into slip lines, with its comments and
    ''' the edit comment, but every returned row gets a reprint-history record. Errors are shown in
    ''' a dialog for an interactive front end, or written to the error table when running from the
    ''' print manager. Either way the save and print stage is then skipped.
    ''' </summary>
    Public Sub PrintEditOrder(ByVal strOrderID As String, ByVal transID As Integer, ByVal comID As Integer, ByVal tableID As Integer, ByVal tableNo As String, ByVal editStaffID As Integer, ByVal editStaffName As String, ByVal noCustomer As Integer, ByVal customerName As String, ByVal newAmount As Integer, ByVal strComment As String, ByVal printRedColor As Boolean, ByVal editComID As Integer, ByVal frontFunctionID As Integer, ByVal isSplitTransaction As Boolean)
        Dim bolPrintError As Boolean
        Dim currentPrinterID As Integer
        Dim currentPrinterName As String
        Dim currentPrinterNameOfPrinterForCheck As String

        currentPrinterID = -1
        currentPrinterName = ""
        currentPrinterNameOfPrinterForCheck = ""
        bolPrintError = False

        Dim dtReturn As New DataTable
        Dim dtReturnComment As New DataTable
        Dim dtOrderForPrint As DataTable

        Dim arrayOrderDetailID() As Integer

        Dim intRow As Integer

        'Check Auto Get Order Detail By QuantityOfAutoGetOrderDetail Or Not
        Dim quantityOfAutoGetOrderDetail As Integer = GetProgramPropertyValue(POSProgramPropertyList, 26, 0)

        Dim transactionQueueNo As String
        ' A bar shop order that has a table prints no queue number. Every other order fetches the
        ' transaction's queue number for the header.
        If tableID <> 0 And POSCurrentInterface = POSTypeClass.ShopType.BarShop Then
            transactionQueueNo = ""
        Else
            transactionQueueNo = JobOrderSQL.GetTransactionQueueNo(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, True)
        End If

        Dim billReferenceNo As String
        ' The bill reference number is looked up only when the property value is exactly 2. Any
        ' other value, including the default 0, leaves it blank.
        If GetProgramPropertyValue(POSProgramPropertyList, ProgramProperty.PrintBillReceiptReferenceNo, 0) = 2 Then
            billReferenceNo = CheckAndGetBillReceiptReferenceNo(transID, comID, GetTransactionSaleDate(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID))
        Else
            billReferenceNo = ""
        End If

        ' Clearing first keeps lines left over from an earlier job out of this slip, because every
        ' step below appends to this shared list.
        arrayPOSOrderToPrint.Clear()

        ' Dim x(-1) creates zero-length arrays, so the insert receives empty printer lists rather
        ' than Nothing.
        Dim emptyPrinterIDList(-1) As String
        Dim emptyExtraPrinterIDList(-1) As String

        ' Starts the order-detail ID array empty, so InsertOrderIDToSaveOrderID only collects IDs
        ' from this call.
        ReDim arrayOrderDetailID(-1)

        ' Server time is read once, so the header and every reprint-history row of this call carry
        ' the same timestamp.
        Dim currentDateTime As DateTime = GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        Dim currentDateTimeForMySQL As String = FormatDateTimeForMySQL(currentDateTime)

        'insert all transaction data into tbltransactionprinterdetailtemp
        JobOrderSQL.InsertAllTransactionDataIntoPrinterDetailTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, strOrderID, emptyPrinterIDList, True, 0, "", 0, False, False, editComID, emptyExtraPrinterIDList, 0)

        ' dtReturnComment is passed in here and is later the only source searched for the order
        ' row's comments and renamed by sale mode.
        dtOrderForPrint = JobOrderSQL.GetOrderForPrint(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, strOrderID, clsUtilData.POSComputerProperty("RecordInOrderBook"), clsUtilData.POSShopProperty("HasCheckerSystem"), clsUtilData.POSDisplayPriceAtProductSetParent, clsUtilData.POSAssignSeatWhenOrder, clsUtilData.POSAssignGroupNoWhenOrder, editComID, dtReturn, dtReturnComment, isSplitTransaction, bolHasPrinterFromPrintByTableZone, quantityOfAutoGetOrderDetail, True, True, clsUtilData.POSComputerProperty("PrintToKitchen"), False, clsUtilData.dtOrderDetailField)

        Dim allTableNo As String
        ' Merged-table numbers for the header are fetched only for this one main-system company
        ' setting; otherwise the header gets an empty string.
        If POSMainSystemCompany = POSTypeClass.MainSystemForCompany.CalvoTor Then
            'Get TableNo For Header
            allTableNo = GetAllTableNoForMergeTable(transID, comID)
        Else
            allTableNo = ""
        End If

        'Check Or Update PrintRecordNo เนื่องจากต้องถามจาก PropertyID 22 ก่อน
        'เพราะถ้าลบสินค้าจะได้ไม่ต้องถาม PrintRecordNo
        If GetProgramPropertyValue(POSProgramPropertyList, ProgramProperty.SetPaperPrintNoForOrderForPrintWhenSubmitOrder, 0) = 1 Then
            ' Runs before the empty-result check, so the paper print number step is reached even
            ' when nothing will be printed.
            SetPaperPrintNoForOrderForPrintForReprintOrder(transID, comID, dtOrderForPrint, True)
        End If

        ' With no rows there is no printer choice, no header, no database save and no reprint
        ' history.
        If dtOrderForPrint.Rows.Count = 0 Then
            Exit Sub
        End If

        SetProductNameBySaleMode(dtOrderForPrint, "ProductName", "PrefixTextPrinting")
        SetProductNameBySaleMode(dtReturnComment, "Comment", "PrefixTextPrinting")
        ' Unavailable printers are removed before row 0's PrinterID and PrinterName are read
        ' below.
        CheckAndRemoveNotAvailablePrinterFromDataTable(dtOrderForPrint, True)

        Try
            Dim reprintHeaderText As String = JobOrderSQL.GetReprintHeaderText(clsVariable.POSDBUtil, clsVariable.POSConn, frontFunctionID, POSShopID)
            ' Printer choice comes from the first row. ID 0 uses this computer's job-order
            ' printer, or the Windows default if none is set. ID 1 uses the default printer. ID -1
            ' or a blank name means nothing is printed. Any other ID uses the row's own printer
            ' name.
            If dtOrderForPrint.Rows(0).Item("PrinterID") = 0 Then 'Computer Printer
                currentPrinterName = jobOrderComputerPrinterName
                currentPrinterID = 0

                'ถ้าไม่กำหนด Printer Default ของตัวเองให้ใช้ Printer Windows Default
                If currentPrinterName = "" Then
                    currentPrinterName = PritUtilNET.PrintDocumentDefaultPrinter(pdocJobOrder.PrinterSettings)
                End If
            ElseIf dtOrderForPrint.Rows(0).Item("PrinterID") = 1 Then ' Kitchen Printer
                currentPrinterName = PritUtilNET.PrintDocumentDefaultPrinter(pdocJobOrder.PrinterSettings)
                currentPrinterID = 1
            ElseIf dtOrderForPrint.Rows(0).Item("PrinterID") = -1 Or dtOrderForPrint.Rows(0).Item("PrinterName") = "" Then
                currentPrinterID = -1
                currentPrinterName = ""
            Else
                currentPrinterName = dtOrderForPrint.Rows(0).Item("PrinterName")
                currentPrinterID = dtOrderForPrint.Rows(0).Item("PrinterID")
            End If

            ' With no printer (-1), no slip lines are built. The later save and print block is
            ' also skipped, so no reprint history is written.
            If currentPrinterID <> -1 Then
                pdocJobOrder.PrinterSettings.PrinterName = currentPrinterName
                ' An invalid printer name does not stop the job. After the warning or error log,
                ' the slip is redirected to the default printer.
                If pdocJobOrder.PrinterSettings.IsValid = False Then
                    If clsVariable.FromPrintManager = False Then
                        MessageDialog(GetLanguageText(25, 2, "ไม่สามารถพิมพ์รายการไปยังเครื่อง") & " " & currentPrinterName & " " & GetLanguageText(25, 3, "ได้ กรุณาตรวจสอบก่อนทำการพิมพ์ใหม่ด้วย"), GetLanguageText(25, 4, "ไม่พบเครื่องพิมพ์"), MessageBoxIcon.Warning)
                    Else
                        InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, GetLanguageText(25, 2, "ไม่สามารถพิมพ์รายการไปยังเครื่อง") & " " & currentPrinterName & " " & GetLanguageText(25, 3, "ได้ โปรแกรมทำการพิมพ์ผ่านเครื่อง Default") & "Order From ComputerID = " & editComID)
                    End If

                    currentPrinterName = PritUtilNET.PrintDocumentDefaultPrinter(pdocJobOrder.PrinterSettings)
                    pdocJobOrder.PrinterSettings.PrinterName = currentPrinterName
                End If

                Dim orderBook As String
                Dim orderNumber As String
                ' The order number is "book / number", for example OrderBookNo "A12" with
                ' OrderNumber 5 gives "A12 / 5". When RecordInOrderBook is 0 the header gets an
                ' empty order number.
                If POSComputerProperty("RecordInOrderBook") <> 0 Then
                    orderBook = dtOrderForPrint.Rows(0).Item("OrderBookNo")
                    orderNumber = orderBook & " / " & dtOrderForPrint.Rows(0).Item("OrderNumber")
                Else
                    orderNumber = ""
                End If

                Dim computerName As String
                If jobOrderFormat.PrintOrderComputer = True Then
                    computerName = JobOrderSQL.GetComputerName(clsVariable.POSDBUtil, clsVariable.POSConn, editComID)
                Else
                    computerName = ""
                End If

                ' Header built with the single server timestamp, empty tables for the two table
                ' arguments, and the row's PrintRecordNo.
                GenerateJobOrderHeader(1, currentDateTime, orderNumber, editStaffName, reprintHeaderText, New DataTable, New DataTable, tableNo, allTableNo, noCustomer, computerName, "", customerName, transactionQueueNo, billReferenceNo, printRedColor, dtOrderForPrint.Rows(0).Item("PrintRecordNo"))

                ' When the quantity changed, two entries are added. The first is the product name
                ' with a blank second text. The second is an indented "change amount from X to Y"
                ' line, always flagged True whatever printRedColor is. For example, stored Amount
                ' 2 and newAmount 3 print the old and new values formatted with
                ' StringFormat_Amount.
                If newAmount <> dtOrderForPrint.Rows(0).Item("Amount") Then
                    Dim sText As String
                    Dim strProductName As String

                    strProductName = dtOrderForPrint.Rows(0).Item("ProductName")
                    sText = " "

                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(strProductName, sText, 1, printRedColor))

                    sText = "  " & GetLanguageText(25, 6, "เปลี่ยนจำนวนจาก") & " " & Format(dtOrderForPrint.Rows(0).Item("Amount"), StringFormat_Amount) & " " &
                    GetLanguageText(25, 7, "เป็น") & " " & Format(newAmount, StringFormat_Amount)

                    strProductName = sText

                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(strProductName, "", 1, True))
                Else
                    Dim sText As String
                    Dim strProductName As String

                    strProductName = dtOrderForPrint.Rows(0).Item("ProductName")
                    sText = Format(dtOrderForPrint.Rows(0).Item("Amount"), StringFormat_Amount)
                    ' Pads the formatted amount to at least six characters so product names line
                    ' up. For example, "2" becomes "2" plus five spaces before the name.
                    Do While Len(sText) < 6
                        sText = sText & " "
                    Loop

                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(sText & strProductName, "", 1, printRedColor))
                End If

                'save order id ของ order นั้น เพื่อการ save productstatus usage
                If clsUtilData.POSJobOrderToDBFeature <> JobOrderToDBFeature_Data.NoneFeature Then
                    'save order id ของ order นั้น เพื่อการ save productstatus usage
                    InsertOrderIDToSaveOrderID(dtOrderForPrint.Rows(0).Item("OrderDetailID"), arrayOrderDetailID)
                End If

                ' The order row's comments follow its product line, using the stored Amount, not
                ' newAmount.
                GenerateJobOrderForOrderComment(dtOrderForPrint.Rows(0).Item("OrderDetailID"), dtOrderForPrint.Rows(0).Item("Amount"), dtReturnComment, printRedColor, False)

                'Add String For Edit Comment
                If Trim(strComment) <> "" Then
                    ' The free-text edit comment gets its own entry, prefixed with "   ***" and
                    ' using line type 4, and is added only when it is not blank after trimming.
                    Dim strProductName As String = "   ***" & strComment

                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(strProductName, "", 4, printRedColor))
                End If
            End If

        Catch ex As Exception
            ' A failure while building lines sets bolPrintError, which keeps the block below from
            ' saving or printing a partial slip.
            If clsVariable.FromPrintManager = False Then
                MessageDialog("Error At PrintEditOrder Function." & vbLf & ex.Message, "POSPrintJobOrder Error", MessageBoxIcon.Error)
            Else
                InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, "Error At PrintEditOrder Function. From ComputerID = " & editComID & vbLf & ex.ToString)
            End If

            bolPrintError = True
        End Try

        'Save In DB And Get ID
        If bolPrintError = False And currentPrinterID <> -1 Then
            ' Reached only when the lines were built without error and a printer was chosen.
            Try
                ' With the job-order-to-database feature on, the job is stored for the print
                ' manager instead of printed here. Outside the web service, the ID array is then
                ' reset and the print manager is messaged. With the feature off, the slip prints
                ' directly and the shared list is cleared.
                If clsUtilData.POSJobOrderToDBFeature <> JobOrderToDBFeature_Data.NoneFeature Then
                    SavePrintJobOrderIntoDB(transID, comID, arrayOrderDetailID, editComID, 0, currentPrinterID, currentPrinterName, currentPrinterNameOfPrinterForCheck, POSCurrentDate, True)

                    If clsVariable.FromWebService = False Then
                        'Clear ArrayOrderDetailID
                        ReDim arrayOrderDetailID(-1)

                        'Send Message To FrontPrintManager
                        SendMessageToFrontPrintManager(transID, comID, editComID, editStaffID, tableID, "Print Edit Order")
                    End If
                Else
                    PrintJobOrderToPrinter(False, True)
                End If

                'Record Reprint History
                For intRow = 0 To dtOrderForPrint.Rows.Count - 1
                    ' Writes one history row for every returned order row, not only the first row
                    ' that was printed.
                    JobOrderSQL.InsertReprintOrderHistory(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, dtOrderForPrint.Rows(intRow).Item("OrderDetailID"), tableID, dtOrderForPrint.Rows(intRow).Item("ProductID"), dtOrderForPrint.Rows(intRow).Item("ProductName"), dtOrderForPrint.Rows(intRow).Item("Amount"), editComID, editStaffID, currentDateTimeForMySQL, frontFunctionID)
                Next
            Catch ex As Exception
                If clsVariable.FromPrintManager = False Then
                    MessageDialog("Error At PrintEditOrder Function." & vbLf & ex.Message, "POSPrintJobOrder Error", MessageBoxIcon.Error)
                Else
                    InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, "Error At PrintEditOrder Function. From ComputerID = " & editComID & vbLf & ex.ToString)
                End If

                bolPrintError = True
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Prints pdocJobOrder only when the shared list has entries, then optionally prints a copy to
    ''' jobOrderPrintCopyPrinterName. The list is cleared only when isClearPrintArray is True.
    ''' Errors are rethrown to the caller, so the True result only ever comes back on success,
    ''' including when the list was empty.
    ''' </summary>
    Private Function PrintJobOrderToPrinter(ByVal skipPrintCopy As Boolean, ByVal isClearPrintArray As Boolean) As Boolean

        Try
            'Print Job Order List
            If arrayPOSOrderToPrint.Count <> 0 Then
                'Write Job Order To Log File
                If clsUtilData.POSSaveToLogFile = True Then
                    WriteJobOrderToLogFile("Start Print Job Order", "", clsVariable.LogFileExtName)
                End If

                ' StandardPrintController prints without the status dialog that the default
                ' controller shows.
                pdocJobOrder.PrintController = New StandardPrintController

                ' The flag is cleared before printing so this job is not treated as a KDS print.
                bolIsForPrintKDS = False
                pdocJobOrder.Print()

                'Write Job Order To Log File
                If clsUtilData.POSSaveToLogFile = True Then
                    WriteJobOrderToLogFile("Finish Print Job Order To Printer", "", clsVariable.LogFileExtName)
                End If

                ' A copy prints only when a copy printer is configured and the caller did not ask
                ' to skip it.
                If (jobOrderPrintCopyPrinterName <> "") And (skipPrintCopy = False) Then
                    'Write Job Order To Log File
                    If clsUtilData.POSSaveToLogFile = True Then
                        WriteJobOrderToLogFile("Print Order To Copy Printer", "", clsVariable.LogFileExtName)
                    End If

                    ' The main printer name is kept so it can be restored after the copy has
                    ' printed.
                    Dim orgPrinterName As String = pdocJobOrder.PrinterSettings.PrinterName

                    pdocJobOrder.PrinterSettings.PrinterName = jobOrderPrintCopyPrinterName

                    If pdocJobOrder.PrinterSettings.IsValid = False Then
                        If clsVariable.FromPrintManager = False Then
                            MessageDialog(GetLanguageText(25, 8, "ไม่สามารถพิมพ์สำเนาของรายการสินค้านี้ไปยังเครื่อง ") & jobOrderPrintCopyPrinterName & GetLanguageText(25, 9, "ได้ กรุณาตรวจสอบก่อนทำการพิมพ์ใหม่ด้วย"), GetLanguageText(25, 4, "ไม่พบเครื่องพิมพ์"), MessageBoxIcon.Warning)
                        Else
                            InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, GetLanguageText(25, 8, "ไม่สามารถพิมพ์สำเนาของรายการสินค้านี้ไปยังเครื่อง ") & jobOrderPrintCopyPrinterName & GetLanguageText(25, 10, "ได้ เครื่องพิมพ์ออกเครื่อง Default"))
                        End If

                        ' The fallback overwrites the jobOrderPrintCopyPrinterName field itself,
                        ' so later copies go to the default printer directly, without the warning.
                        jobOrderPrintCopyPrinterName = PritUtilNET.PrintDocumentDefaultPrinter(pdocJobOrder.PrinterSettings)
                        pdocJobOrder.PrinterSettings.PrinterName = jobOrderPrintCopyPrinterName
                    End If

                    Dim prtMode As PrintJobOrder_Data

                    ' Before the copy prints, the first entry of line type 6 or 8 is retyped to
                    ' 10. If a type 5 entry comes first instead, a blank type 10 entry is
                    ' appended. Exit For right after the Add keeps the loop from continuing over a
                    ' collection that has just changed.
                    For Each prtMode In arrayPOSOrderToPrint
                        With prtMode
                            Select Case .LineType
                                Case 6, 8 'PrintLineType.orderProductSet
                                    .LineType = 10
                                    Exit For
                                Case 5 'PrintLineType.orderTotal
                                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData("", "", 10, False))
                                    Exit For
                            End Select
                        End With
                    Next

                    pdocJobOrder.Print()

                    ' Restores the main printer name unless the copy used the same name.
                    If orgPrinterName <> jobOrderPrintCopyPrinterName Then
                        pdocJobOrder.PrinterSettings.PrinterName = orgPrinterName
                    End If

                    'Write Job Order To Log File
                    If clsUtilData.POSSaveToLogFile = True Then
                        WriteJobOrderToLogFile("Finish Print Job Order To Copy Printer", "", clsVariable.LogFileExtName)
                    End If
                End If
            End If

            ' The document name is reset together with the list, so the next job starts from the
            ' standard name.
            If isClearPrintArray = True Then
                arrayPOSOrderToPrint.Clear()

                pdocJobOrder.DocumentName = JOBORDER_DOCUMENTNAME
            End If
        Catch ex As Exception
            Throw ex
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Reads a comma-separated property text and reports whether summary prices apply. A blank or
    ''' missing value counts as True. Otherwise the result is True only if the list holds
    ''' CheckerPrint when isForPrintChecker is True, or CustomerSummaryPrice when it is False.
    ''' Non-numeric entries are ignored, so text "abc" returns False.
    ''' </summary>
    Private Function IsPropertyForCheckerOrCustomerSummaryPrice(ByVal isForPrintChecker As Boolean, ByVal propertyID As Integer) As Boolean
        Dim command As String = GetProgramPropertyTextValue(POSProgramPropertyList, propertyID, "")

        'Check Default Value
        If Trim(command) = "" Then
            Return True
        End If

        'Check Default
        Dim array() As String = Split(command, ",")

        Dim isPrintSummaryPrice As Boolean = False
        Dim intI As Integer

        For intI = 0 To array.Length - 1
            If IsNumeric(array(intI)) = True Then
                Select Case CInt(array(intI))
                    Case OrderFunction.CheckerPrint
                        If isForPrintChecker = True Then
                            isPrintSummaryPrice = True
                            Exit For
                        Else
                            Continue For
                        End If
                    Case OrderFunction.CustomerSummaryPrice
                        If Not isForPrintChecker Then
                            isPrintSummaryPrice = True
                            Exit For
                        Else
                            Continue For
                        End If
                End Select
            End If
        Next

        Return isPrintSummaryPrice

    End Function

#End Region

#Region "Print Order Copy Function"

    ''' <summary>
    ''' Appends one entry per comment attached to rOrder and returns, through commentTotalPrice, the
    ''' summed price of comments whose ProductSetType is 15. The total is reset to 0 first, so it
    ''' never carries over from an earlier call. With no matching comments nothing is added and the
    ''' total stays 0.
    ''' </summary>
    Private Sub GeneratePrintSummaryPriceForCommentOrder(ByVal rOrder As DataRow, ByVal dtComment As DataTable, ByVal displayPrice As Boolean, ByVal displayAmountFirst As Boolean, ByVal displayMinusAmount As Boolean, ByVal useFontType As Integer, ByRef commentTotalPrice As Decimal)
        Dim intLoop As Integer
        Dim sText As String
        Dim sTextPrice As String
        Dim strPrice As String
        Dim dblPrice As Decimal

        commentTotalPrice = 0
        'Get Comment
        Dim arrayRowComment As DataRow() = dtComment.Select("CommentForOrderID = " & rOrder("OrderDetailID"))

        If arrayRowComment.Length <> 0 Then
            For intLoop = 0 To arrayRowComment.Length - 1
                sText = " ** " & arrayRowComment(intLoop).Item("Comment")

                ' Comments under package-price or auto-get-comment-price products get six extra
                ' leading spaces so they sit under the set's child lines.
                If rOrder("ProductSetType") = ProductSetType.IsPackagePrice OrElse rOrder("ProductSetType") = ProductSetType.AutoGetProductCalculateCommentPrice Then
                    sText = "      " & sText
                End If

                If displayPrice = True Then
                    ' Only comment rows of ProductSetType 15 carry an amount and a price. Every
                    ' other comment prints its text with blank amount and price columns.
                    Select Case arrayRowComment(intLoop).Item("ProductSetType")
                        Case 15
                            If displayMinusAmount = False Then
                                sTextPrice = Format(arrayRowComment(intLoop).Item("Amount"), StringFormat_Amount)
                            Else
                                ' displayMinusAmount only negates the shown amount. The price is
                                ' still Price times the stored Amount, for example Price 10 and
                                ' Amount 2 show "-2" but add 20 to the total.
                                sTextPrice = Format(-arrayRowComment(intLoop).Item("Amount"), StringFormat_Amount)
                            End If

                            dblPrice = CDec(arrayRowComment(intLoop).Item("Price") * arrayRowComment(intLoop).Item("Amount"))

                            strPrice = Format(dblPrice, StringFormat_Price)

                            commentTotalPrice = commentTotalPrice + dblPrice
                        Case Else
                            sTextPrice = ""
                            strPrice = ""
                    End Select

                    ' Line type 11 puts the comment text first. Line type 15 puts the amount
                    ' first, with the same three values in swapped order.
                    If displayAmountFirst = False Then
                        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(sText, sTextPrice, strPrice, 11, False, useFontType))
                    Else
                        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(sTextPrice, sText, strPrice, 15, False, useFontType))
                    End If
                Else
                    sTextPrice = ""
                    Dim arrayText() As String
                    Dim intI2 As Integer

                    ' Without prices, the type 15 amount goes into the third text slot and the
                    ' second slot stays empty.
                    Select Case arrayRowComment(intLoop).Item("ProductSetType")
                        Case 15
                            If displayMinusAmount = False Then
                                strPrice = Format(arrayRowComment(intLoop).Item("Amount"), StringFormat_Amount)
                            Else
                                strPrice = Format(-arrayRowComment(intLoop).Item("Amount"), StringFormat_Amount)
                            End If
                        Case Else
                            strPrice = ""
                    End Select

                    If displayAmountFirst = False Then
                        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(sText, sTextPrice, strPrice, 1, False, useFontType))
                    Else
                        ' In amount-first mode the amount and comment go through
                        ' CreateStringForPrintProductNameToKitchen, and each non-empty string it
                        ' returns becomes its own line.
                        arrayText = CreateStringForPrintProductNameToKitchen(strPrice, sText)

                        For intI2 = 0 To arrayText.Length - 1
                            If arrayText(intI2) <> "" Then
                                arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(arrayText(intI2), "", "", 1, False, useFontType))
                            End If
                        Next
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rewrites printer names in printerSummaryList in place, in two passes. The first pass, run
    ''' only when per-computer summary printers exist, replaces each name with that computer's
    ''' mapped device. The second pass then swaps any name listed as a backup device for its
    ''' PrinterDeviceName. The second pass sees the result of the first, and where several rows
    ''' match, the first row wins.
    ''' </summary>
    Private Sub SetPrinterForPrintSummaryPrice(ByVal orderFromComID As Integer, ByVal isForPrintCheckerSummary As Boolean, ByRef printerSummaryList As List(Of JobOrderSummaryPrinterListProperty_Data))
        Dim dtPrinterSummaryByComputer As DataTable
        Dim intI As Integer

        'Printer Summary
        If clsVariable.IsPrinterSummaryByComputerExist = True Then
            ' 0 requests the checker-summary mapping and 1 the customer-summary mapping. intI is
            ' then reused as the loop index below.
            If isForPrintCheckerSummary = True Then
                intI = 0
            Else
                intI = 1
            End If

            dtPrinterSummaryByComputer = JobOrderSQL.ListPrinterSummaryByComputer(clsVariable.POSDBUtil, clsVariable.POSConn, orderFromComID, intI)


            If dtPrinterSummaryByComputer.Rows.Count > 0 Then
                'Select Printer For Print Summary Price By Computer Exist

                For Each printerData As JobOrderSummaryPrinterListProperty_Data In printerSummaryList
                    For intI = 0 To printerData.PrinterName.Count - 1
                        ' Each name goes through ReplaceSuitableStringForSQL before being placed
                        ' inside the quoted Select filter.
                        Dim rows As DataRow() = dtPrinterSummaryByComputer.Select("PropertyPrinterDeviceName = '" & ReplaceSuitableStringForSQL(printerData.PrinterName(intI)) & "'")

                        If rows.Length > 0 Then
                            printerData.PrinterName(intI) = rows(0).Item("ComputerPrinterDeviceName")
                        End If
                    Next
                Next
            End If

        End If
        'Printer Default For Printer Summary
        Dim dtPrinterSummaryDefault As DataTable = JobOrderSQL.ListRedictPrinterFromTablePrinter(clsVariable.POSDBUtil, clsVariable.POSConn)

        ' Redirects apply to every summary printer name whether or not a per-computer mapping ran,
        ' and names with no matching row are left unchanged.
        If dtPrinterSummaryDefault.Rows.Count > 0 Then
            'Select Printer For Print Summary Price

            For Each printerData As JobOrderSummaryPrinterListProperty_Data In printerSummaryList
                For intI = 0 To printerData.PrinterName.Count - 1
                    Dim rows As DataRow() = dtPrinterSummaryDefault.Select("BackupPrinterDeviceName = '" & ReplaceSuitableStringForSQL(printerData.PrinterName(intI)) & "'")

                    If rows.Length > 0 Then
                        printerData.PrinterName(intI) = rows(0).Item("PrinterDeviceName")
                    End If
                Next
            Next
        End If
    End Sub

#End Region

End Class
