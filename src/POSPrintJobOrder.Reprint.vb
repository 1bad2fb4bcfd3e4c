' Reprints job order tickets for orders already taken on a transaction. Several public entry
' points gather the data each caller lacks, such as staff details, sale mode, table or transaction
' name and the list of order IDs. They all funnel into the private RePrintJobOrder. That method
' stages the order rows in a printer detail temp table, with up to three attempts, and reads back
' the rows to print. It can print summary-price receipts, then prints full job orders or only
' headers to each printer. Finally it records reprint history and deletes the staged rows. It
' relies on class-level state such as arrayPOSOrderToPrint, jobOrderFormat and
' bolHasPrinterFromPrintByTableZone, and on settings in clsVariable and clsUtilData.
Imports FrontUtil
Imports POSDBSQLFront
Imports POSTypeClass
Imports pRoMiSeProgramProperty.ProgramPropertyFunction

Partial Public Class POSPrintJobOrder

#Region "Declare Variable"
    'Variable For Struture And Class

    'Data

    'Import Class And Module

    'Other


#End Region

    ''' <summary>
    ''' Builds everything a reprint needs from only IDs: staff names from the staff ID, and date,
    ''' guest count, sale mode and split flag from the first transaction detail row. It also builds
    ''' a comma-separated order ID list with linked detail IDs appended. It always forwards
    ''' frontFunctionID 15, an empty header and reason, and True as the temp-table flag. Example:
    ''' orderID {5, 7} with one linked detail ID 12 becomes "5, 7, 12".
    ''' </summary>
    Public Function RePrintJobOrderFromPocketPC(transID As Integer, comID As Integer, orderID() As Integer, tableID As Integer, orderStaffID As Integer, orderFromComID As Integer, ByRef resultText As String) As Boolean
        Dim i As Integer
        Dim dtStaff As DataTable = POSMemberStaff.GetStaffDetail(clsVariable.POSDBUtil, clsVariable.POSConn, orderStaffID)
        Dim orderStaffCode As String
        Dim orderStaffFirstName As String
        Dim orderStaffLastName As String
        Dim noCustomer As Integer
        Dim orderDate As Date
        Dim transSaleMode As Integer
        Dim transName As String
        Dim tableNo As String
        Dim strOrderID As String
        Dim dt As DataTable
        Dim allTransactionSplitedReceipt As Boolean
        ' An unknown staff ID gives empty code and names, so the printed staff header is blank
        ' instead of the call failing.
        If dtStaff.Rows.Count <> 0 Then
            orderStaffCode = dtStaff.Rows(0)("StaffCode")
            orderStaffFirstName = dtStaff.Rows(0)("StaffFirstName")
            orderStaffLastName = dtStaff.Rows(0)("StaffLastName")
        Else
            orderStaffCode = ""
            orderStaffFirstName = ""
            orderStaffLastName = ""
        End If

        ' Only row 0 of this result is read below, so the transaction must exist for the given
        ' transID and comID.
        dt = POSManageTransaction.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, True)
        ' Any nonzero IsSplitTransaction value counts as split; only 0 means not split.
        If dt.Rows(0)("IsSplitTransaction") = 0 Then
            allTransactionSplitedReceipt = False
        Else
            allTransactionSplitedReceipt = True
        End If

        ' A null SaleDate falls back to today's local date with a zero time part.
        If Not IsDBNull(dt.Rows(0)("SaleDate")) Then
            orderDate = dt.Rows(0)("SaleDate")
        Else
            orderDate = Now.Date
        End If
        noCustomer = dt.Rows(0)("NoCustomer")
        ' A null name is written back into the row as an empty string, so the String assignment in
        ' the TakeAway/Retail branch below does not fail on DBNull.
        If IsDBNull(dt.Rows(0)("TransactionName")) Then
            dt.Rows(0)("TransactionName") = ""
        End If
        transSaleMode = dt.Rows(0)("SaleMode")
        ' The current interface decides which label is printed. The table interface prints the
        ' table name looked up from tableID. TakeAway and Retail print the transaction name. Any
        ' other interface prints neither.
        Select Case FrontUtil.clsUtilData.POSCurrentInterface
            Case ShopType.Table
                tableNo = POSManageTransaction.GetTableName(clsVariable.POSDBUtil, clsVariable.POSConn, tableID)
                transName = ""
            Case ShopType.TakeAway, ShopType.Retail
                tableNo = ""
                transName = dt.Rows(0)("TransactionName")
            Case Else
                tableNo = ""
                transName = ""
        End Select

        strOrderID = ""
        ' Each ID is followed by ", ", so the string always ends with a separator when the array
        ' is non-empty.
        For i = 0 To orderID.Length - 1
            strOrderID = strOrderID & orderID(i) & ", "
        Next
        ' The list is non-empty only when at least one ID was given. Mid then removes the trailing
        ' ", " (two characters): "5, 7, " becomes "5, 7" before the linked detail IDs are
        ' appended.
        If Trim(strOrderID) <> "" Then
            strOrderID = Mid(strOrderID, 1, Len(strOrderID) - 2)
            dt = JobOrderSQL.GetOrderDetailIDFromOrderLink(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, strOrderID, True)
            For i = 0 To dt.Rows.Count - 1
                strOrderID = strOrderID & ", " & dt.Rows(i)("OrderDetailID")
            Next
        Else
            ' With no order IDs, "-1" is used as the list and the linked-ID lookup is skipped. The
            ' split flag is forced to False for this case.
            strOrderID = "-1"
            allTransactionSplitedReceipt = False
        End If

        Return RePrintJobOrder(transID, comID, strOrderID, transSaleMode, tableID, tableNo, noCustomer, transName, False, _
                                orderStaffID, orderStaffCode, orderStaffFirstName, orderStaffLastName, orderDate, orderFromComID, 15, _
                                "", "", allTransactionSplitedReceipt, True, resultText)
    End Function

    ''' <summary>
    ''' Looks up the sale mode from the transaction and forwards with an empty reprint header and
    ''' reason, and True for the front-table flag.
    ''' </summary>
    Public Function RePrintJobOrderFromFront(transID As Integer, comID As Integer, strOrderID As String, _
                                             tableID As Integer, strTableNo As String, noCustomer As Integer, customerName As String, printAllRed As Boolean, _
                                             orderStaffID As Integer, orderStaffCode As String, orderStaffFirstName As String, orderStaffLastName As String, currentSaleDate As Date, _
                                             orderFromComID As Integer, frontFunctionID As Integer, issplitTransaction As Boolean, ByRef resultText As String) As Boolean

        Dim transSaleMode As Integer = POSManageTransaction.GetTransactionSaleMode(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, True)

        Return RePrintJobOrderFromFront(transID, comID, strOrderID, transSaleMode, tableID, strTableNo, noCustomer, customerName, printAllRed, _
                                        orderStaffID, orderStaffCode, orderStaffFirstName, orderStaffLastName, currentSaleDate, orderFromComID, frontFunctionID, _
                                        "", "", issplitTransaction, True, resultText)
    End Function

    ''' <summary>
    ''' Same as the overload above, except the caller supplies the reprint header and the
    ''' front-table flag; the reason is still empty.
    ''' </summary>
    Public Function RePrintJobOrderFromFront(transID As Integer, comID As Integer, strOrderID As String, _
                                             tableID As Integer, strTableNo As String, noCustomer As Integer, customerName As String, printAllRed As Boolean, _
                                             orderStaffID As Integer, orderStaffCode As String, orderStaffFirstName As String, orderStaffLastName As String, currentSaleDate As Date, _
                                             orderFromComID As Integer, frontFunctionID As Integer, reprintHeader As String, isSplitTransaction As Boolean, isFromFrontTable As Boolean, ByRef resultText As String) As Boolean

        Dim transSaleMode As Integer = POSManageTransaction.GetTransactionSaleMode(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, True)

        Return RePrintJobOrderFromFront(transID, comID, strOrderID, transSaleMode, tableID, strTableNo, noCustomer, customerName, printAllRed, _
                                        orderStaffID, orderStaffCode, orderStaffFirstName, orderStaffLastName, currentSaleDate, orderFromComID, frontFunctionID, _
                                        reprintHeader, "", isSplitTransaction, isFromFrontTable, resultText)
    End Function

    ''' <summary>
    ''' The caller already knows the sale mode and supplies a reprint reason; the front-table flag
    ''' is fixed to True.
    ''' </summary>
    Public Function RePrintJobOrderInRealTableFromFront(transID As Integer, comID As Integer, strOrderID As String, transSaleMode As Integer, _
                                             tableID As Integer, strTableNo As String, noCustomer As Integer, customerName As String, printAllRed As Boolean, _
                                             orderStaffID As Integer, orderStaffCode As String, orderStaffFirstName As String, orderStaffLastName As String, currentSaleDate As Date, _
                                             orderFromComID As Integer, frontFunctionID As Integer, reprintHeader As String, reprintReason As String, isSplitTransaction As Boolean, ByRef resultText As String) As Boolean

        Return RePrintJobOrderFromFront(transID, comID, strOrderID, transSaleMode, tableID, strTableNo, noCustomer, customerName, printAllRed, _
                                        orderStaffID, orderStaffCode, orderStaffFirstName, orderStaffLastName, currentSaleDate, orderFromComID, frontFunctionID, _
                                        reprintHeader, reprintReason, isSplitTransaction, True, resultText)

    End Function

    ''' <summary>
    ''' Main public path into the core reprint. A blank or whitespace-only order list becomes "-1".
    ''' Detail IDs linked to the listed orders are then appended, using isFromFrontTable to choose
    ''' the source, and every argument is forwarded unchanged. Example: "" becomes "-1"; with linked
    ''' IDs 30 and 31 it becomes "-1, 30, 31".
    ''' </summary>
    Public Function RePrintJobOrderFromFront(transID As Integer, comID As Integer, strOrderID As String, transSaleMode As Integer, _
                                             tableID As Integer, strTableNo As String, noCustomer As Integer, customerName As String, printAllRed As Boolean, _
                                             orderStaffID As Integer, orderStaffCode As String, orderStaffFirstName As String, orderStaffLastName As String, currentSaleDate As Date, _
                                             orderFromComID As Integer, frontFunctionID As Integer, reprintHeader As String, reprintReason As String, _
                                             issplitTransaction As Boolean, isFromFrontTable As Boolean, ByRef resultText As String) As Boolean

        Dim i As Integer
        Dim dt As DataTable

        If Trim(strOrderID) = "" Then
            strOrderID = "-1"
        End If

        dt = JobOrderSQL.GetOrderDetailIDFromOrderLink(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, strOrderID, isFromFrontTable)
        For i = 0 To dt.Rows.Count - 1
            strOrderID = strOrderID & ", " & dt.Rows(i)("OrderDetailID")
        Next

        Return RePrintJobOrder(transID, comID, strOrderID, transSaleMode, tableID, strTableNo, noCustomer, customerName, printAllRed, _
                                orderStaffID, orderStaffCode, orderStaffFirstName, orderStaffLastName, currentSaleDate, orderFromComID, frontFunctionID, _
                                reprintHeader, reprintReason, issplitTransaction, isFromFrontTable, resultText)

    End Function

    ''' <summary>
    ''' Core reprint shared by every public entry point. Settings read from program properties and
    ''' frontFunctionID decide three things: the promotion detail types, which summary-price
    ''' receipts print, and full or header-only printing. Data is then staged, read, adjusted and
    ''' printed, history is written and the staged rows are removed. Returns True with an empty
    ''' resultText on success. On failure it returns False with a message, which is also logged.
    ''' </summary>
    Private Function RePrintJobOrder(transID As Integer, comID As Integer, strOrderID As String, transSaleMode As Integer, _
                                     tableID As Integer, strTableNo As String, noCustomer As Integer, customerName As String, printAllRed As Boolean, _
                                     orderStaffID As Integer, orderStaffCode As String, orderStaffFirstName As String, orderStaffLastName As String, currentSaleDate As Date, _
                                     orderFromComID As Integer, frontFunctionID As Integer, reprintHeader As String, reprintReason As String, _
                                     isSplitTransaction As Boolean, isFromTempTable As Boolean, ByRef resultText As String) As Boolean

        Dim j As Integer
        Dim dtOrderForPrint As DataTable
        Dim orderInfo As String
        Dim orderStaffHeader As String
        Dim DataRowOrder() As DataRow

        Dim bolSalesPromotion As Boolean
        Dim arrayPromotionDetailType() As String
        Dim strQueueNo As String
        Dim currentDateTimeLongDateTime As Date
        Dim currentDateTime As String
        Dim strConfigList() As String
        Dim dtReceiptPartialHeader As DataTable
        Dim dtReceiptPartialFooter As DataTable

        Dim bolIsLoopSuccess As Boolean
        Dim retryCount As Integer

        Dim receiptReferenceNo As String

        '-------------- For Help Print Order Detail --------------
        Dim bolCheckForPrintSummaryPriceHelp As Boolean
        Dim bolCheckForPrintSummaryPriceOutsideHelp As Boolean
        Dim bolIsLoopSummaryPrice As Boolean
        Dim arraySummaryPriceHelpCondition() As String
        Dim strMergeTableNo As String
        Dim dtOrderNoForPrint As DataTable
        Dim dtOrderForPrintForKDS As DataTable
        '----------------------------------------------------------

        Dim dtPromotionDetailType As New DataTable

        Dim tempString As String
        Dim bolEditWithPromotionCard As Boolean
        Dim deliveryForPrintKDSType As Integer

        ' bolEditWithPromotionCard is True only for a deposit-mode transaction that is not read
        ' from the temp table. Only then is the deposit detail loaded into dtPromotionDetailType,
        ' which is passed to PrintJobOrder; otherwise that table stays empty.
        If isFromTempTable Then
            bolEditWithPromotionCard = False
        Else
            If transSaleMode = POSTypeClass.SaleMode.DepositSaleMode Then
                bolEditWithPromotionCard = True
                dtPromotionDetailType = POSManageTransaction.GetDepositTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID)
            Else
                bolEditWithPromotionCard = False
            End If
        End If

        ' The value of property 26, defaulting to 0, is only forwarded to GetOrderForPrint as its
        ' print option.
        Dim propertyOrderForPrintOption As Integer = GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, 26, 0)
        bolSalesPromotion = False

        ' For function IDs 8, 10, 11, 13 and 17, property 81 controls promotion detail types. If
        ' its value is above 0 and its text is non-empty, the text is split on commas. Example:
        ' value 2 with text "3,4" gives {"3", "4"} and, because the value is exactly 2, sets
        ' bolSalesPromotion.
        Select Case frontFunctionID
            Case 8, 10, 11, 13, 17
                If GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, 81, 0) > 0 Then
                    tempString = GetProgramPropertyTextValue(FrontUtil.clsUtilData.POSProgramPropertyList, 81, "")
                    If tempString <> "" Then
                        arrayPromotionDetailType = Split(tempString, ",")
                        If GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, 81, 0) = 2 Then
                            bolSalesPromotion = True
                        End If
                    Else
                        arrayPromotionDetailType = New String() {}
                    End If
                Else
                    arrayPromotionDetailType = New String() {}
                End If

                strConfigList = New String() {}
            ' Every other function ID prints with no promotion detail types. A delivery printer
            ' list is used only when the print form is Full and the sale mode is configured for
            ' delivery printing.
            Case Else
                arrayPromotionDetailType = New String() {}
                strConfigList = New String() {}

                If clsVariable.JobOrderPrintForm = JobOrderPrintFormat.Full Then 'Print Melnevex Job Order ให้เฉพาะบางเมนูรายการอาหาร
                    If clsVariable.MelnevexPrintDeliveryConfig.IsThisSaleModePrintMelnevexDelivery(transSaleMode) Then
                        strConfigList = clsVariable.MelnevexPrintDeliveryConfig.DeliveryPrinterIDForJobOrder
                        ' Unless set here, deliveryForPrintKDSType keeps the Integer default of 0.
                        ' That 0 is what the staging call and the delivery check further down
                        ' receive.
                        deliveryForPrintKDSType = POSTypeClass.KDSType.ForDelivery
                    End If
                End If
        End Select

        ' The queue number is left empty only for a nonzero table on the table interface; every
        ' other case reads it from the transaction.
        If tableID <> 0 And FrontUtil.clsUtilData.POSCurrentInterface = ShopType.Table Then
            strQueueNo = ""
        Else
            strQueueNo = JobOrderSQL.GetTransactionQueueNo(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, isFromTempTable)
        End If

        ' The bill receipt reference number is fetched only when that property is exactly 2; any
        ' other value prints none.
        If GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, ProgramProperty.PrintBillReceiptReferenceNo, 0) = 2 Then
            receiptReferenceNo = CheckAndGetBillReceiptReferenceNo(transID, comID, currentSaleDate)
        Else
            receiptReferenceNo = ""
        End If

        'Get table name merge
        Select Case FrontUtil.clsUtilData.POSMainSystemCompany
            ' Merged table numbers are looked up only when the main system is the restaurant type.
            Case MainSystemForCompany.RestaurantType
                strMergeTableNo = GetAllTableNoForMergeTable(transID, comID)
            Case Else
                strMergeTableNo = ""
        End Select

        ' The staff header shows the first name alone, or the staff code followed by a space and
        ' the first name. The last name is never used here.
        If jobOrderFormat.NotPrintOrderStaffCode Then
            orderStaffHeader = orderStaffFirstName
        Else
            orderStaffHeader = orderStaffCode & " " & orderStaffFirstName
        End If

        ' arrayPOSOrderToPrint is a class member, so it is cleared here so entries from an earlier
        ' print cannot carry into this one.
        arrayPOSOrderToPrint.Clear()
        dtOrderForPrintForKDS = New DataTable
        dtOrderNoForPrint = New DataTable
        dtOrderForPrint = New DataTable

        'Set Variable For Helper Print Order(Print Summary Price)
        bolCheckForPrintSummaryPriceHelp = False
        bolCheckForPrintSummaryPriceOutsideHelp = False
        bolIsLoopSummaryPrice = False

        'Set Function Reprint Order For Print Summary Price Helper Print Order
        Select Case frontFunctionID
            ' Function 17 prints summary receipts only when sales promotion is off. Each receipt
            ' is enabled by its own property being above 0.
            Case 17
                If bolSalesPromotion Then
                    bolCheckForPrintSummaryPriceHelp = False
                    bolCheckForPrintSummaryPriceOutsideHelp = False
                Else
                    'Print Summary Price Receipt For Print Order Help
                    If GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, ProgramProperty.PrintInquiryOrder, 0) > 0 Then bolCheckForPrintSummaryPriceHelp = True

                    If GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, ProgramProperty.PrintProductPriceForCustomer, 0) > 0 Then bolCheckForPrintSummaryPriceOutsideHelp = True
                End If

            ' Functions 8 and 11 always switch to header-only printing further down. Summary
            ' receipts are enabled only when sales promotion is on and the matching property
            ' equals exactly 3.
            Case 8, 11
                bolIsLoopSummaryPrice = True

                If bolSalesPromotion = False Then
                    bolCheckForPrintSummaryPriceHelp = False
                    bolCheckForPrintSummaryPriceOutsideHelp = False
                Else
                    'Print Summary Price Receipt For Print Order Help
                    If GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, ProgramProperty.PrintInquiryOrder, 0) = 3 Then
                        bolCheckForPrintSummaryPriceHelp = True
                    End If

                    If GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, ProgramProperty.PrintProductPriceForCustomer, 0) = 3 Then
                        bolCheckForPrintSummaryPriceOutsideHelp = True
                    End If
                End If

            ' Functions 10 and 13 print a summary receipt only when sales promotion is off and the
            ' matching property is 1, 3 or 4.
            Case 10, 13
                If bolSalesPromotion Then
                    bolCheckForPrintSummaryPriceHelp = False
                    bolCheckForPrintSummaryPriceOutsideHelp = False
                Else
                    'Print Summary Price Receipt For Print Order Help
                    Select Case GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, ProgramProperty.PrintInquiryOrder, 0)
                        Case 1, 3, 4
                            bolCheckForPrintSummaryPriceHelp = True
                        Case Else
                            bolCheckForPrintSummaryPriceHelp = False
                    End Select

                    Select Case GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, ProgramProperty.PrintProductPriceForCustomer, 0)
                        Case 1, 3, 4
                            bolCheckForPrintSummaryPriceOutsideHelp = True
                        Case Else
                            bolCheckForPrintSummaryPriceOutsideHelp = False
                    End Select
                End If

            ' Functions 14 and 15 can only enable the inquiry receipt, when its property is 3; the
            ' customer price receipt stays off.
            Case 14, 15
                'Print Summary Price Receipt For Print Order Help
                If GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, ProgramProperty.PrintInquiryOrder, 0) = 3 Then
                    bolCheckForPrintSummaryPriceHelp = True
                End If

        End Select

        '-------------- For Help Print Order Detail --------------

        arraySummaryPriceHelpCondition = New String() {}

        ' ReDim Preserve to the current Length grows the array by one slot, which is then filled.
        ' With both flags set the result has two entries: the inquiry text first, then the
        ' customer price text. Only header-only printing reads this array.
        If bolCheckForPrintSummaryPriceHelp = True Then
            ReDim Preserve arraySummaryPriceHelpCondition(arraySummaryPriceHelpCondition.Length)
            arraySummaryPriceHelpCondition(arraySummaryPriceHelpCondition.Length - 1) = GetProgramPropertyTextValue(FrontUtil.clsUtilData.POSProgramPropertyList, ProgramProperty.PrintInquiryOrder, "")
        End If

        If bolCheckForPrintSummaryPriceOutsideHelp = True Then
            ReDim Preserve arraySummaryPriceHelpCondition(arraySummaryPriceHelpCondition.Length)
            arraySummaryPriceHelpCondition(arraySummaryPriceHelpCondition.Length - 1) = GetProgramPropertyTextValue(FrontUtil.clsUtilData.POSProgramPropertyList, ProgramProperty.PrintProductPriceForCustomer, "")
        End If
        '----------------------------------------------------------

        Try
            ' The timestamp comes from the database server, not the local clock. The formatted
            ' string is what the reprint history rows store.
            currentDateTimeLongDateTime = POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
            currentDateTime = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(currentDateTimeLongDateTime)

            ' A caller-supplied header wins; an empty one falls back to the stored reprint header
            ' for this function ID and shop.
            If reprintHeader = "" Then
                tempString = JobOrderSQL.GetReprintHeaderText(clsVariable.POSDBUtil, clsVariable.POSConn, frontFunctionID, clsUtilData.POSShopID)
            Else
                tempString = reprintHeader
            End If

            Select Case frontFunctionID
                Case 14, 15
                    'ลบ Record ทิ้ง เพื่อป้องกันการ Submit จากฝากแผนก
                    JobOrderSQL.UpdateNoReprintOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, strOrderID, 1, isFromTempTable, bolEditWithPromotionCard)
                    dtReceiptPartialHeader = New DataTable 'Remove Receipt Header
                    dtReceiptPartialFooter = New DataTable 'Remove Receipt Footer

                Case 17
                    ' Function 17 loads its own receipt header and footer set, which is a
                    ' different set from the one used by 8, 10, 11 and 13.
                    dtReceiptPartialHeader = POSUtilSQL.GetReceiptHeaderOrFooter(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, 27)
                    dtReceiptPartialFooter = POSUtilSQL.GetReceiptHeaderOrFooter(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, 19)

                Case 8, 10, 11, 13
                    dtReceiptPartialHeader = POSUtilSQL.GetReceiptHeaderOrFooter(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, 25)
                    dtReceiptPartialFooter = POSUtilSQL.GetReceiptHeaderOrFooter(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, 26)

                Case Else
                    dtReceiptPartialHeader = New DataTable
                    dtReceiptPartialFooter = New DataTable
            End Select

            ' When a receipt header was loaded, the reprint header text is cleared, so the header
            ' and footer rows print instead of the heading text.
            If dtReceiptPartialHeader.Rows.Count <> 0 Then
                tempString = ""
            End If

            'Start Loop Insert Recpord To Table
            bolIsLoopSuccess = False
            ' Staging and reading are retried together on any exception. Each failure is logged
            ' with its attempt number. The third consecutive failure returns False with the error
            ' message.
            retryCount = 0
            While bolIsLoopSuccess = False
                Try
                    ' Copies the transaction rows for strOrderID into the printer detail temp
                    ' table, applying the promotion detail types, the delivery printer list and
                    ' the KDS type chosen above.
                    JobOrderSQL.InsertAllTransactionDataIntoPrinterDetailTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, strOrderID, arrayPromotionDetailType, isFromTempTable, 0, "", 0, False, bolEditWithPromotionCard, orderFromComID, strConfigList, deliveryForPrintKDSType)
                    If clsVariable.JobOrderPrintForm = JobOrderPrintFormat.Full Then
                        If clsVariable.MelnevexPrintDeliveryConfig.IsThisSaleModePrintMelnevexDelivery(transSaleMode) Then
                            ' For Full-form delivery printing, staged rows that should not print
                            ' for delivery are removed before they are read back.
                            JobOrderSQL.CheckAndRemoveNotPrintMelnevexDeliveryInPrinterDetailTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, isFromTempTable, clsUtilData.POSShopID)
                        End If
                    End If

                    ' Reads the staged rows to print and also takes the KDS table and the
                    ' order-number table that the print calls below use. The argument built from
                    ' the two summary flags is True only when neither summary receipt was
                    ' requested.
                    dtOrderForPrint = JobOrderSQL.GetOrderForPrint(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, strOrderID, _
                                                             clsUtilData.POSComputerProperty("RecordInOrderBook"), clsUtilData.POSShopProperty("HasCheckerSystem"), _
                                                             clsUtilData.POSDisplayPriceAtProductSetParent, clsUtilData.POSAssignSeatWhenOrder, _
                                                             clsUtilData.POSAssignGroupNoWhenOrder, orderFromComID, dtOrderForPrintForKDS, dtOrderNoForPrint, _
                                                             isSplitTransaction, bolHasPrinterFromPrintByTableZone, propertyOrderForPrintOption, _
                                                             isFromTempTable, Not (bolCheckForPrintSummaryPriceHelp Or bolCheckForPrintSummaryPriceOutsideHelp), _
                                                             clsUtilData.POSComputerProperty("PrintToKitchen"), bolEditWithPromotionCard, clsUtilData.dtOrderDetailField)
                    ' Success is set only after both the staging and the read complete without an
                    ' exception.
                    bolIsLoopSuccess = True
                Catch docEx As Exception
                    retryCount = retryCount + 1
                    POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, "Error when try to List Order For RePrint." & vbLf & "Order From ComputerID = " & orderFromComID & ", TransactionID = " & transID & ", ComputerID = " & comID & " #Retry " & retryCount & vbLf & docEx.ToString)

                    ' retryCount exceeds 2 only after the third failure, so at most three attempts
                    ' are made.
                    If retryCount > 2 Then
                        resultText = "Error when try to get list of order for reprint." & vbLf & docEx.Message
                        Return False
                    End If
                End Try
            End While
            'End Loop Insert to Table

            If GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, ProgramProperty.SetPaperPrintNoForOrderForPrintWhenSubmitOrder, 0) = 1 Then
                'Set Paper Print No(1 orderdetailid = 1 paper print)
                SetPaperPrintNoForOrderForPrintForReprintOrder(transID, comID, dtOrderForPrint, isFromTempTable)
            End If

            ' Delivery rows read back for the delivery KDS type get their printing prefix cleared,
            ' and print group 0 in the main table. This must run before the sale-mode naming
            ' below, which is given the PrefixTextPrinting column.
            If deliveryForPrintKDSType = POSTypeClass.KDSType.ForDelivery Then 'Update KDS Printer apply
                DataRowOrder = dtOrderForPrint.Select("ForPrintKDSType = " & deliveryForPrintKDSType)
                For j = 0 To DataRowOrder.Length - 1
                    DataRowOrder(j)("PrefixTextPrinting") = ""
                    DataRowOrder(j)("PrintGroup") = 0 'Set no print group = 0
                Next

                ' The order-number table has only its prefix cleared; its print group is left as
                ' read.
                DataRowOrder = dtOrderNoForPrint.Select("ForPrintKDSType = " & deliveryForPrintKDSType)
                For j = 0 To DataRowOrder.Length - 1
                    DataRowOrder(j)("PrefixTextPrinting") = ""
                Next
            End If

            ' Product names in the main table, and comments in the order-number table, are
            ' adjusted using each row's PrefixTextPrinting value.
            Call pRoMiSeUtil.pRoMiSeUtil.SetProductNameBySaleMode(dtOrderForPrint, "ProductName", "PrefixTextPrinting")
            Call pRoMiSeUtil.pRoMiSeUtil.SetProductNameBySaleMode(dtOrderNoForPrint, "Comment", "PrefixTextPrinting")

            'Reprint order summary price help
            Select Case frontFunctionID
                ' Function 17 prints the inquiry receipt (True argument) and/or the customer price
                ' receipt (False argument) from the same rows. The per-computer print order temp
                ' table is dropped only if at least one was printed.
                Case 17
                    If bolCheckForPrintSummaryPriceHelp = True Then
                        orderInfo = GetProgramPropertyTextValue(FrontUtil.clsUtilData.POSProgramPropertyList, ProgramProperty.PrintInquiryOrder, "")

                        GenerateAndPrintReceiptForPrintSummaryPrice(transSaleMode, transID, comID, dtOrderForPrint, dtOrderNoForPrint, _
                                                                    tableID, strTableNo, strMergeTableNo, "", orderStaffHeader, noCustomer, customerName, strQueueNo, receiptReferenceNo, _
                                                                    orderInfo, tempString, reprintReason, -1, frontFunctionID, isFromTempTable, _
                                                                    currentDateTimeLongDateTime, orderFromComID, dtReceiptPartialHeader, dtReceiptPartialFooter, _
                                                                    clsUtilData.POSCurrentDate, True, bolEditWithPromotionCard)
                    End If

                    If bolCheckForPrintSummaryPriceOutsideHelp = True Then
                        orderInfo = GetProgramPropertyTextValue(FrontUtil.clsUtilData.POSProgramPropertyList, ProgramProperty.PrintProductPriceForCustomer, "")

                        GenerateAndPrintReceiptForPrintSummaryPrice(transSaleMode, transID, comID, dtOrderForPrint, dtOrderNoForPrint, _
                                                                    tableID, strTableNo, strMergeTableNo, "", orderStaffHeader, noCustomer, customerName, strQueueNo, receiptReferenceNo, _
                                                                    orderInfo, tempString, reprintReason, -1, frontFunctionID, isFromTempTable, _
                                                                    currentDateTimeLongDateTime, orderFromComID, dtReceiptPartialHeader, dtReceiptPartialFooter, _
                                                                    clsUtilData.POSCurrentDate, False, bolEditWithPromotionCard)
                    End If

                    If bolCheckForPrintSummaryPriceHelp Or bolCheckForPrintSummaryPriceOutsideHelp Then
                        JobOrderSQL.DropTablePrintOrderDetailTemp(clsVariable.POSDBUtil, clsVariable.POSConn, orderFromComID)
                    End If
                ' Functions 10 and 13 follow the same two-receipt sequence and drop rule as
                ' function 17.
                Case 10, 13
                    If bolCheckForPrintSummaryPriceHelp = True Then
                        orderInfo = GetProgramPropertyTextValue(FrontUtil.clsUtilData.POSProgramPropertyList, ProgramProperty.PrintInquiryOrder, "")

                        GenerateAndPrintReceiptForPrintSummaryPrice(transSaleMode, transID, comID, dtOrderForPrint, dtOrderNoForPrint, _
                                                                    tableID, strTableNo, strMergeTableNo, "", orderStaffHeader, noCustomer, customerName, strQueueNo, receiptReferenceNo, _
                                                                    orderInfo, tempString, reprintReason, -1, frontFunctionID, isFromTempTable, _
                                                                    currentDateTimeLongDateTime, orderFromComID, dtReceiptPartialHeader, dtReceiptPartialFooter, _
                                                                    clsUtilData.POSCurrentDate, True, bolEditWithPromotionCard)
                    End If

                    If bolCheckForPrintSummaryPriceOutsideHelp = True Then
                        orderInfo = GetProgramPropertyTextValue(FrontUtil.clsUtilData.POSProgramPropertyList, ProgramProperty.PrintProductPriceForCustomer, "")

                        GenerateAndPrintReceiptForPrintSummaryPrice(transSaleMode, transID, comID, dtOrderForPrint, dtOrderNoForPrint, _
                                                                    tableID, strTableNo, strMergeTableNo, "", orderStaffHeader, noCustomer, customerName, strQueueNo, receiptReferenceNo, _
                                                                    orderInfo, tempString, reprintReason, -1, frontFunctionID, isFromTempTable, _
                                                                    currentDateTimeLongDateTime, orderFromComID, dtReceiptPartialHeader, dtReceiptPartialFooter, _
                                                                    clsUtilData.POSCurrentDate, False, bolEditWithPromotionCard)
                    End If

                    If bolCheckForPrintSummaryPriceHelp Or bolCheckForPrintSummaryPriceOutsideHelp Then
                        JobOrderSQL.DropTablePrintOrderDetailTemp(clsVariable.POSDBUtil, clsVariable.POSConn, orderFromComID)
                    End If
                ' Functions 14 and 15 can print only the inquiry receipt, so only that flag
                ' decides whether the temp table is dropped.
                Case 14, 15
                    If bolCheckForPrintSummaryPriceHelp = True Then
                        orderInfo = GetProgramPropertyTextValue(FrontUtil.clsUtilData.POSProgramPropertyList, ProgramProperty.PrintInquiryOrder, "")

                        GenerateAndPrintReceiptForPrintSummaryPrice(transSaleMode, transID, comID, dtOrderForPrint, dtOrderNoForPrint, _
                                                                    tableID, strTableNo, strMergeTableNo, "", orderStaffHeader, noCustomer, customerName, strQueueNo, receiptReferenceNo, _
                                                                    orderInfo, tempString, reprintReason, -1, frontFunctionID, isFromTempTable, _
                                                                    currentDateTimeLongDateTime, orderFromComID, dtReceiptPartialHeader, dtReceiptPartialFooter, _
                                                                    clsUtilData.POSCurrentDate, True, bolEditWithPromotionCard)
                    End If

                    If bolCheckForPrintSummaryPriceHelp Then
                        JobOrderSQL.DropTablePrintOrderDetailTemp(clsVariable.POSDBUtil, clsVariable.POSConn, orderFromComID)
                    End If
            End Select
            'Reprint order summary price help


            If bolIsLoopSummaryPrice = False Then
                ' Every function except 8 and 11 prints the job order here. The hospital form uses
                ' its own printer routine; every other form uses the main routine.
                Select Case clsVariable.JobOrderPrintForm
                    Case JobOrderPrintFormat.HospitalGovernment
                        PrintJobOrderForHospitalForm(transID, comID, dtOrderForPrint, currentSaleDate, currentDateTimeLongDateTime, orderFromComID, orderStaffID, tempString, True)
                    Case Else 'Main System
                        ' A reprint requested through the web service writes a trace entry to the
                        ' error-detail log before printing.
                        If clsVariable.FromWebService Then
                            POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, "FromWebService : ReprintJobOrder For FrontFunction = " & frontFunctionID)
                        End If

                        PrintJobOrder(transID, comID, transSaleMode, currentSaleDate, orderStaffID, orderStaffHeader, tableID, strTableNo, _
                                       strMergeTableNo, noCustomer, "", customerName, strQueueNo, receiptReferenceNo, dtOrderForPrint, dtOrderForPrintForKDS, _
                                       dtOrderNoForPrint, dtReceiptPartialHeader, dtReceiptPartialFooter, dtPromotionDetailType, tempString, _
                                       printAllRed, currentDateTimeLongDateTime, orderFromComID, isFromTempTable)
                End Select
            Else
                ' Functions 8 and 11 print only the header to each printer, along with the summary
                ' condition texts collected above.
                PrintJobOrderOnlyHeaderToEachPrinter(transID, comID, currentSaleDate, orderStaffHeader, strTableNo, strQueueNo, noCustomer, _
                                                     "", customerName, dtOrderForPrint, tempString, dtReceiptPartialHeader, dtReceiptPartialFooter, _
                                                     printAllRed, orderFromComID, arraySummaryPriceHelpCondition)
            End If

            'Update Table SynTransactionItem
            If clsUtilData.POSJobOrderToDBFeature <> JobOrderToDBFeature_Data.NoneFeature And Not clsVariable.FromWebService Then 'POS Come from POS Interface
                ' The front print manager is notified only when the job-order-to-database feature
                ' is enabled and the call did not come through the web service.
                SendMessageToFrontPrintManager(transID, comID, orderFromComID, orderStaffID, tableID, "RePrintJobOrder")
            End If

            ' One history row is written for each printed order row, with the server timestamp and
            ' the function ID that asked for the reprint.
            For j = 0 To dtOrderForPrint.Rows.Count - 1
                JobOrderSQL.InsertReprintOrderHistory(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, dtOrderForPrint.Rows(j)("OrderDetailID"), _
                                          tableID, dtOrderForPrint.Rows(j)("ProductID"), dtOrderForPrint.Rows(j)("ProductName"), _
                                          dtOrderForPrint.Rows(j)("Amount"), orderFromComID, orderStaffID, currentDateTime, frontFunctionID)
            Next

            ' Staged rows are removed by this computer's ID, not by orderFromComID, with an empty
            ' string as the order filter argument.
            JobOrderSQL.DeleteDataInPrinterDetailTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, "", clsUtilData.POSComputerID)

            resultText = ""

            Return True
        Catch ex As Exception
            ' Any exception after the retry loop, including one from printing or history writing,
            ' is reported with the function, transaction and computer IDs plus the full exception
            ' text. It is logged and False is returned.
            resultText = "Error At ReprintJobOrderFunction(FrontFunctionID = " & frontFunctionID & ")" & vbLf & _
                         "TransactionID = " & transID & ", ComputerID = " & comID & ", Order From ComputerID = " & orderFromComID & vbLf & ex.ToString
            POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, resultText)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Looks up the transaction's sale mode, then forwards to the overload that takes it, adding
    ''' True and passing noSubmitOrder and every other argument through unchanged.
    ''' </summary>
    Public Function RePrintOrderSummaryPrice(transID As Integer, comID As Integer, strOrderID As String, _
                                             tableID As Integer, strTableNo As String, noCustomer As Integer, customerName As String, _
                                             orderStaffID As Integer, orderStaffCode As String, orderStaffFirstName As String, orderStaffLastName As String, currentSaleDate As Date, _
                                             orderFromComID As Integer, frontFunctionID As Integer, isSplitTransaction As Boolean, _
                                             ByVal noSubmitOrder As Integer, ByRef resultText As String) As Boolean
        Dim transSaleMode As Integer = POSManageTransaction.GetTransactionSaleMode(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, True)
        Return RePrintOrderSummaryPrice(transID, comID, strOrderID, transSaleMode, tableID, strTableNo, noCustomer, customerName, _
                                        orderStaffID, orderStaffCode, orderStaffFirstName, orderStaffLastName, currentSaleDate, _
                                        orderFromComID, frontFunctionID, isSplitTransaction, noSubmitOrder, True, resultText)
    End Function


End Class
