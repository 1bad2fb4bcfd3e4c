' Turns a transaction's order rows into kitchen job order tickets, one ticket per printer group,
' and either prints them or saves them to the database. It works on a sorted copy of dtOrder and
' walks the rows once. Each row is either skipped or appended to the current ticket as a header,
' product line, component or spa line. A ticket is closed (footer, then print or save) and a new
' header opened when the printer changes, when PrintGroup is 0, or when the order book number
' changes. Shared state lives in instance members: jobOrderComputerPrinterName, pdocJobOrder,
' jobOrderProperty and arrayPOSOrderToPrint. When database saving is on, the front print manager
' is notified at the end.
Imports System.Runtime.InteropServices

Imports System.IO.StringWriter
Imports System.Drawing.Printing

Imports POSMySQL.POSControl
Imports POSDBSQLFront
Imports POSOrderProcessSQL.POSProcessSQL
Imports FrontUtil
Imports FrontUtil.POSLanguageFunction

Imports POSPrintJobOrder.JobOrderSQL

Partial Public Class POSPrintJobOrder

#Region "POS Function Added on 15-08-2015"

#Region "Variable"
    'for Print Job Order Process'

    'for Win 2000 and Win XP (Ascii)'

#End Region

#Region "Print Job Order"

#Region "Param"
    ''' <param name="allMergeTableNo">: ใส่ค่าเป็น String "" ในกรณีที่ parameter นี้ถูกใช้เพื่อการพิมพ์ Job Order ได้ถูกต้อง
    '''     หรือเมื่อ Sales Mode เป็นแบบ "Delivery, Counter"
    ''' </param>
    ''' <param name="printDateTime">เวลาเริ่มทำ Order/ เวลาที่พิมพ์ Job Order</param>
    Private Function PrintJobOrder(ByVal transID As Int32, ByVal transComID As Int32, _
                                  ByVal transactionSaleMode As Int32, ByVal saleDate As Date, _
                                  ByVal orderStaffID As Int32, ByVal orderStaffName As String, _
                                  ByVal tableID As Int32, ByVal tableNo As String, ByVal allMergeTableNo As String, _
                                  ByVal noCustomer As Int32, ByVal memberCode As String, ByVal customerName As String, _
                                  ByVal queueNo As String, ByVal billRefNo As String, _
                                  ByVal dtOrder As DataTable, _
                                  ByVal dtSpaStaff As DataTable, ByVal dtComment As DataTable, _
                                  ByVal dtJobOrderHeader As DataTable, _
                                  ByVal dtJobOrderFooter As DataTable, ByVal dtDepositDetail As DataTable, _
                                  ByVal reprintHeader As String, ByVal printRedColor As Boolean, ByVal printDateTime As Date, _
                                  ByVal orderFromComID As Int32, _
                                  ByVal isFromTempTable As Boolean) As Boolean
        '2016-08-12 added isFromTempTable เพื่อตรวจ Component ใน Temp Table หรือใน Order Detail Table

        Dim jobOrderPrevPrinterID As Int32 = -1

        'check value that not available in Printer Name and set to default'
        '#check Available Printer and set default for not available'
        CheckAndRemoveNotAvailablePrinterFromDataTable(dtOrder, True)
        '#End'

        'For Bartender Melnevex Delivery#
        If pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, 24, 0) = 1 Then
            ' Only one of the two splits runs, and program property 24 wins over the Full print
            ' format. The second argument is -1 in the first case and the Melnevex KDS type in the
            ' second. Both splits, like the printer check above, run on dtOrder itself, before the
            ' copy below is taken.
            Call SplitPrintOrderByAmount(dtOrder, -1)
        ElseIf clsVariable.JobOrderPrintForm = JobOrderPrintFormat.Full Then
            Call SplitPrintOrderByAmount(dtOrder, ISFORPRINTKDS_PRINTZAPPDELIVERY)
        End If
        '#End

        '#ADDED on 22-05-2010'
        Dim cloneOrder As DataTable = dtOrder.Copy()
        '#End

        Dim ordRowCount As Int32

        'Added on 2018-12-05
        If clsVariable.FromPrintManager = True Then
            ' 2018-11-13  ตรวจสอบการยิงคำสั่งพิมพ์บิล และใบรับฝาก จะเป็นการพิมพ์ผ่านเครื่อง Default เสมอ
            For ordRowCount = 0 To cloneOrder.Rows.Count - 1
                ' Only the first row with PrinterID 0 is used. The Exit For stops after the
                ' printer name is looked up once for the ordering computer (orderFromComID). That
                ' name is used later for every row whose PrinterID is 0. If no such row exists,
                ' the member keeps whatever value it already had.
                If cloneOrder.Rows(ordRowCount)("PrinterID") = 0 Then '"default printer "
                    Me.jobOrderComputerPrinterName = GetComputerPrinterName(clsVariable.POSDBUtil, clsVariable.POSConn, orderFromComID)

                    Exit For
                End If
            Next
        End If

        'Remove Order ที่ถูก Process ออกจากระบบแล้ว กรณี Shop Property NotPrintOrderWhenCreateOrderProcess 1
        If FrontUtil.clsUtilData.POSShopProperty("NotPrintOrderWhenCreateOrderProcess") = 1 Then
            ' The upper bound is fixed when the loop starts, so removing rows needs the guard and
            ' the step back below. Example: ProcessOrderNo values [0, 5, 3, 0]. Index 1 is removed
            ' and the index steps back, so the shifted row (3) is checked at index 1 and removed
            ' too. The last row (0) is then kept, and index 2 reaches the new count of 2 and
            ' exits.
            For ordRowCount = 0 To cloneOrder.Rows.Count - 1
                ' Without this check, indexes past the shrunken row count would throw once rows
                ' have been removed.
                If ordRowCount >= cloneOrder.Rows.Count Then Exit For
                If cloneOrder.Rows(ordRowCount)("ProcessOrderNo") > 0 Then
                    cloneOrder.Rows.RemoveAt(ordRowCount)
                    ' Steps back so that the row which moved into this index is tested on the next
                    ' pass rather than skipped.
                    ordRowCount -= 1
                End If
            Next
        End If
        'ADDED END on 2018-12-05

        Dim dv As DataView = cloneOrder.DefaultView
        'Modified on 10-04-2015 Parameter ที่ใช้ Sort เพื่อพิมพ์
        dv.Sort = "PrinterID, PrintGroup DESC, SplitNo, OrderLinkID, OrderGroupID, PrintOrdering, OrderDetailID "
        '#End 10-04-2015
        Dim dtComponent As New DataTable
        ' The line buffer is emptied once per call. This method adds space lines to it directly
        ' and passes it to the Melnevex print call.
        Me.arrayPOSOrderToPrint.Clear()

        ' OrderDetailIDs of rows placed on the current ticket. They are handed to
        ' SavePrintJobOrderIntoDB when the ticket is closed and then reset to an empty array with
        ' ReDim (-1).
        Dim orderIDToUpdateSaveOrderID() As Int32 = {}
        ' An empty jobOrderPrinterName means no ticket is open yet, so the close-ticket blocks
        ' below only print or save when a name has been set.
        Dim jobOrderPrinterName As String = "", jobOrderPrinterProperty As String = ""
        Dim jobOrderOrderBookNo As String = "", jobOrderOrderNumber As String = ""
        Dim orderBookTextHeader As String = ""
        Dim linkRefNo As Int32 = 0

        'เตรียมเอาไว้ สำหรับเก็บค่าของ ForPrintKDSType
        Dim curForPrintKDSType As Int32 = 0
        ' KDS type of the last row actually printed. The final flush uses it because
        ' curForPrintKDSType may come from a skipped row.
        Dim printedForPrintKDSType As Int32 = 0
        'END

        Dim prevOrderLinkID As Int32
        ' True means the row is not printed. It is reset at the start of each pass.
        Dim checkSortForPrint As Boolean
        Dim stayOnCurrentTicket As Boolean
        ' Set right after a header is generated and cleared after each printed row. It stops a
        ' space line from being added straight under a fresh header.
        Dim startPrint As Boolean
        Dim checkPartialCutVariableIsSet As Boolean
        Dim checkOrderBookChange As Boolean
        Dim newOrderBookNo As String, newOrderNumber As String

        ' Because of the sort, all rows for one printer are consecutive. Within a printer, higher
        ' PrintGroup values come first, so a change of PrinterID is a reliable point to close a
        ' ticket.
        For ordRowCount = 0 To dv.Count - 1

            checkSortForPrint = False

            If ordRowCount > 0 Then
                ' This holds the previous view row's KDS type, even if that row was skipped. It
                ' decides the footer and the output path of the ticket being closed. On row 0 it
                ' keeps its starting value of 0.
                curForPrintKDSType = dv(ordRowCount - 1)("ForPrintKDSType")
            End If

            ' Rows with no printer are never printed. Skipping one also discards the
            ' OrderDetailIDs collected so far for saving.
            If dv(ordRowCount)("PrinterID") = -1 Or dv(ordRowCount)("PrinterName") = "" Then
                checkSortForPrint = True
                ReDim orderIDToUpdateSaveOrderID(-1)
            Else
                ' Order ที่ ProductSetType เป็น SetComponentAddOn , SetProductAddOn จะข้ามการพิมพ์ไปเลย
                Select Case dv(ordRowCount)("ProductSetType")
                    ' Add-on rows of a set are skipped outright and never reach a ticket.
                    Case EnumProductSetType.SetComponentAddOn, EnumProductSetType.SetProductAddOn
                        checkSortForPrint = True
                    ' The product-type value FlexibleProduct is compared with the ProductSetType
                    ' column. The row is skipped only when products are added into product sets in
                    ' the order.
                    Case EnumProductType.FlexibleProduct
                        If FrontUtil.clsUtilData.POSAddProductInProductSetInOrder = True Then
                            checkSortForPrint = True
                        End If
                End Select
            End If

            If Not checkSortForPrint Then
                ' The null is replaced inside the view row itself, so both header builders receive
                ' a string.
                If IsDBNull(dv(ordRowCount)("OrderComputerName")) Then dv(ordRowCount)("OrderComputerName") = ""

                Try
                    ' A new printer group: close any open ticket, then resolve the new printer and
                    ' start a new header.
                    If dv(ordRowCount)("PrinterID") <> jobOrderPrevPrinterID Then
                        'print and clear Job Order'
                        If jobOrderPrinterName <> "" Then 'Modified 21 Feb 2007'
                            ' Footers are added only to KDS type 0 tickets. Melnevex tickets (type
                            ' 2) never get the shared footer.
                            If dtJobOrderFooter.Rows.Count <> 0 And curForPrintKDSType = ISFORPRINTKDS_NORMAL Then
                                Call GenerateJobOrderForHeaderOrFooter(clsVariable, dtJobOrderFooter, False, 0)
                            End If

                            'ADDED on 09-03-2012'
                            If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
                                FrontUtil.clsUtilData.WriteDataToLogFile("Print Job Order To Printer : " & jobOrderPrinterName, "")
                            End If
                            'ADDED END on 09-03-2012'

                            'ADDED on 20-06-2012'
                            If FrontUtil.clsUtilData.POSJobOrderToDBFeature <> JobOrderToDBFeature_Data.NoneFeature Then
                                ' In database mode the ticket is saved under its printer ID, name
                                ' and raw property string instead of being printed. The ID list is
                                ' then emptied so the next ticket starts clean.
                                Call SavePrintJobOrderIntoDB(transID, transComID, orderIDToUpdateSaveOrderID, orderFromComID, curForPrintKDSType,
                                                         jobOrderPrevPrinterID, jobOrderPrinterName, jobOrderPrinterProperty, saleDate, True)

                                ReDim orderIDToUpdateSaveOrderID(-1)
                            Else
                                'ADDED END on 20-06-2012'

                                'Added on 15-08-2015 Melnevex Delivery'
                                If curForPrintKDSType = ISFORPRINTKDS_PRINTZAPPDELIVERY Then
                                    ' Melnevex tickets go to their own printer routine, which is
                                    ' given the buffer, the formatting properties and the printer
                                    ' name explicitly.
                                    Call JobOrderForZapDelivery.PrintJobOrderForMelnevexDeliveryToPrinter(clsVariable, False, True, jobOrderProperty, jobOrderFormat, jobOrderPrinterName, JOBORDER_DOCUMENTNAME, arrayPOSOrderToPrint)
                                Else
                                    ' Unlike the Melnevex call, this call receives no ticket data
                                    ' as arguments.
                                    Call PrintJobOrderToPrinter(False, True)
                                End If
                                'Added END on 15-08-2015

                            End If

                            ' Resetting to -1 means the next product set row cannot match. Its
                            ' flexible product header is then written again on the new ticket.
                            prevOrderLinkID = -1
                        End If

                        '#ADDED on 28-05-2010'
                        Select Case dv(ordRowCount)("PrinterID")
                            ' PrinterID 0 uses the ordering computer's printer found before the
                            ' loop. If that name is empty, it falls back to the document's default
                            ' printer.
                            Case 0
                                jobOrderPrinterName = Me.jobOrderComputerPrinterName
                                If jobOrderPrinterName = "" Then
                                    jobOrderPrinterName = PrintUtilNET.PritUtilNET.PrintDocumentDefaultPrinter(pdocJobOrder.PrinterSettings)
                                End If
                            ' PrinterID 1 always means the document's default printer.
                            Case 1
                                jobOrderPrinterName = PrintUtilNET.PritUtilNET.PrintDocumentDefaultPrinter(pdocJobOrder.PrinterSettings)
                            Case -1
                                jobOrderPrinterName = ""
                            Case Else
                                ' Any other ID uses the printer name stored on the row.
                                jobOrderPrinterName = dv(ordRowCount)("PrinterName")
                        End Select
                        jobOrderPrevPrinterID = dv(ordRowCount)("PrinterID")
                        '#End

                        If IsDBNull(dv(ordRowCount)("PrinterProperty")) Then dv(ordRowCount)("PrinterProperty") = ""
                        ' The row's printer property string is merged with the default paper width
                        ' into the formatting settings used for this ticket.
                        jobOrderProperty = JobOrderProperty_Data.SetJobOrderPrinterPropertyForPrint(Me.defaultJobOrderPaperWidth, dv(ordRowCount)("PrinterProperty"))

                        ' The raw string is kept separately because SavePrintJobOrderIntoDB stores
                        ' the text, not the parsed settings.
                        jobOrderPrinterProperty = dv(ordRowCount)("PrinterProperty")

                        ' Marks that this row opens a ticket, so no space line is added before it.
                        startPrint = True

                        '#Modified on 24-03-2011'
                        If jobOrderPrevPrinterID <> -1 Then
                            'create command line for print Job Order'
                            'Set Printer Name'
                            If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
                                FrontUtil.clsUtilData.WriteJobOrderToLogFile("Set Printer To " & jobOrderPrinterName, "", clsVariable.LogFileExtName)
                            End If

                            ' The print document's printer is switched only when printing
                            ' directly. In database mode the name is only recorded.
                            If FrontUtil.clsUtilData.POSJobOrderToDBFeature = JobOrderToDBFeature_Data.NoneFeature Then
                                'prepare to change default printer for print job order'
                                pdocJobOrder.PrinterSettings.PrinterName = jobOrderPrinterName

                                ' An invalid printer name is reported with a dialog at the front
                                ' end, or written as an error detail when running from the print
                                ' manager. In both cases printing continues on the default
                                ' printer.
                                If pdocJobOrder.PrinterSettings.IsValid = False Then
                                    If Me.clsVariable.FromPrintManager = False Then
                                        POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog( _
                                            POSLanguageFunction.GetLanguageText(25, 2, "ไม่สามารถพิมพ์รายการไปยังเครื่อง ") + " " + jobOrderPrinterName + " " _
                                            + POSLanguageFunction.GetLanguageText(25, 3, "ได้ กรุณาตรวจสอบก่อนทำการพิมพ์ใหม่ด้วย"), POSLanguageFunction.GetLanguageText(25, 4, "ไม่พบเครื่องพิมพ์"), MessageBoxIcon.Warning)
                                    Else
                                        Call POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                           POSLanguageFunction.GetLanguageText(25, 2, "ไม่สามารถพิมพ์รายการไปยังเครื่อง ") + " " + jobOrderPrinterName + " " _
                                           + POSLanguageFunction.GetLanguageText(25, 5, "ได้ โปรแกรมทำการพิมพ์ผ่านเครื่อง Default"))
                                    End If

                                    ' The fallback name also replaces jobOrderPrinterName, so
                                    ' later logs and saves use the printer that actually prints.
                                    jobOrderPrinterName = PrintUtilNET.PritUtilNET.PrintDocumentDefaultPrinter(pdocJobOrder.PrinterSettings)
                                    pdocJobOrder.PrinterSettings.PrinterName = jobOrderPrinterName

                                End If
                            End If

                            'Record in Order Book'
                            If FrontUtil.clsUtilData.POSComputerProperty("RecordInOrderBook") <> 0 Then 'Modified 21 Feb 2007'
                                ' Null order book fields become empty strings before they are
                                ' joined.
                                If Not IsDBNull(dv(ordRowCount)("OrderBookNo")) Then
                                    jobOrderOrderBookNo = dv(ordRowCount)("OrderBookNo")
                                Else
                                    jobOrderOrderBookNo = ""
                                End If

                                If Not IsDBNull(dv(ordRowCount)("OrderNumber")) Then
                                    jobOrderOrderNumber = dv(ordRowCount)("OrderNumber")
                                Else
                                    jobOrderOrderNumber = ""
                                End If

                                ' For example, book "A12" and number "7" give "A12 / 7". The text
                                ' is kept and reused by the PrintGroup 0 branch below, which does
                                ' not recompute it.
                                orderBookTextHeader = jobOrderOrderBookNo & " / " & jobOrderOrderNumber
                            Else
                                orderBookTextHeader = ""
                            End If

                            'Modified on 15-08-2015'
                            If dv(ordRowCount)("ForPrintKDSType") = ISFORPRINTKDS_PRINTZAPPDELIVERY Then '2 Melnevex Delivery Print Job Order By Bartender Software
                                ' The Melnevex header takes DurationTime and no billRefNo. The
                                ' normal header takes billRefNo instead.
                                Call GenerateJobOrderHeader_MelnevexDelivery(transactionSaleMode, printDateTime, orderBookTextHeader, orderStaffName, reprintHeader, dtJobOrderHeader, dtDepositDetail,
                                                                         tableNo, allMergeTableNo, noCustomer, dv(ordRowCount)("OrderComputerName"), memberCode, customerName, queueNo, printRedColor, dv(ordRowCount)("PrintRecordNo"), dv(ordRowCount)("DurationTime"))
                            Else
                                ' The normal header gets billRefNo. The Melnevex variant above
                                ' gets DurationTime instead.
                                Call GenerateJobOrderHeader(transactionSaleMode, printDateTime, orderBookTextHeader, orderStaffName, reprintHeader, dtJobOrderHeader, dtDepositDetail,
                                                      tableNo, allMergeTableNo, noCustomer, dv(ordRowCount)("OrderComputerName"), memberCode, customerName, queueNo, billRefNo, printRedColor, dv(ordRowCount)("PrintRecordNo"))
                            End If
                            'Modified END on 15-08-2015'

                            linkRefNo = 0
                        End If

                    ElseIf dv(ordRowCount)("PrintGroup") = 0 Then
                        'check same printID and next printGroup = 0 mean print for different order to same printer'
                        'check print next flexible product'
                        stayOnCurrentTicket = False

                        ' PrintGroup 0 on the same printer means each order gets its own ticket.
                        ' This branch is reached only when the printer did not change.
                        startPrint = True

                        Select Case dv(ordRowCount)("ProductSetType")
                            Case EnumProductSetType.ProductSet, EnumProductSetType.ProductAddInProductSet
                                ' A row of the same product set (same OrderLinkID) with
                                ' PrintFlexibleProductFromItsOwnPrinter = 1 stays on the
                                ' current ticket.
                                If prevOrderLinkID = dv(ordRowCount)("OrderLinkID") And dv(ordRowCount)("PrintFlexibleProductFromItsOwnPrinter") = 1 Then
                                    ' Another row of the same product set whose flexible product
                                    ' prints from its own printer stays on the current ticket
                                    ' instead of opening a new one.
                                    stayOnCurrentTicket = True
                                End If
                        End Select

                        ' The ticket is closed and a new one opened on the same printer. The
                        ' printer is not resolved again, and the order book text from the last
                        ' computed header is reused.
                        If Not stayOnCurrentTicket Then
                            If jobOrderPrinterName <> "" Then
                                If dtJobOrderFooter.Rows.Count <> 0 And curForPrintKDSType = ISFORPRINTKDS_NORMAL Then
                                    Call GenerateJobOrderForHeaderOrFooter(clsVariable, dtJobOrderFooter, False, 0)
                                End If

                                If FrontUtil.clsUtilData.POSJobOrderToDBFeature <> JobOrderToDBFeature_Data.NoneFeature Then

                                    '#ADDED on 25-11-2010'
                                    Call SavePrintJobOrderIntoDB(transID, transComID, orderIDToUpdateSaveOrderID, orderFromComID, curForPrintKDSType,
                                                             jobOrderPrevPrinterID, jobOrderPrinterName, jobOrderPrinterProperty, saleDate, True)

                                    ReDim orderIDToUpdateSaveOrderID(-1)
                                    '#End'
                                Else
                                    'Added on 15-08-2015'
                                    If curForPrintKDSType = ISFORPRINTKDS_PRINTZAPPDELIVERY Then
                                        Call JobOrderForZapDelivery.PrintJobOrderForMelnevexDeliveryToPrinter(clsVariable, False, True, jobOrderProperty, jobOrderFormat, jobOrderPrinterName, JOBORDER_DOCUMENTNAME, arrayPOSOrderToPrint)
                                    Else
                                        Call PrintJobOrderToPrinter(False, True)
                                    End If
                                    'Added END on 15-08-2015

                                End If

                                ' As in the printer-change branch, this forces the next product
                                ' set row to repeat its flexible product header.
                                prevOrderLinkID = -1
                            End If

                            If dv(ordRowCount)("ForPrintKDSType") = ISFORPRINTKDS_PRINTZAPPDELIVERY Then '2 Melnevex Delivery Print Job Order By Bartender Software
                                Call GenerateJobOrderHeader_MelnevexDelivery(transactionSaleMode, printDateTime, orderBookTextHeader, orderStaffName, reprintHeader, dtJobOrderHeader, dtDepositDetail,
                                                                         tableNo, allMergeTableNo, noCustomer, dv(ordRowCount)("OrderComputerName"), memberCode, customerName, queueNo, printRedColor, dv(ordRowCount)("PrintRecordNo"), dv(ordRowCount)("DurationTime"))
                            Else
                                ' The header is generated for the new ticket on the same printer,
                                ' using the current row's computer name and record number.
                                Call GenerateJobOrderHeader(transactionSaleMode, printDateTime, orderBookTextHeader, orderStaffName, reprintHeader, dtJobOrderHeader, dtDepositDetail,
                                                      tableNo, allMergeTableNo, noCustomer, dv(ordRowCount)("OrderComputerName"), memberCode, customerName, queueNo, billRefNo, printRedColor, dv(ordRowCount)("PrintRecordNo"))
                            End If

                            ' linkRefNo restarts at 0 for each new ticket. It is passed to the
                            ' flexible product header and product line builders below.
                            linkRefNo = 0
                        End If

                    ElseIf FrontUtil.clsUtilData.POSComputerProperty("RecordInOrderBook") <> 0 Then
                        'Record in Order Book: new Job Order when Order Book No or Order Number changes'
                        checkOrderBookChange = False

                        ' This branch is reached only for rows with a nonzero PrintGroup on the
                        ' same printer, when order book recording is on.
                        If Not IsDBNull(dv(ordRowCount)("OrderBookNo")) Then
                            newOrderBookNo = dv(ordRowCount)("OrderBookNo")
                        Else
                            newOrderBookNo = ""
                        End If

                        If Not IsDBNull(dv(ordRowCount)("OrderNumber")) Then
                            newOrderNumber = dv(ordRowCount)("OrderNumber")
                        Else
                            newOrderNumber = ""
                        End If

                        ' A change in either value starts a new ticket. For example, going from
                        ' "A12 / 7" to "A12 / 8" closes the first ticket and opens a header
                        ' reading "A12 / 8".
                        If jobOrderOrderNumber <> newOrderNumber Or jobOrderOrderBookNo <> newOrderBookNo Then
                            If jobOrderPrinterName <> "" Then
                                If dtJobOrderFooter.Rows.Count <> 0 And curForPrintKDSType = ISFORPRINTKDS_NORMAL Then
                                    Call GenerateJobOrderForHeaderOrFooter(clsVariable, dtJobOrderFooter, False, 0)
                                End If

                                If FrontUtil.clsUtilData.POSJobOrderToDBFeature <> JobOrderToDBFeature_Data.NoneFeature Then
                                    Call SavePrintJobOrderIntoDB(transID, transComID, orderIDToUpdateSaveOrderID, orderFromComID, curForPrintKDSType,
                                                             jobOrderPrevPrinterID, jobOrderPrinterName, jobOrderPrinterProperty, saleDate, True)

                                    ReDim orderIDToUpdateSaveOrderID(-1)
                                Else
                                    If curForPrintKDSType = ISFORPRINTKDS_PRINTZAPPDELIVERY Then
                                        Call JobOrderForZapDelivery.PrintJobOrderForMelnevexDeliveryToPrinter(clsVariable, False, True, jobOrderProperty, jobOrderFormat, jobOrderPrinterName, JOBORDER_DOCUMENTNAME, arrayPOSOrderToPrint)
                                    Else
                                        Call PrintJobOrderToPrinter(False, True)
                                    End If
                                End If

                                ' This reset makes the next product set row repeat its flexible
                                ' header on the new ticket.
                                prevOrderLinkID = -1
                            End If

                            startPrint = True

                            jobOrderOrderBookNo = newOrderBookNo
                            jobOrderOrderNumber = newOrderNumber
                            ' The stored book number and order number are updated here, so the
                            ' next comparison is made against this ticket.
                            orderBookTextHeader = jobOrderOrderBookNo & " / " & jobOrderOrderNumber

                            If dv(ordRowCount)("ForPrintKDSType") = ISFORPRINTKDS_PRINTZAPPDELIVERY Then '2 Melnevex Delivery Print Job Order By Bartender Software
                                Call GenerateJobOrderHeader_MelnevexDelivery(transactionSaleMode, printDateTime, orderBookTextHeader, orderStaffName, reprintHeader, dtJobOrderHeader, dtDepositDetail,
                                                                         tableNo, allMergeTableNo, noCustomer, dv(ordRowCount)("OrderComputerName"), memberCode, customerName, queueNo, printRedColor, dv(ordRowCount)("PrintRecordNo"), dv(ordRowCount)("DurationTime"))
                            Else
                                Call GenerateJobOrderHeader(transactionSaleMode, printDateTime, orderBookTextHeader, orderStaffName, reprintHeader, dtJobOrderHeader, dtDepositDetail,
                                                      tableNo, allMergeTableNo, noCustomer, dv(ordRowCount)("OrderComputerName"), memberCode, customerName, queueNo, billRefNo, printRedColor, dv(ordRowCount)("PrintRecordNo"))
                            End If

                            linkRefNo = 0
                        End If
                    End If

                    '#ADDED on 24-10-2011'
                    Select Case dv(ordRowCount)("ProductSetType")
                        Case EnumProductSetType.ProductSet, EnumProductSetType.ProductAddInProductSet
                            ' A product set row whose OrderLinkID differs from the previous one
                            ' begins a new set, so a flexible product header is written for it.
                            If prevOrderLinkID <> dv(ordRowCount)("OrderLinkID") Then
                                'OrderLinkID use to link and print Product in Product set that set to print job order by line from Order Setting show Combined order or not'
                                If Not startPrint And Not jobOrderProperty.SpaceBetweenOrder = 0 Then
                                    checkPartialCutVariableIsSet = True
                                    ' A space line is added only when the row is not directly
                                    ' under a header, spacing is configured, and the previous view
                                    ' row was also a product set row. Row 0 never gets a space
                                    ' line.
                                    Select Case ordRowCount
                                        Case 0
                                            checkPartialCutVariableIsSet = False
                                        Case Is >= 1
                                            Select Case dv(ordRowCount - 1)("ProductSetType")
                                                Case EnumProductSetType.ProductSet, EnumProductSetType.ProductAddInProductSet
                                                    checkPartialCutVariableIsSet = True
                                                Case Else
                                                    checkPartialCutVariableIsSet = False
                                            End Select
                                        Case Else
                                            checkPartialCutVariableIsSet = False
                                    End Select

                                    ' The space line is an empty entry of type JobOrderSpace,
                                    ' added straight to the buffer.
                                    If checkPartialCutVariableIsSet = True Then
                                        'print space between order'
                                        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData("", "", "", TypeOfPrinted.JobOrderSpace, False, 0))
                                    End If
                                End If

                                'Print Flexible Product'
                                If dv(ordRowCount)("ForPrintKDSType") = ISFORPRINTKDS_NORMAL Then
                                    ' Only normal (non-Melnevex) tickets get the flexible product
                                    ' header. linkRefNo is passed along with the whole view and
                                    ' the set's OrderLinkID.
                                    Call GenerateJobOrderForFlexibleProductHeader(dv, dv(ordRowCount)("OrderLinkID"), dtComment, printRedColor, False, linkRefNo)
                                End If
                                ' Remembering the set stops the header from being repeated for the
                                ' set's following rows.
                                prevOrderLinkID = dv(ordRowCount)("OrderLinkID")
                            End If
                    End Select

                    'Added on 01-07-2014
                    dtComponent = New DataTable
                    ' A fresh empty table is created for every row. Rows whose type or setting is
                    ' not matched therefore print no components.
                    If FrontUtil.clsUtilData.POSShopProperty("PrintProductComponentAmountToKitchen") <> PrintComponent_Property_Enum.None Then
                        'Select Case the Product type to check for print Recipe'
                        Select Case dv(ordRowCount)("ProductSetType")
                            Case EnumProductType.Normal, EnumProductType.ComponentProduct, EnumProductSetType.ProductSet, EnumProductSetType.Package,
                                EnumProductSetType.ProductAddInProductSet, EnumProductSetType.SingleFreeProduct, EnumProductSetType.ComponentFreeProduct
                                Select Case FrontUtil.clsUtilData.POSShopProperty("PrintProductComponentAmountToKitchen")
                                    Case PrintComponent_Property_Enum.IsPrint
                                        ' dtComponent is emptied for every row above, so a
                                        ' row whose type or setting is not matched here prints
                                        ' no components. Settings 1 and 2 differ only in the
                                        ' boolean argument; any other value fetches nothing.
                                        dtComponent = GetSelectComponentForPrint(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, dv(ordRowCount)("OrderDetailID"), dv(ordRowCount)("ProductID"), dv(ordRowCount)("SaleMode"), saleDate, False, isFromTempTable)
                                    Case PrintComponent_Property_Enum.IsOverwriteAmount
                                        dtComponent = GetSelectComponentForPrint(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, dv(ordRowCount)("OrderDetailID"), dv(ordRowCount)("ProductID"), dv(ordRowCount)("SaleMode"), saleDate, True, isFromTempTable)
                                End Select
                        End Select
                    End If
                    'Added END on 01-07-2014

                    'Modified on 15-08-2015'
                    If dv(ordRowCount)("ForPrintKDSType") = ISFORPRINTKDS_PRINTZAPPDELIVERY Then
                        ' The Melnevex line builder receives the whole view and the row index, not
                        ' just the row.
                        Call GenerateJobOrderForNormalProduct_MelnevexDelivery(transactionSaleMode, dv, ordRowCount, dtComponent, dtComment, tableNo, printRedColor, False, 0, linkRefNo)
                    ElseIf dv(ordRowCount)("DurationTime") = 0 Then
                        ' A DurationTime of 0 marks an ordinary product line. Any other value is
                        ' treated as a spa service and printed with the spa staff table.
                        Call GenerateJobOrderForNormalProduct(transactionSaleMode, dv(ordRowCount), dtComponent, dtComment, tableNo, printRedColor, False, 0, linkRefNo)
                    Else
                        Call GenerateJobOrderForSpaProduct(dv(ordRowCount), dtSpaStaff, dtComponent, dtComment, printRedColor, 0)
                    End If

                    'Added on 21-06-2010'
                    Select Case dv(ordRowCount)("ProductSetType")
                        Case EnumProductType.ComponentProduct, EnumProductSetType.ProductInPackage, EnumProductSetType.Package,
                            EnumProductSetType.SingleFreeProduct, EnumProductSetType.PackageFreeProduct, EnumProductSetType.ComponentFreeProduct
                            checkSortForPrint = True
                        Case EnumProductType.FlexibleProduct
                            'Modified on 14-07-2015'
                            If FrontUtil.clsUtilData.POSAddProductInProductSetInOrder = True Then
                                checkSortForPrint = True
                            End If
                    End Select
                    'Added on 21-06-2010'

                    If FrontUtil.clsUtilData.POSJobOrderToDBFeature <> JobOrderToDBFeature_Data.NoneFeature Then
                        ' The row's OrderDetailID is added to the list that is saved with the
                        ' ticket when the ticket is closed.
                        Call InsertOrderIDToSaveOrderID(dv(ordRowCount)("OrderDetailID"), orderIDToUpdateSaveOrderID)
                    End If

                Catch myex As Exception
                    ' A failure on any row ends the whole call with False. Later rows are not
                    ' processed and the open ticket is neither printed nor saved.
                    If clsVariable.FromPrintManager = False Then
                        POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog("Error At PrintJobOrder Function." & vbLf & myex.Message, "POSPrintJobOrder Error", MessageBoxIcon.Error)
                    Else
                        Call POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, "Error At PrintJobOrder Function." & vbLf & myex.ToString)
                    End If
                    Return False
                End Try

                ' After the first printed row of a ticket, later rows are no longer treated as
                ' directly under the header.
                startPrint = False
                ' The last printed row's KDS type is recorded for the final flush after the loop.
                printedForPrintKDSType = dv(ordRowCount)("ForPrintKDSType")

            ElseIf curForPrintKDSType = ISFORPRINTKDS_PRINTZAPPDELIVERY And curForPrintKDSType <> dv(ordRowCount)("ForPrintKDSType") Then
                ' A skipped row that follows a Melnevex row of a different KDS type flushes the
                ' Melnevex ticket here. It is saved or sent to the Melnevex printer without a
                ' footer.
                If FrontUtil.clsUtilData.POSJobOrderToDBFeature <> JobOrderToDBFeature_Data.NoneFeature Then
                    Call SavePrintJobOrderIntoDB(transID, transComID, orderIDToUpdateSaveOrderID, orderFromComID, curForPrintKDSType,
                                             jobOrderPrevPrinterID, jobOrderPrinterName, jobOrderPrinterProperty, saleDate, True)

                    ReDim orderIDToUpdateSaveOrderID(-1)
                Else
                    Call JobOrderForZapDelivery.PrintJobOrderForMelnevexDeliveryToPrinter(clsVariable, False, True, jobOrderProperty, jobOrderFormat, jobOrderPrinterName, JOBORDER_DOCUMENTNAME, arrayPOSOrderToPrint)
                End If
            End If

        Next

        ' jobOrderPrevPrinterID stays -1 only if no row reached the printing branch. In that case
        ' there is no open ticket to flush.
        If jobOrderPrevPrinterID <> -1 Then
            Try
                ' The footer and print path follow the last printed row, not a row skipped
                ' after it.
                curForPrintKDSType = printedForPrintKDSType

                If dtJobOrderFooter.Rows.Count <> 0 And curForPrintKDSType = ISFORPRINTKDS_NORMAL Then
                    Call GenerateJobOrderForHeaderOrFooter(clsVariable, dtJobOrderFooter, False, 0)
                End If

                ' After the loop the printer name is written to the job order log, not the general
                ' log that the in-loop flush uses.
                If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
                    FrontUtil.clsUtilData.WriteJobOrderToLogFile("Print Job Order To Printer : " & jobOrderPrinterName, "", clsVariable.LogFileExtName)
                End If

                If FrontUtil.clsUtilData.POSJobOrderToDBFeature <> JobOrderToDBFeature_Data.NoneFeature Then
                    Call SavePrintJobOrderIntoDB(transID, transComID, orderIDToUpdateSaveOrderID, orderFromComID, curForPrintKDSType,
                                                      jobOrderPrevPrinterID, jobOrderPrinterName, jobOrderPrinterProperty, saleDate, True)

                    ReDim orderIDToUpdateSaveOrderID(-1)

                Else
                    'Added on 15-08-2015'
                    If curForPrintKDSType = ISFORPRINTKDS_PRINTZAPPDELIVERY Then
                        ' The last ticket goes through the same Melnevex or normal print path as
                        ' the in-loop flushes, chosen by the last printed row's type.
                        Call JobOrderForZapDelivery.PrintJobOrderForMelnevexDeliveryToPrinter(clsVariable, False, True, jobOrderProperty, jobOrderFormat, jobOrderPrinterName, JOBORDER_DOCUMENTNAME, arrayPOSOrderToPrint)
                    Else
                        Call PrintJobOrderToPrinter(False, True)
                    End If
                    'Added END on 15-08-2015

                End If

            Catch myex As Exception
                If clsVariable.FromPrintManager = False Then
                    POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog("Error At PrintJobOrder Function." & vbLf & myex.ToString, "POSPrintJobOrder Error", MessageBoxIcon.Error)
                End If
                ' Unlike the in-loop handler, this one always records the error detail with the
                ' ordering computer ID, and shows a dialog only outside the print manager.
                Call POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, "Error At PrintJobOrder Function.(Order From ComputerID = " & orderFromComID & vbLf & myex.ToString)
                Return False
            End Try

        End If

        '2014-09-02
        If FrontUtil.clsUtilData.POSJobOrderToDBFeature <> JobOrderToDBFeature_Data.NoneFeature And clsVariable.FromWebService = False Then
            ' Runs only when tickets were saved to the database and the call did not come from the
            ' web service. It notifies the front print manager with the transaction, computer,
            ' staff and table.
            Call SendMessageToFrontPrintManager(transID, transComID, orderFromComID, orderStaffID, tableID, "PrintJobOrder")
        End If

        ' True means every row was processed and every ticket was printed or saved without an
        ' exception.
        Return True

    End Function

#End Region

#End Region

#End Region

End Class
