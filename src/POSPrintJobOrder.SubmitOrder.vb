' Submits the unsent order lines of a transaction and prints them as job orders. The single method
' reads the lines due for printing and may ask the user for staff, an order-book number or a
' printer. It then saves the submitted status, stages the lines in a printer-detail temp area and,
' for checker or KDS modes, creates process records. Paper printing follows, including optional
' checker and customer summaries. The method ends by clearing the temp rows and running any KDS
' summary print and display refresh. A shared `clsVariable` supplies the connection, log settings
' and print format throughout, and the steps must run in this order because each later step reads
' rows or IDs made by an earlier one.
Imports System.Data
Imports System.Web.HttpUtility
Imports POSMySQL.POSConn
Imports POSMySQL.pRoMiSeDBManager
Imports pRoMiSeUtil.pRoMiSeUtil
Imports pRoMiSeProgramProperty.ProgramPropertyFunction
Imports POSDBSQLFront.POSDBSQLKitchenPrinter
Imports POSDBSQLFront.POSManageTransaction
Imports POSDBSQLFront.POSDBSQLOrderFunction
Imports POSDBSQLFront.POSDBSQLJobOrder
Imports POSDBSQLFront.POSUtilSQL
Imports POSDBSQLFront.POSShift
Imports POSTypeClass
Imports FrontUtil.clsUtilData
Imports PrintUtilNET.PritUtilNET
Imports POSOrderProcessSQL
Imports POSOrderProcessSQL.POSOrderProcessSQL
Imports System.Collections.Generic

Partial Public Class POSPrintJobOrder
#Region "Print Job Order When Submit Order"
    ''' <summary>
    ''' Returns True when there is nothing to print or the whole submit finishes, with resultText
    ''' set to "". Returns False when a list query fails three times, the user cancels a dialog, or
    ''' saving the submit status fails; a cancel leaves resultText empty. orderStaffID can be
    ''' replaced by a staff dialog and then flows into the status save, the KDS records and the
    ''' printouts.
    ''' </summary>
    Public Function SubmitAndPrintProduct(ByVal transID As Integer, ByVal comID As Integer, ByVal transactionSaleMode As Integer, ByVal tableID As Integer, ByVal orderStaffID As Integer, ByVal orderStaffCode As String, ByVal orderStaffFirstName As String, ByVal orderStaffLastName As String, ByVal saleDate As Date, ByVal orderFromComID As Integer, ByVal isSplitTransaction As Boolean, ByVal skipPrintOrder As Boolean, ByRef resultText As String) As Boolean
        ' -99 means "no printer chosen by the user" and stays so unless the select-printer dialog
        ' is shown; it is still passed on to SetPrinterIDForPrintOrderDataTable.
        Dim selectPrinterID As Integer = -99
        Dim selectPrinterName As String = ""

        ' Set only in the KDS branch when the sale mode inserts KDS on add order; afterwards it
        ' controls the KDS ID merge and the final header update.
        Dim isThisExecuteFromWebServiceAutoSend As Boolean = False

        ' True here means the paper-printing part below is skipped, as are the landscape reset and
        ' the select-printer dialog. That happens when the computer's PrintToKitchen property is 0
        ' or when the caller asks to skip printing.
        Dim isPrintToKitchen As Boolean
        If POSComputerProperty("PrintToKitchen") = 0 Then
            isPrintToKitchen = True
        ElseIf skipPrintOrder Then 'On:25-07-2019
            isPrintToKitchen = True
        Else
            isPrintToKitchen = False
        End If

        Dim KioskIsExpressKitchen As Boolean
        ' The deposit sale mode combined with PrintToKitchen 2.
        If (transactionSaleMode = POSTypeClass.SaleMode.DepositSaleMode And POSComputerProperty("PrintToKitchen") = 2) Then
            KioskIsExpressKitchen = True
        Else
            KioskIsExpressKitchen = False
        End If

        Dim msgText As String

        ' Under the print manager, with the job-order-to-DB feature on and PrintToKitchen = 2, the
        ' whole submit is handed to PrintJobOrderFromDBToPrinter and its result returned; nothing
        ' below runs.
        If clsVariable.FromPrintManager Then
            msgText = "Submit Order For TransactionID = " & transID & " AND ComputerID = " & comID
            If POSJobOrderToDBFeature <> JobOrderToDBFeature_Data.NoneFeature And POSComputerProperty("PrintToKitchen") = 2 Then
                Return PrintJobOrderFromDBToPrinter(transID, comID, resultText)
            End If
        End If

        If Not isPrintToKitchen Then
            ' Forces portrait only on the paper path, so the shared job-order document is not left
            ' in landscape from an earlier print.
            If pdocJobOrder.DefaultPageSettings.Landscape Then
                pdocJobOrder.DefaultPageSettings.Landscape = False
            End If
        End If

        ' Read once here and passed unchanged to the checker, KDS and GetOrderForPrint calls, so
        ' all of them number delivery group meals from the same start.
        Dim deliveryGroupMealStartGroupNo As Short = GetProgramPropertyValue(POSProgramPropertyList, ProgramProperty.StartGroupNoForDeliveryGroupMealWhenPrint)
        Dim isPrintOrderCompleteMessage As Boolean = False
        Dim startSendProcess As Boolean = False

        Dim tryPrintCount As Integer = 0

        Dim dtOrderForPrint As New DataTable
        If POSSaveToLogFile Then
            WriteJobOrderToLogFile("Start Submit And Print Product", "", clsVariable.LogFileExtName)
            WriteJobOrderToLogFile("List Order For Print", "", clsVariable.LogFileExtName)
        End If

        ' Tries the list query up to three times. Each failure writes an error detail record and a
        ' log line. When the count passes 2, that is on the third failure, the method returns
        ' False with the exception message.
        Do Until startSendProcess
            Try
                dtOrderForPrint = JobOrderSQL.ListOfOrderForPrint(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, POSComputerProperty("PrintToKitchen"), KioskIsExpressKitchen, orderFromComID)
                startSendProcess = True
            Catch ex As Exception
                tryPrintCount = tryPrintCount + 1
                msgText = "Error when try to List Order For Print." & vbLf & "Order From ComputerID = " & orderFromComID & ", TransactionID = " & transID & ", ComputerID = " & comID & " #Retry " & tryPrintCount & vbLf & ex.ToString
                InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, msgText)
                If POSSaveToLogFile Then WriteJobOrderToLogFile(msgText, "", clsVariable.LogFileExtName)
                If tryPrintCount > 2 Then
                    resultText = "Error when try to get list of order for print." & vbLf & ex.Message
                    Return False
                End If
            End Try
        Loop

        ' Nothing pending means no status change and no print, but the call still counts as a
        ' success.
        If dtOrderForPrint.Rows.Count = 0 Then
            If POSSaveToLogFile Then WriteJobOrderToLogFile("Finish : No Data For Print", " ", clsVariable.LogFileExtName)
            Return True
        End If

        ' Default label from the caller's staff; a staff dialog below can replace it. With
        ' NotPrintOrderStaffCode set, only the first name is printed.
        Dim orderStaffFullNameWithCode As String
        If jobOrderFormat.NotPrintOrderStaffCode Then
            orderStaffFullNameWithCode = orderStaffFirstName
        Else
            orderStaffFullNameWithCode = orderStaffCode & " " & orderStaffFirstName
        End If

        Dim orderBookNo As String
        Dim orderNumber As Integer

        ' Dialogs run only on an interactive submit, never from the print manager. They appear
        ' when staff must be entered or when RecordInOrderBook = 1. Cancelling returns before
        ' anything is written to the database.
        If (POSShopProperty("InsertStaffWhenSubmitOrder") <> INSERTSTAFF_NOT Or _
            POSComputerProperty("RecordInOrderBook") = 1) And _
            Not clsVariable.FromPrintManager Then 'Print Job Order When Submit Order

            ' Staff picked from the working session carries no order-book data, so book number ""
            ' and order number 0 are used.
            If POSShopProperty("InsertStaffWhenSubmitOrder") = INSERTSTAFF_FROMWORKINGSESSION Then 'Select Staff From Table
                Dim selectStaffFromTableOrder As New frmSelectStaffFromWorkingSession(clsVariable)
                selectStaffFromTableOrder.ShowDialog()
                If selectStaffFromTableOrder.ClickCancel Then
                    resultText = ""
                    Return False
                End If

                orderStaffID = selectStaffFromTableOrder.OrderStaffID

                If jobOrderFormat.NotPrintOrderStaffCode Then
                    orderStaffFullNameWithCode = selectStaffFromTableOrder.OrderStaffFirstName
                Else
                    orderStaffFullNameWithCode = selectStaffFromTableOrder.OrderStaffCode & " " & selectStaffFromTableOrder.OrderStaffFirstName
                End If

                orderBookNo = ""
                orderNumber = 0
            Else
                ' This dialog always supplies book and order numbers. The staff it returns is used
                ' only when staff entry is on. If only RecordInOrderBook = 1 opened it, the
                ' caller's staff stays in effect.
                Dim insertStaffSubmitOrderDetail As New frmInsertSubmitOrderDetail(clsVariable)
                insertStaffSubmitOrderDetail.ShowDialog()
                If insertStaffSubmitOrderDetail.ClickCancel Then
                    resultText = ""
                    Return False
                End If

                orderBookNo = insertStaffSubmitOrderDetail.BookNumber
                orderNumber = insertStaffSubmitOrderDetail.OrderNumber
                If POSShopProperty("InsertStaffWhenSubmitOrder") <> INSERTSTAFF_NOT Then
                    orderStaffID = insertStaffSubmitOrderDetail.OrderStaffID
                    If jobOrderFormat.NotPrintOrderStaffCode Then
                        orderStaffFullNameWithCode = insertStaffSubmitOrderDetail.OrderStaffFirstName
                    Else
                        orderStaffFullNameWithCode = insertStaffSubmitOrderDetail.OrderStaffCode & " " & insertStaffSubmitOrderDetail.OrderStaffFirstName
                    End If
                End If
            End If

            ' Every row of the print list gets the same book and order number.
            If POSComputerProperty("RecordInOrderBook") = 1 Then
                For recNo As Short = 0 To dtOrderForPrint.Rows.Count - 1
                    dtOrderForPrint.Rows(recNo)("OrderBookNo") = orderBookNo
                    dtOrderForPrint.Rows(recNo)("OrderNumber") = orderNumber
                Next
            End If
        ElseIf POSComputerProperty("RecordInOrderBook") = 2 Then
            ' Automatic numbering applies only when the branch above did not run. Example: staff
            ' entry on and RecordInOrderBook = 2 on a front-end submit takes the dialog branch,
            ' and no order number is stamped at all. No book number is used in this mode, so an
            ' empty string is written.
            orderNumber = JobOrderSQL.GetMaxOrderNumberInOrderBookRecord(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID)

            For recNo As Short = 0 To dtOrderForPrint.Rows.Count - 1
                dtOrderForPrint.Rows(recNo)("OrderBookNo") = ""
                dtOrderForPrint.Rows(recNo)("OrderNumber") = orderNumber
            Next
        End If

        ' Skipping the print sends every line to printer -1. Otherwise only null or non-numeric
        ' printer IDs become -1, so -99 rows remain and can trigger the printer dialog below.
        If skipPrintOrder Then 'On:25-07-2019
            For recNo As Short = 0 To dtOrderForPrint.Rows.Count - 1
                dtOrderForPrint.Rows(recNo)("PrinterID") = -1
            Next
        Else
            For recNo As Short = 0 To dtOrderForPrint.Rows.Count - 1
                If IsDBNull(dtOrderForPrint.Rows(recNo)("PrinterID")) Then
                    dtOrderForPrint.Rows(recNo)("PrinterID") = -1
                ElseIf Not IsNumeric(dtOrderForPrint.Rows(recNo)("PrinterID")) Then
                    dtOrderForPrint.Rows(recNo)("PrinterID") = -1
                End If
            Next
        End If

        ' The dialog is considered only on the paper path and only when the first row's PrinterID
        ' is -99.
        Dim isExecuteSelectPrinter As Boolean = False
        If Not isPrintToKitchen Then
            ' The scan covers the leading run of -99 rows and stops at the first other ID.
            ' Flexible rows whose flag is not 0 and free-select or additional rows whose flag is
            ' not 1 are passed over. Any other -99 row opens the dialog. Example: rows (flexible,
            ' flag 1), (additional, flag 0), then printer 5 means both -99 rows are skipped, the
            ' scan stops at the third, and no dialog appears.
            If dtOrderForPrint.Rows(0)("PrinterID") = -99 Then
                For recNo As Short = 0 To dtOrderForPrint.Rows.Count - 1
                    If dtOrderForPrint.Rows(recNo)("PrinterID") <> -99 Then Exit For

                    Select Case dtOrderForPrint.Rows(recNo)("ProductSetType")
                        Case POSTypeClass.ProductSetType.FlexibleProduct
                            If dtOrderForPrint.Rows(recNo)("PrintFlexibleProductFromItsOwnPrinter") <> 0 Then Continue For
                            isExecuteSelectPrinter = True
                            Exit For
                        Case POSTypeClass.ProductSetType.SingleProductInSelectProductForFree, POSTypeClass.ProductSetType.AdditionalProduct
                            If dtOrderForPrint.Rows(recNo)("PrintFlexibleProductFromItsOwnPrinter") <> 1 Then Continue For
                            isExecuteSelectPrinter = True
                            Exit For
                        Case Else
                            isExecuteSelectPrinter = True
                            Exit For
                    End Select
                Next
            Else
                isExecuteSelectPrinter = False
            End If
        End If

        ' The dialog's ID picks the device name. 0 is the computer's job-order printer, falling
        ' back to the document default when that is blank. 1 is the default printer. -1 means no
        ' printer, and any other ID uses the device name the dialog chose.
        If isExecuteSelectPrinter Then
            Dim frmSelectPrinter As New frmSelectPrinter(clsVariable)
            Dim dtSelectPrinterProductList As DataTable = DataTableForSelectPrinter(transID, comID, dtOrderForPrint)
            frmSelectPrinter.ProductListDataTable = dtSelectPrinterProductList
            frmSelectPrinter.ShowDialog()

            Select Case frmSelectPrinter.SelectPrinterID
                Case 0
                    selectPrinterName = jobOrderComputerPrinterName
                    If selectPrinterName = "" Then
                        selectPrinterName = PrintDocumentDefaultPrinter(pdocJobOrder.PrinterSettings)
                    End If
                Case 1
                    selectPrinterName = PrintDocumentDefaultPrinter(pdocJobOrder.PrinterSettings)
                Case -1
                    selectPrinterName = ""
                Case Else
                    selectPrinterName = frmSelectPrinter.SelectPrinterDeviceName
            End Select

            selectPrinterID = frmSelectPrinter.SelectPrinterID
        End If

        If POSSaveToLogFile Then WriteJobOrderToLogFile("Set PrinterID For Print Order DataTable", "", clsVariable.LogFileExtName)
        ' Runs whether or not the dialog was shown; without the dialog the ID passed is still -99.
        SetPrinterIDForPrintOrderDataTable(dtOrderForPrint, selectPrinterID)

        ' Joins the OrderDetailIDs of all lines except returned or cancelled ones. Example: 11, 12
        ' (cancelled) and 13 give "11, 13" after the trailing ", " is cut off.
        Dim strOrderDetailID As String = ""
        For recNo As Short = 0 To dtOrderForPrint.Rows.Count - 1
            Select Case dtOrderForPrint.Rows(recNo)("OrderStatusID")
                Case POSTypeClass.OrderStatus.OrderReturn, POSTypeClass.OrderStatus.Cancel
                    Continue For
            End Select

            strOrderDetailID = strOrderDetailID & dtOrderForPrint.Rows(recNo)("OrderDetailID") & ", "
        Next

        If strOrderDetailID <> "" Then
            strOrderDetailID = Mid(strOrderDetailID, 1, Len(strOrderDetailID) - 2)
        Else
            ' With every line returned or cancelled, "-1" stands in so the list given to the later
            ' calls is never empty.
            strOrderDetailID = "-1"
        End If

        If POSSaveToLogFile Then WriteJobOrderToLogFile("Save Status Order Into DB", "", clsVariable.LogFileExtName)
        ' One server timestamp is used for the status save, the KDS records, every printout and
        ' the KDS refresh, so they all carry the same time.
        Dim serverCurrentDateTime As Date = GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)

        ' The submit status is written before any staging or printing. On failure the method stops
        ' here and keeps the resultText set by SetSubmitStatusOrder.
        If Not SetSubmitStatusOrder(transID, comID, KioskIsExpressKitchen, dtOrderForPrint, orderStaffID, orderFromComID, tableID, serverCurrentDateTime, skipPrintOrder, resultText) Then
            Return False
        End If

        If POSSaveToLogFile Then WriteJobOrderToLogFile("Insert Transaction To PrinterDetail Temp", "", clsVariable.LogFileExtName)
        Dim transDepositPrinterIDList() As String

        ' Only deposit-mode transactions send job orders to the deposit config's extra printers;
        ' other modes pass an empty list.
        Select Case transactionSaleMode
            Case POSTypeClass.SaleMode.DepositSaleMode
                transDepositPrinterIDList = DepositSaleMode_ConfigSetting.PrinterIDForJobOrder
            Case Else
                transDepositPrinterIDList = New String() {}
        End Select

        ' Delivery printers and the delivery KDS type are used only with the Full print format and
        ' a sale mode the delivery config enables. The same test later decides whether delivery
        ' rows have their prefix cleared.
        Dim deliveryPrinterIDList() As String = New String() {}
        Dim deliveryForPrintKDSType As Integer = 0
        If clsVariable.JobOrderPrintForm = JobOrderPrintFormat.Full AndAlso clsVariable.MelnevexPrintDeliveryConfig.IsThisSaleModePrintMelnevexDelivery(transactionSaleMode) Then
            deliveryPrinterIDList = clsVariable.MelnevexPrintDeliveryConfig.DeliveryPrinterIDForJobOrder
            deliveryForPrintKDSType = POSTypeClass.KDSType.ForDelivery
        End If

        ' Stages the listed lines into the printer-detail temp rows that the print queries read.
        ' They are removed for this transaction near the end of the method, after printing.
        JobOrderSQL.InsertAllTransactionDataIntoPrinterDetailTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, strOrderDetailID, _
                                                      transDepositPrinterIDList, True, 0, "", 0, False, _
                                                      KioskIsExpressKitchen, orderFromComID, _
                                                      deliveryPrinterIDList, deliveryForPrintKDSType)

        ' Under the same delivery condition, the temp rows just inserted are checked again and the
        ' ones not meant for delivery printing are removed.
        If clsVariable.JobOrderPrintForm = JobOrderPrintFormat.Full AndAlso clsVariable.MelnevexPrintDeliveryConfig.IsThisSaleModePrintMelnevexDelivery(transactionSaleMode) Then
            JobOrderSQL.CheckAndRemoveNotPrintMelnevexDeliveryInPrinterDetailTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, True, POSShopID)
        End If
        ' These four values are only changed inside the KDS case. Under other checker modes they
        ' keep these empty values, so the later row removal and the KDS follow-up steps do
        ' nothing.
        Dim arrKDSHeaderForUpdate() As Integer = {}
        Dim refreshKDSID As String = ""
        Dim kdsHeaderSaleModeForCheckPrintSummary As Integer = 0
        Dim parentIDNoteFreeProductList As String = ""
        Select Case POSShopProperty("HasCheckerSystem")
            ' Checker modes 1 and 2 build process rows for the same submitted IDs.
            Case 1, 2 'Make Order Process No (Checker No)
                If POSSaveToLogFile Then WriteJobOrderToLogFile("Create Order Process No (Checker No)", "", clsVariable.LogFileExtName)
                InsertPrintOrderIntoOrderProcessDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, strOrderDetailID, tableID, saleDate, _
                                                            POSShopID, orderFromComID, deliveryGroupMealStartGroupNo)

            Case 3 'Make Order KDS Process
                If POSSaveToLogFile Then WriteJobOrderToLogFile("Create Order KDS Process.", "", clsVariable.LogFileExtName)

                ' A skipped print creates no KDS records, so no KDS follow-up happens later
                ' either.
                If Not skipPrintOrder Then 'On:25-07-2019
                    ' A zero-length array that stays empty unless the not-yet-in-KDS lookup fills
                    ' it.
                    Dim existingKDSProcessID(-1) As Integer
                    Dim orderIDForKDS As String = strOrderDetailID
                    isThisExecuteFromWebServiceAutoSend = False
                    ' Only the first KDS sale-mode row matching this sale mode with
                    ' InsertKDSWhenAddOrder = 1 counts. It narrows the IDs to those not yet in KDS
                    ' and fills existingKDSProcessID. Otherwise every submitted ID is sent to KDS.
                    For i As Short = 0 To POSKDSSaleModeProperty.Rows.Count - 1
                        If POSKDSSaleModeProperty.Rows(i)("SaleMode") = transactionSaleMode And _
                            POSKDSSaleModeProperty.Rows(i)("InsertKDSWhenAddOrder") = 1 Then
                            orderIDForKDS = JobOrderSQL.GetOrderIDNotAlreadyInKDSOrderProcessDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, strOrderDetailID, existingKDSProcessID)
                            isThisExecuteFromWebServiceAutoSend = True
                            Exit For
                        End If
                    Next
                    ' The last four arguments are the variables read after printing: the header
                    ' IDs, the refresh ID, the list of IDs to drop from paper and the sale mode
                    ' for the summary check.
                    POSOrderProcessSQL.POSOrderProcessSQL.KDS_InsertPrintOrderIntoOrderKDSProcessDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, orderIDForKDS, _
                                                            POSAssignSeatWhenOrder, orderStaffID, _
                                                            serverCurrentDateTime, tableID, saleDate, POSShopID, orderFromComID, deliveryGroupMealStartGroupNo, _
                                                            isThisExecuteFromWebServiceAutoSend, arrKDSHeaderForUpdate, refreshKDSID, parentIDNoteFreeProductList, kdsHeaderSaleModeForCheckPrintSummary)

                    If isThisExecuteFromWebServiceAutoSend Then
                        ' In the auto-send case this replaces the list with every order ID already
                        ' in KDS for the transaction. Those lines are then removed from the paper
                        ' print further down.
                        parentIDNoteFreeProductList = JobOrderSQL.GetAllOrderIDInKDSOrderProcessDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID)
                    End If

                    msgText = "SubmitAndPrintProduct : For Refresh KDS"
                    ' Tells the front print manager to refresh KDS before any paper output starts.
                    SendMessageToFrontPrintManager(transID, comID, orderFromComID, orderStaffID, tableID, msgText)

                    ' Appends the KDS process IDs that already existed, growing the array one slot
                    ' at a time. Example: {7} plus existing {3, 4} becomes {7, 3, 4}. When the
                    ' insert returned no sale mode, the transaction's own mode is used for the
                    ' summary check.
                    If isThisExecuteFromWebServiceAutoSend Then
                        If existingKDSProcessID.Length > 0 Then
                            For i As Short = 0 To existingKDSProcessID.Length - 1
                                ReDim Preserve arrKDSHeaderForUpdate(arrKDSHeaderForUpdate.Length)
                                arrKDSHeaderForUpdate(arrKDSHeaderForUpdate.Length - 1) = existingKDSProcessID(i)
                            Next
                        End If
                        If kdsHeaderSaleModeForCheckPrintSummary = 0 Then kdsHeaderSaleModeForCheckPrintSummary = transactionSaleMode
                    End If
                End If
        End Select

        ' Any value above 0 turns on the checker summary or the customer price summary; the same
        ' properties later supply each summary's header text.
        Dim isPrintInquiryOrder As Boolean
        If GetProgramPropertyValue(POSProgramPropertyList, ProgramProperty.PrintInquiryOrder) > 0 Then
            isPrintInquiryOrder = True
        Else
            isPrintInquiryOrder = False
        End If

        Dim isPrintForCustomer As Boolean
        If GetProgramPropertyValue(POSProgramPropertyList, ProgramProperty.PrintProductPriceForCustomer) > 0 Then
            isPrintForCustomer = True
        Else
            isPrintForCustomer = False
        End If

        Dim dtPaperPrinterDetail As New DataTable()
        Dim dtForPrintKDS As New DataTable()
        Dim dtForPrintDeposit As New DataTable()
        If POSSaveToLogFile Then WriteJobOrderToLogFile("Get Order For Print", "", clsVariable.LogFileExtName)

        ' The paper path re-reads the lines, now with full print detail, using the same
        ' three-attempt retry as the first list query.
        If Not isPrintToKitchen Then
            startSendProcess = False
            tryPrintCount = 0

            Do Until startSendProcess
                Try
                    ' The boolean argument after the delivery start group is False whenever either
                    ' summary print is on. In that case the summary block later calls
                    ' DropTablePrintOrderDetailTemp itself.
                    dtOrderForPrint = JobOrderSQL.GetOrderForPrint(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, strOrderDetailID, POSComputerProperty("RecordInOrderBook"), POSShopProperty("HasCheckerSystem"), POSDisplayPriceAtProductSetParent, POSAssignSeatWhenOrder, POSAssignGroupNoWhenOrder, orderFromComID, _
                                                       dtPaperPrinterDetail, dtForPrintKDS, isSplitTransaction, bolHasPrinterFromPrintByTableZone, deliveryGroupMealStartGroupNo, True, Not (isPrintInquiryOrder Or isPrintForCustomer), _
                                                       POSComputerProperty("PrintToKitchen"), KioskIsExpressKitchen, dtOrderDetailField)
                    startSendProcess = True
                Catch ex As Exception
                    tryPrintCount = tryPrintCount + 1
                    msgText = "Error when try to Get Order For Print." & vbLf & "Order From ComputerID = " & orderFromComID & ", TransactionID = " & transID & ", ComputerID = " & comID & " #Retry " & tryPrintCount & vbLf & ex.ToString
                    InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, msgText)
                    If POSSaveToLogFile Then WriteJobOrderToLogFile(msgText, "", clsVariable.LogFileExtName)
                    If tryPrintCount > 2 Then
                        resultText = "Error when try to Get Order For Print." & vbLf & ex.Message
                        Return False
                    End If
                End Try
            Loop

            ' Deposit transactions also print their deposit detail, which is passed to
            ' PrintJobOrder.
            If transactionSaleMode = POSTypeClass.SaleMode.DepositSaleMode Then
                dtForPrintDeposit = GetDepositTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID)
            End If

            If POSSaveToLogFile Then WriteJobOrderToLogFile("Order For Print = " & dtOrderForPrint.Rows.Count & " order.", "", clsVariable.LogFileExtName)

            ' Optionally assigns paper print numbers to the rows before they are printed.
            If GetProgramPropertyValue(POSProgramPropertyList, ProgramProperty.SetPaperPrintNoForOrderForPrintWhenSubmitOrder) = 1 Then
                Call SetPaperPrintNoForOrderForPrintWhenSubmitOrder(transID, comID, dtOrderForPrint)
            End If

            Dim mergeTableNo As String
            Dim queueName As String = ""
            Dim shopTable As String
            Dim noCustomer As Integer

            ' Table and customer header data depend on the interface. Restaurant gets the table
            ' name, with merged table numbers only for the restaurant-only setup. Fast food gets
            ' no table. Any other interface prints no table, no customer count and no queue name.
            Select Case POSCurrentInterface
                Case ShopType.Restaurant
                    shopTable = GetTableName(clsVariable.POSDBUtil, clsVariable.POSConn, tableID)

                    Select Case POSMainSystemCompany
                        Case MainSystemForCompany.RestaurantOnly
                            mergeTableNo = GetAllTableNoForMergeTable(transID, comID)

                        Case Else
                            mergeTableNo = ""

                    End Select

                    If clsVariable.FromPrintManager Then
                        WriteJobOrderToLogFile("Print From Print Manager : TableID = " & tableID & ", TableName = " & shopTable, "", clsVariable.LogFileExtName)
                    End If

                    Dim dtNumberOfCustomer As DataTable = JobOrderSQL.GetNameAndNumberOfCustomer(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, True)
                    ' Only the first row counts; a missing row gives 0 customers, and a null queue
                    ' name becomes "".
                    If dtNumberOfCustomer.Rows.Count <> 0 Then
                        noCustomer = dtNumberOfCustomer.Rows(0)("NoCustomer")
                        If Not IsDBNull(dtNumberOfCustomer.Rows(0)("QueueName")) Then
                            queueName = dtNumberOfCustomer.Rows(0)("QueueName")
                        Else
                            queueName = ""
                        End If
                    Else
                        noCustomer = 0
                        queueName = ""
                    End If
                Case ShopType.FastFood
                    shopTable = ""

                    mergeTableNo = ""

                    Dim dtNumberOfCustomer As DataTable = JobOrderSQL.GetNameAndNumberOfCustomer(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, True)
                    If dtNumberOfCustomer.Rows.Count <> 0 Then
                        noCustomer = dtNumberOfCustomer.Rows(0)("NoCustomer")
                        If Not IsDBNull(dtNumberOfCustomer.Rows(0)("QueueName")) Then
                            queueName = dtNumberOfCustomer.Rows(0)("QueueName")
                        Else
                            queueName = ""
                        End If
                    Else
                        noCustomer = 0
                        queueName = ""
                    End If
                Case Else
                    shopTable = ""
                    mergeTableNo = ""
                    noCustomer = 0
                    queueName = ""
            End Select

            Dim transactionReferenceNo As String
            ' The bill reference number is printed only when the property equals 2; other values
            ' leave it blank.
            If GetProgramPropertyValue(POSProgramPropertyList, ProgramProperty.PrintBillReceiptReferenceNo) = 2 Then
                transactionReferenceNo = CheckAndGetBillReceiptReferenceNo(transID, comID, saleDate)
            Else
                transactionReferenceNo = ""
            End If

            Dim dtTransactionDetail As DataTable = JobOrderSQL.GetTransactionNameAndMemberCode(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID)
            Dim memberCode As String = ""
            Dim transactionName As String = ""
            ' A null name or member code, or no row at all, leaves the value as "".
            If dtTransactionDetail.Rows.Count > 0 Then
                If Not IsDBNull(dtTransactionDetail.Rows(0)("TransactionName")) Then
                    transactionName = dtTransactionDetail.Rows(0)("TransactionName")
                End If
                If Not IsDBNull(dtTransactionDetail.Rows(0)("MemberCode")) Then
                    memberCode = dtTransactionDetail.Rows(0)("MemberCode")
                End If
            End If

            Dim rowForPrint() As DataRow
            ' Delivery rows lose their prefix text in both the print and KDS tables. In the print
            ' table every delivery row also loses its print group, except free-select and
            ' additional-product rows.
            If deliveryForPrintKDSType = POSTypeClass.KDSType.ForDelivery Then
                rowForPrint = dtOrderForPrint.Select("ForPrintKDSType = " & deliveryForPrintKDSType)
                For i As Short = 0 To rowForPrint.Length - 1
                    rowForPrint(i)("PrefixTextPrinting") = ""
                    Select Case rowForPrint(i)("ProductSetType")
                        Case POSTypeClass.ProductSetType.SingleProductInSelectProductForFree, POSTypeClass.ProductSetType.AdditionalProduct
                        Case Else
                            rowForPrint(i)("PrintGroup") = 0 'not print group
                    End Select
                Next

                rowForPrint = dtForPrintKDS.Select("ForPrintKDSType = " & deliveryForPrintKDSType)
                For i As Short = 0 To rowForPrint.Length - 1
                    rowForPrint(i)("PrefixTextPrinting") = ""
                Next
            End If

            ' Runs after the prefix clearing, so delivery rows reach it with an empty
            ' PrefixTextPrinting column.
            SetProductNameBySaleMode(dtOrderForPrint, "ProductName", "PrefixTextPrinting")
            SetProductNameBySaleMode(dtForPrintKDS, "Comment", "PrefixTextPrinting")

            If isPrintForCustomer Or isPrintInquiryOrder Then
                ' Runs twice, and each pass prints only when its summary is enabled. The checker
                ' pass sets allNotPrintPrice to True and the customer pass to False. Copies of
                ' both tables are passed so the summary print cannot change the rows PrintJobOrder
                ' uses below.
                For configRecord As Short = 0 To 1 'configRecord = 0 = Checker and configRecord = 1 = Customer

                    msgText = ""
                    Dim hasPrintForConfigRecord As Boolean = False
                    Select Case configRecord
                        Case 0
                            If isPrintInquiryOrder Then
                                msgText = GetProgramPropertyTextValue(POSProgramPropertyList, ProgramProperty.PrintInquiryOrder, "")
                                hasPrintForConfigRecord = True

                                If POSSaveToLogFile Then
                                    WriteJobOrderToLogFile("Print Summary For Checker", "", clsVariable.LogFileExtName)
                                End If
                            End If
                        Case 1
                            If isPrintForCustomer Then
                                msgText = GetProgramPropertyTextValue(POSProgramPropertyList, ProgramProperty.PrintProductPriceForCustomer, "")
                                hasPrintForConfigRecord = True

                                If POSSaveToLogFile Then
                                    WriteJobOrderToLogFile("Print Summary For Customer", "", clsVariable.LogFileExtName)
                                End If
                            End If
                    End Select

                    If hasPrintForConfigRecord Then

                        Dim allNotPrintPrice As Boolean
                        Select Case configRecord
                            Case 0
                                allNotPrintPrice = True
                            Case 1
                                allNotPrintPrice = False
                        End Select

                        GenerateAndPrintReceiptForPrintSummaryPrice(transactionSaleMode, transID, comID, _
                                                                    dtOrderForPrint.Copy(), dtForPrintKDS.Copy(), _
                                                                    tableID, shopTable, mergeTableNo, memberCode, orderStaffFullNameWithCode, noCustomer, _
                                                                    transactionName, queueName, transactionReferenceNo, msgText, "", "", _
                                                                    -1, 0, True, serverCurrentDateTime, orderFromComID, _
                                                                    New DataTable, _
                                                                    New DataTable, _
                                                                    saleDate, _
                                                                    allNotPrintPrice, _
                                                                    KioskIsExpressKitchen)
                    End If
                Next

                ' Runs once after both summary passes.
                Call JobOrderSQL.DropTablePrintOrderDetailTemp(clsVariable.POSDBUtil, clsVariable.POSConn, orderFromComID)
            End If

            ' Removes lines already handled through KDS auto send from the paper print.
            ' AcceptChanges then takes the deleted rows out of the table, because reading a field
            ' of a row still marked Deleted throws.
            If parentIDNoteFreeProductList <> "" Then
                rowForPrint = dtOrderForPrint.Select("OrderDetailID IN (" & parentIDNoteFreeProductList & ")")
                For i As Short = 0 To rowForPrint.Length - 1
                    rowForPrint(i).Delete()
                Next
                dtOrderForPrint.AcceptChanges()
            End If
            If POSSaveToLogFile Then WriteJobOrderToLogFile("Start Print Job Order", "", clsVariable.LogFileExtName)

            ' The hospital-government format uses its own printer. Every other format goes through
            ' PrintJobOrder with the header data gathered above.
            Select Case clsVariable.JobOrderPrintForm
                Case JobOrderPrintFormat.HospitalGovernment
                    PrintJobOrderForHospitalForm(transID, comID, dtOrderForPrint, saleDate, serverCurrentDateTime, orderFromComID, orderStaffID, "", True)
                Case Else
                    PrintJobOrder(transID, comID, transactionSaleMode, saleDate, orderStaffID, orderStaffFullNameWithCode, tableID, shopTable, mergeTableNo, noCustomer, memberCode, transactionName, queueName, transactionReferenceNo, dtOrderForPrint, dtPaperPrinterDetail, dtForPrintKDS, New DataTable, New DataTable, dtForPrintDeposit, "", False, serverCurrentDateTime, orderFromComID, True)
            End Select

            If POSSaveToLogFile Then WriteJobOrderToLogFile("Finish Print Job Order", " ", clsVariable.LogFileExtName)
        End If

        If clsVariable.FromPrintManager Then
            msgText = "Success Submit Order For TransactionID = " & transID & " AND ComputerID = " & comID
        End If

        ' Clears this transaction's staged printer-detail rows for this computer on both paths,
        ' once printing is done.
        Call JobOrderSQL.DeleteDataInPrinterDetailTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, "", POSComputerID)

        Select Case POSShopProperty("HasCheckerSystem")
            Case 3
                ' KDS follow-up needs at least one header ID. The redirect-to-printer check runs
                ' first.
                If arrKDSHeaderForUpdate.Length > 0 Then
                    Call KDS_CheckForKDSRedirectToPrinter(transID, comID, arrKDSHeaderForUpdate, orderStaffID, serverCurrentDateTime)

                    ' A summary is printed for each KDS sale-mode row that matches the recorded
                    ' sale mode and has IsPrintSummaryToPrinter = 2. The header-ID check above
                    ' guarantees at least one entry, so cutting the trailing ", " leaves, for
                    ' example, "7, 3, 4".
                    For i As Short = 0 To POSKDSSaleModeProperty.Rows.Count - 1
                        If POSKDSSaleModeProperty.Rows(i)("SaleMode") = kdsHeaderSaleModeForCheckPrintSummary AndAlso POSKDSSaleModeProperty.Rows(i)("IsPrintSummaryToPrinter") = 2 Then
                            If POSSaveToLogFile Then WriteJobOrderToLogFile("Sent To Print Summary For KDS Process", "", clsVariable.LogFileExtName)

                            Dim kdsProcessNo As String = ""
                            For ii As Short = 0 To arrKDSHeaderForUpdate.Length - 1
                                kdsProcessNo = kdsProcessNo & arrKDSHeaderForUpdate(ii) & ", "
                            Next
                            kdsProcessNo = Mid(kdsProcessNo, 1, Len(kdsProcessNo) - 2)
                            KDS_PrintKDSOrderProcess(transID, comID, "", kdsProcessNo, 0, 0, POSComputerID, "", "", True, 1, kdsHeaderSaleModeForCheckPrintSummary, ForPrintKDSType.Summary, resultText)

                            'On (15-01-2018)
                            If POSJobOrderToDBFeature <> JobOrderToDBFeature_Data.NoneFeature And Not clsVariable.FromWebService Then
                                msgText = "SubmitAndPrintProduct : Print KDS Summary"
                                SendMessageToFrontPrintManager(transID, comID, orderFromComID, orderStaffID, tableID, msgText)
                            End If
                        End If
                    Next
                End If

                ' After an auto send, the transaction's KDS headers are marked so no more detail
                ' can be added to them.
                If isThisExecuteFromWebServiceAutoSend Then
                    KDS_SetAllCanAddDetailInKDSHeaderToCanNotAdd(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID)
                End If

                ' The display refresh uses the same server timestamp, formatted for MySQL.
                If refreshKDSID <> "" Then
                    InsertRefreshKDSForDisplayData(orderFromComID, refreshKDSID, FormatDateTimeForMySQL(serverCurrentDateTime))
                End If
        End Select

        If POSSaveToLogFile Then WriteJobOrderToLogFile("Finish Submit And Print Product", " ", clsVariable.LogFileExtName)

        ' Once this point is reached the result is always success with an empty message, even if
        ' the KDS summary print wrote text into resultText.
        resultText = ""
        Return True
    End Function
#End Region

End Class
