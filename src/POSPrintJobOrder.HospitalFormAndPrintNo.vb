' Builds job-order slips for an order and either queues them in the database through
' SavePrintJobOrderIntoDB or prints them straight away, depending on
' clsUtilData.POSJobOrderToDBFeature. The hospital-form path prints one slip per order, and a
' companion routine later reads queued rows back and prints them grouped by PrintNo. Other
' routines give order lines a print-record number per printer, group and order book, restore those
' numbers for reprints, and print header-only slips to each printer plus any extra printers. The
' methods share the class-level buffer arrayPOSOrderToPrint, the print document pdocJobOrder and
' jobOrderProperty, so each builder clears the buffer before filling it.
Imports POSDBSQLFront.POSUtilSQL
Imports POSPrintJobOrder.PrintJobOrderModule
Imports System.Data.SqlClient
Imports pRoMiSeUtil.pRoMiSeUtil
Imports POSMySQL.POSControl
Imports POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage
Imports FrontUtil
Imports FrontUtil.POSLanguageFunction
Imports POSPrintProperty.POSPrintPropertyModule
Imports POSCenterModeExtension.POSCenterModeFunction
Imports System.Windows.Forms
Imports clsAdjustFormAndControl.AdjustFormAndControl
Imports FrontUtil.clsUtilData
Imports System.Drawing.Printing
Imports POSTypeClass
Imports POSTypeClass.OrderProperty_Data
Imports POSTypeClass.ProductStatus_Data
Imports POSPrintJobOrder.JobOrderUtil
Imports POSTypeClass.CommonData_Data
Imports COMMON_CLASS.Function_print_data
Imports BarcodeModuleClass.Barcode
Imports pRoMiSeProgramProperty
Imports POSTypeClass.OrderPrintProperty_Data
Imports POSTypeClass.JobOrderFooterProperty_Data
Imports POSTypeClass.CategoryType_Data
Imports POSTypeClass.PrinterType_Data
Imports POSTypeClass.JobOrderProperty_Data
Imports POSTypeClass.OrderSetProcessType_Data
Partial Public Class POSPrintJobOrder


#Region "Print Job Order"
#Region "PrintJobOrderForHospital Form"
    ''' <summary>
    ''' Collects every OrderDetailID of dtOrder into a comma-separated string and an integer array.
    ''' In queue mode it clears the shared buffer, puts the reprint header first with line type 7
    ''' and saves the IDs. Otherwise it sends the ID string directly to JobOrderModuleForHospital.
    ''' The print manager is notified only in queue mode when the call did not come through the web
    ''' service. The result is always True.
    ''' </summary>
    Private Function PrintJobOrderForHospitalForm(ByVal transID As Integer, ByVal transComID As Integer, ByVal dtOrder As DataTable, ByVal saleDate As Date, ByVal printDateTime As Date, ByVal orderFromComID As Integer, ByVal orderStaffID As Integer, ByVal reprintHeader As String, ByVal isFromTempTable As Boolean) As Boolean
        Dim saveOrderID() As Integer = New Integer() {}
        Dim orderDetailID As String = ""

        For i As Integer = 0 To dtOrder.Rows.Count - 1
            orderDetailID = orderDetailID & dtOrder.Rows(i)("OrderDetailID") & ", "
            ReDim Preserve saveOrderID(i)
            saveOrderID(i) = CInt(dtOrder.Rows(i)("OrderDetailID"))
        Next
        If orderDetailID <> "" Then
            ' Trims the trailing ", ", so IDs 12 and 15 give "12, 15, " and then "12, 15". An
            ' empty table gives "-1" instead, so the list passed on is never empty.
            orderDetailID = Mid(orderDetailID, 1, Len(orderDetailID) - 2)
        Else
            orderDetailID = "-1"
        End If
        If clsUtilData.POSJobOrderToDBFeature <> JobOrderToDBFeature_Data.NoneFeature Then
            arrayPOSOrderToPrint.Clear()
            If reprintHeader <> "" Then
                arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(reprintHeader, "", 7, False))
            End If
            SavePrintJobOrderIntoDB(transID, transComID, saveOrderID, orderFromComID, 0, 0, "", "", saleDate, True)
            ' Resets the array to zero elements after the save.
            ReDim saveOrderID(-1)
        Else
            JobOrderModuleForHospital.PrintJobOrderHospitalToPrinter(clsVariable, transID, transComID, orderDetailID, isFromTempTable, printDateTime, reprintHeader, "", False)
        End If
        If clsUtilData.POSJobOrderToDBFeature <> JobOrderToDBFeature_Data.NoneFeature And Not clsVariable.FromWebService Then
            SendMessageToFrontPrintManager(transID, transComID, orderFromComID, orderStaffID, 0, "PrintJobOrderHospital")
        End If

        Return True
    End Function
    ''' <summary>
    ''' Expects dtPrintJobOrder to be ordered so rows sharing a PrintNo sit together, because a
    ''' group is flushed whenever PrintNo changes. The loop runs one step past the last row so the
    ''' final group is also printed. Trace for PrintNo values 3, 3, 5: rows 0 and 1 accumulate, i=2
    ''' prints group 3 with their IDs, and i=3 prints group 5. Always returns True.
    ''' </summary>
    Public Function PrintJobOrderForHospitalFormFromDBToPrinter(ByVal transID As Integer, ByVal transComID As Integer, ByVal isFromTempTable As Boolean, ByVal printDateTime As Date, ByVal dtPrintJobOrder As DataTable, ByRef resultText As String) As Boolean
        Dim isPrintNow As Boolean
        Dim beforePrintNo As Integer
        Dim i As Integer
        If dtPrintJobOrder.Rows.Count > 0 Then
            Dim orderDetailID As String = ""
            Dim dtOrder As DataTable
            For i = 0 To dtPrintJobOrder.Rows.Count
                If i = 0 Then
                    isPrintNow = False
                ElseIf i = dtPrintJobOrder.Rows.Count Then
                    isPrintNow = True
                ElseIf beforePrintNo <> dtPrintJobOrder.Rows(i)("PrintNo") Then
                    isPrintNow = True
                Else
                    isPrintNow = False
                End If
                If isPrintNow = True Then
                    If orderDetailID <> "" Then
                        orderDetailID = Mid(orderDetailID, 1, Len(orderDetailID) - 2)
                    Else
                        orderDetailID = "-1"
                    End If
                    ' Fetches this PrintNo's lines only to read LeftText from the first row, which
                    ' is passed on as the slip's header text; a missing row or DBNull gives "".
                    dtOrder = JobOrderSQL.GetPrintJobOrderLineDetailForPrintHospitalForm(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, CStr(beforePrintNo), True)
                    Dim leftText As String
                    If dtOrder.Rows.Count = 0 Then
                        leftText = ""
                    Else
                        If IsDBNull(dtOrder.Rows(0)("LeftText")) Then
                            leftText = ""
                        Else
                            leftText = dtOrder.Rows(0)("LeftText")
                        End If
                    End If
                    JobOrderModuleForHospital.PrintJobOrderHospitalToPrinter(clsVariable, transID, transComID, orderDetailID, isFromTempTable, printDateTime, leftText, CStr(beforePrintNo), True)
                    orderDetailID = ""
                End If
                ' Stops here on the extra pass, before Rows(i) would be read past the end.
                If i = dtPrintJobOrder.Rows.Count Then
                    Exit For
                End If
                ' The PrintNo of the current row becomes the value the next row is compared
                ' against.
                beforePrintNo = dtPrintJobOrder.Rows(i)("PrintNo")
                orderDetailID = orderDetailID & dtPrintJobOrder.Rows(i)("OrderDetailID") & ", "
            Next

        End If
        Return True
    End Function


#End Region
#Region "Print Job Order To Printer"
    ''' <summary>
    ''' Appends orderID to the array only if it is not already there, growing the array by one slot.
    ''' Example: {4, 9} plus 9 stays {4, 9}, while plus 7 becomes {4, 9, 7}.
    ''' </summary>
    Private Sub InsertOrderIDToSaveOrderID(ByVal orderID As Integer, ByRef saveOrderID() As Integer)
        Dim flagFound As Boolean = False
        For i = 0 To saveOrderID.Count - 1
            If saveOrderID(i) = orderID Then
                flagFound = True
                Exit For
            End If
        Next
        If flagFound = True Then
            Exit Sub
        End If
        ReDim Preserve saveOrderID(saveOrderID.Count)
        saveOrderID(saveOrderID.Count - 1) = orderID


    End Sub
    ''' <summary>
    ''' Numbers order lines, starting after the transaction's current maximum print number. Each
    ''' distinct printer starts a new number. Within a printer, each PrintGroup 0 line gets its own
    ''' number. In other groups a change of OrderNumber or OrderBookNo also starts a new number when
    ''' RecordInOrderBook is on. Example, starting at 10, for printer 2 group 1, printer 2 group 1,
    ''' printer 2 group 0, printer 3 group 1: the numbers are 11, 11, 12, 13. Each number is written
    ''' to the row and stored through InsertOrderPrintNoRecord.
    ''' </summary>
    Private Function SetPaperPrintNoForOrderForPrintWhenSubmitOrder(ByVal transID As Integer, ByVal transComID As Integer, ByVal dtOrder As DataTable) As Boolean
        Dim dvOrder As DataView
        Dim flagSkipRunPrintGroupZero As Boolean

        Dim beforePrinterID As Integer = -1
        Dim PrintRecordNo As Integer
        Dim beforeOrderBookNo As String = ""
        Dim beforeOrderNumber As String = ""
        Dim flagSkip As Boolean
        Dim saveOrderLinkID As Integer
        Dim orderBookNo As String
        Dim orderNumber As String
        PrintRecordNo = JobOrderSQL.GetMaxPrintNoRecord(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)

        dvOrder = dtOrder.DefaultView
        ' The numbering depends on this order: by printer, higher print groups first, then split,
        ' link and detail ID. The sort is applied to dtOrder's DefaultView, so the caller's table
        ' view is re-sorted too.
        dvOrder.Sort = "PrinterID, PrintGroup DESC, SplitNo, OrderLinkID, OrderDetailID "
        For i As Integer = 0 To dvOrder.Count - 1
            flagSkip = False
            ' Lines with printer -1 or product set type 6 or 7 get no print-record number at all.
            If dvOrder(i)("PrinterID") = -1 Then
                flagSkip = True
            Else
                Select Case dvOrder(i)("ProductSetType")
                    Case 6, 7
                        flagSkip = True
                End Select
            End If
            If flagSkip = True Then Continue For
            If dvOrder(i)("PrinterID") <> beforePrinterID Then
                PrintRecordNo = PrintRecordNo + 1
                beforePrinterID = CInt(dvOrder(i)("PrinterID"))
                saveOrderLinkID = -1

                ' On a printer change, only the order book and order number are recorded as the
                ' baseline; they do not cause a second increment.
                If clsUtilData.POSComputerProperty("RecordInOrderBook") <> 0 Then
                    If Not IsDBNull(dvOrder(i)("OrderBookNo")) Then
                        beforeOrderBookNo = CStr(dvOrder(i)("OrderBookNo"))
                    Else
                        beforeOrderBookNo = ""
                    End If
                    If Not IsDBNull(dvOrder(i)("OrderNumber")) Then
                        beforeOrderNumber = CStr(dvOrder(i)("OrderNumber"))
                    Else
                        beforeOrderNumber = ""
                    End If
                End If
            ElseIf dvOrder(i)("PrintGroup") = 0 Then
                flagSkipRunPrintGroupZero = False
                ' A type -6 line in group 0 stays on the previous number when it shares the
                ' OrderLinkID of the -6 line just before it and
                ' PrintFlexibleProductFromItsOwnPrinter is 1.
                If dvOrder(i)("ProductSetType") = -6 Then
                    If saveOrderLinkID = dvOrder(i)("OrderLinkID") And dvOrder(i)("PrintFlexibleProductFromItsOwnPrinter") = 1 Then
                        flagSkipRunPrintGroupZero = True
                    End If
                End If
                If flagSkipRunPrintGroupZero = False Then
                    PrintRecordNo = PrintRecordNo + 1
                    saveOrderLinkID = -1
                End If
            Else
                If clsUtilData.POSComputerProperty("RecordInOrderBook") <> 0 Then
                    If Not IsDBNull(dvOrder(i)("OrderBookNo")) Then
                        orderBookNo = CStr(dvOrder(i)("OrderBookNo"))
                    Else
                        orderBookNo = ""
                    End If
                    If Not IsDBNull(dvOrder(i)("OrderNumber")) Then
                        orderNumber = CStr(dvOrder(i)("OrderNumber"))
                    Else
                        orderNumber = ""
                    End If

                    If orderNumber <> beforeOrderNumber Or orderBookNo <> beforeOrderBookNo Then
                        PrintRecordNo = PrintRecordNo + 1
                        saveOrderLinkID = -1
                        beforeOrderNumber = orderNumber
                        beforeOrderBookNo = orderBookNo
                    End If
                End If
            End If
            ' Remembers the link of every -6 line so the check above can match the next one. Any
            ' new number resets saveOrderLinkID to -1 first.
            If dvOrder(i)("ProductSetType") = -6 Then
                saveOrderLinkID = dvOrder(i)("OrderLinkID")
            End If

            dvOrder(i)("PrintRecordNo") = PrintRecordNo


            JobOrderSQL.InsertOrderPrintNoRecord(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, CInt(dvOrder(i)("OrderDetailID")), PrintRecordNo)
        Next
        Return True

    End Function


    ''' <summary>
    ''' For reprints, copies each line's stored PrintNo into PrintRecordNo by matching
    ''' OrderDetailID. Lines with no stored record keep their current value. An empty table returns
    ''' before any query is made.
    ''' </summary>
    Private Sub SetPaperPrintNoForOrderForPrintForReprintOrder(ByVal transID As Integer, ByVal transComID As Integer, ByRef dtOrder As DataTable, ByVal isTempTable As Boolean)
        Dim dtPrintNo As DataTable
        Dim orderDetailID As String = ""
        For i As Integer = 0 To dtOrder.Rows.Count - 1
            orderDetailID = orderDetailID & dtOrder.Rows(i)("OrderDetailID") & ", "
        Next
        If orderDetailID <> "" Then
            orderDetailID = Mid(orderDetailID, 1, Len(orderDetailID) - 2)
        Else
            Exit Sub
        End If
        dtPrintNo = JobOrderSQL.GetPrintNoRecordForPrintOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, orderDetailID, isTempTable)
        For h As Integer = 0 To dtOrder.Rows.Count - 1
            For i As Integer = 0 To dtPrintNo.Rows.Count - 1
                If dtOrder.Rows(h)("OrderDetailID") = dtPrintNo.Rows(i)("OrderDetailID") Then
                    dtOrder.Rows(h)("PrintRecordNo") = dtPrintNo.Rows(i)("PrintNo")
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Prints one header-only slip per distinct printer. Each slip holds the header rows, the table
    ''' or queue number, an optional reprint header, the server time with the staff name, and the
    ''' footer. In queue mode the line IDs for each printer are saved with its slip. Afterwards the
    ''' same output goes to each additional printer. Any exception is shown or logged, and the
    ''' function returns False.
    ''' </summary>
    Private Function PrintJobOrderOnlyHeaderToEachPrinter(ByVal transID As Integer, ByVal transComID As Integer, ByVal saleDate As Date, ByVal orderStaffName As String, ByVal tableNo As String, ByVal queueNo As String, ByVal noCustomer As Integer, ByVal memberCode As String, ByVal customerName As String, ByVal dtOrder As DataTable, ByVal reprintHeader As String, ByVal dtJobOrderHeader As DataTable, ByVal dtJobOrderFooter As DataTable, ByVal printRedColor As Boolean, ByVal orderFromComID As Integer, ByVal additionalPrinterName() As String) As Boolean
        Dim i As Integer
        Dim beforePrinterID As Integer = -1
        Dim propertyName As String = ""
        Dim jobOrderPrinterName As String
        Dim flagSkip As Boolean
        Dim dvOrder As DataView
        Dim saveOrderID() As Integer = New Integer() {}

        Dim startPos As Integer
        Dim printerPropertyText As String
        Dim summaryPrinterList As List(Of JobOrderSummaryPrinterListProperty_Data)

        ' From the print manager, the ordering computer's printer is looked up once if any line
        ' targets printer 0; it is used later in the Case 0 branch.
        If clsVariable.FromPrintManager Then
            For i = 0 To dtOrder.Rows.Count - 1
                If dtOrder.Rows(i)("PrinterID") = 0 Then
                    jobOrderComputerPrinterName = JobOrderSQL.GetComputerPrinterName(clsVariable.POSDBUtil, clsVariable.POSConn, orderFromComID)
                    Exit For
                End If
            Next
        End If

        ' When program property 24 is 1, lines are split with SplitPrintOrderByAmount before the
        ' view is sorted.
        If ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 24, 0) = 1 Then
            SplitPrintOrderByAmount(dtOrder, -1)
        End If

        If clsUtilData.POSShopProperty("NotPrintOrderWhenCreateOrderProcess") = 1 Then
            For i = 0 To dtOrder.Rows.Count - 1
                ' The For bound was fixed when the loop started, so this guard stops indexing past
                ' the shrunken table after removals. The decrement makes the row that moved into
                ' position i get checked. Example: with 3 rows where row 0 is removed, i returns
                ' to 0 for the old row 1, and the loop exits once i reaches the new Count of 2.
                If i >= dtOrder.Rows.Count Then Exit For
                If dtOrder.Rows(i)("ProcessOrderNo") > 0 Then
                    dtOrder.Rows.RemoveAt(i)
                    i = i - 1
                End If
            Next
        End If
        dvOrder = dtOrder.DefaultView
        dvOrder.Sort = "PrinterID, PrintGroup DESC, SplitNo, OrderLinkID, OrderDetailID "
        jobOrderPrinterName = ""
        arrayPOSOrderToPrint.Clear()


        For i = 0 To dvOrder.Count - 1

            flagSkip = False
            If (dvOrder(i)("PrinterID") = -1 Or dvOrder(i)("PrinterName") = "") Then
                flagSkip = True
            Else
                Select Case dvOrder(i)("ProductSetType")
                    Case 6, 7
                        flagSkip = True
                End Select
            End If
            If flagSkip = True Then Continue For
            Try
                ' On a printer change, the previous printer's slip is first saved or printed, then
                ' the buffer is refilled for the new printer. The last printer is flushed after
                ' the loop.
                If dvOrder(i)("PrinterID") <> beforePrinterID Then
                    If jobOrderPrinterName <> "" Then
                        If clsUtilData.POSJobOrderToDBFeature <> JobOrderToDBFeature_Data.NoneFeature Then
                            SavePrintJobOrderIntoDB(transID, transComID, saveOrderID, orderFromComID, 0, beforePrinterID, jobOrderPrinterName, propertyName, saleDate, True)
                            ReDim saveOrderID(-1)
                        Else
                            PrintJobOrderToPrinter(False, True)
                        End If
                    End If
                    ' Printer 0 uses the ordering computer's printer, or the default printer if
                    ' that name is empty. Printer 1 uses the default printer. Other IDs use the
                    ' PrinterName column.
                    Select Case dvOrder(i)("PrinterID")
                        Case 0

                            jobOrderPrinterName = jobOrderComputerPrinterName
                            If jobOrderPrinterName = "" Then
                                jobOrderPrinterName = PrintUtilNET.PritUtilNET.PrintDocumentDefaultPrinter(pdocJobOrder.PrinterSettings)
                            End If
                        Case 1
                            jobOrderPrinterName = PrintUtilNET.PritUtilNET.PrintDocumentDefaultPrinter(pdocJobOrder.PrinterSettings)
                        Case -1
                            jobOrderPrinterName = ""
                        Case Else
                            jobOrderPrinterName = dvOrder(i)("PrinterName")
                    End Select
                    beforePrinterID = dvOrder(i)("PrinterID")
                    If beforePrinterID <> -1 Then
                        ' Printer names are checked only when printing directly. An invalid
                        ' printer falls back to the default, and the failure is shown in a dialog
                        ' or logged to the database when running under the print manager.
                        If clsUtilData.POSJobOrderToDBFeature = JobOrderToDBFeature_Data.NoneFeature Then
                            pdocJobOrder.PrinterSettings.PrinterName = jobOrderPrinterName
                            If (Not pdocJobOrder.PrinterSettings.IsValid()) Then
                                If clsVariable.FromPrintManager = False Then
                                    MessageDialog(GetLanguageText(25, 2, "ไม่สามารถพิมพ์รายการไปยังเครื่อง ") & " " & jobOrderPrinterName & " " & GetLanguageText(25, 3, "ได้ กรุณาตรวจสอบก่อนทำการพิมพ์ใหม่ด้วย"), GetLanguageText(25, 4, "ไม่พบเครื่องพิมพ์"), MessageBoxIcon.Exclamation)
                                Else
                                    InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.POSLanguageFunction.GetLanguageText(25, 2, "ไม่สามารถพิมพ์รายการไปยังเครื่อง ") & " " & jobOrderPrinterName & " " & FrontUtil.POSLanguageFunction.GetLanguageText(25, 5, "ได้ โปรแกรมทำการพิมพ์ผ่านเครื่อง Default"))
                                End If
                                jobOrderPrinterName = PrintUtilNET.PritUtilNET.PrintDocumentDefaultPrinter(pdocJobOrder.PrinterSettings)
                                pdocJobOrder.PrinterSettings.PrinterName = jobOrderPrinterName
                            End If

                        End If
                        ' DBNull is replaced in the row itself, so the property parse and
                        ' propertyName below always receive a string.
                        If IsDBNull(dvOrder(i)("PrinterProperty")) Then
                            dvOrder(i)("PrinterProperty") = ""
                        End If
                        jobOrderProperty = JobOrderProperty_Data.SetJobOrderPrinterPropertyForPrint(defaultJobOrderPaperWidth, dvOrder(i)("PrinterProperty"))
                        propertyName = dvOrder(i)("PrinterProperty")
                        GenerateJobOrderForHeaderOrFooter(clsVariable, dtJobOrderHeader, True, 0)
                        ' The table number is used when present; the queue number is used only
                        ' when the table number is empty.
                        If tableNo <> "" Then
                            arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(tableNo, "", 6, printRedColor))
                        Else
                            arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(queueNo, "", 6, printRedColor))
                        End If

                        If reprintHeader <> "" Then
                            arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(reprintHeader, "", 0, printRedColor))
                        End If

                        Dim dtPrintDate As String
                        ' The time comes from the database server rather than the local clock and
                        ' is formatted with the receipt date format.
                        dtPrintDate = FormatDateTimeForDisplay(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn), FrontUtil.clsUtilData.StringFormat_PrintReceiptDateTime, clsUtilData.CurrentCultureString) & " " & orderStaffName
                        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(dtPrintDate, "", 0, printRedColor))
                        GenerateJobOrderForHeaderOrFooter(clsVariable, dtJobOrderFooter, False, 0)
                    End If
                End If

                ' Every non-skipped line's ID is collected once for the current printer's queued
                ' record. The list is emptied after each mid-loop save, but not after the final
                ' save, so the additional printers below are saved with the last printer's IDs.
                If clsUtilData.POSJobOrderToDBFeature <> JobOrderToDBFeature_Data.NoneFeature Then
                    InsertOrderIDToSaveOrderID(dvOrder(i)("OrderDetailID"), saveOrderID)
                End If

            Catch ex As Exception
                If clsVariable.FromPrintManager = False Then
                    MessageDialog("Error At PrintJobOrderOnlyHeaderToEachPrinter Function." & vbLf & ex.Message, "PrintJobOrderOnlyHeaderToEachPrinter Error", MessageBoxIcon.Error)
                Else
                    InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, "Error At PrintJobOrderOnlyHeaderToEachPrinter Function." & vbLf & ex.ToString)
                End If
                Return False
            End Try

        Next
        ' beforePrinterID is still -1 only when every line was skipped, and in that case nothing
        ' is flushed.
        If beforePrinterID <> -1 Then
            Try
                If clsUtilData.POSJobOrderToDBFeature <> JobOrderToDBFeature_Data.NoneFeature Then
                    SavePrintJobOrderIntoDB(transID, transComID, saveOrderID, orderFromComID, 0, beforePrinterID, jobOrderPrinterName, propertyName, saleDate, False)
                Else
                    PrintJobOrderToPrinter(False, False)
                End If
            Catch ex As Exception
                If clsVariable.FromPrintManager = False Then
                    MessageDialog("Error At PrintJobOrderOnlyHeaderToEachPrinter Function." & vbLf & ex.ToString, "PrintJobOrderOnlyHeaderToEachPrinter Error", MessageBoxIcon.Error)
                End If
                InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, "Error At PrintJobOrderOnlyHeaderToEachPrinter Function.(Order From ComputerID = " & orderFromComID & vbLf & ex.ToString)
                Return False
            End Try
        End If

        ' Each entry may take the form name:property. The text after the first colon sets
        ' jobOrderProperty, and only the name part is written back into the caller's array.
        ' Entries without a colon use default paper-width properties.
        For i = 0 To additionalPrinterName.Length - 1
            startPos = InStr(additionalPrinterName(i), ":")
            If startPos <> 0 Then
                printerPropertyText = Mid(additionalPrinterName(i), startPos + 1)
                jobOrderProperty = JobOrderProperty_Data.SetJobOrderPrinterPropertyForPrint(defaultJobOrderPaperWidth, printerPropertyText)
                additionalPrinterName(i) = Mid(additionalPrinterName(i), 1, startPos - 1)

                propertyName = printerPropertyText
            Else
                jobOrderProperty = New JobOrderProperty_Data(defaultJobOrderPaperWidth)
                propertyName = ""

            End If

            ' One entry can expand into several printer names. Each name is trimmed and validated,
            ' falls back to the default printer, and is saved or printed with printer ID 0.
            summaryPrinterList = JobOrderSummaryPrinterListProperty_Data.CreateListOfJobOrderSummaryProperty(additionalPrinterName(i))
            For Each printerProperty As JobOrderSummaryPrinterListProperty_Data In summaryPrinterList
                For h = 0 To printerProperty.PrinterName.Length - 1
                    pdocJobOrder.PrinterSettings.PrinterName = Trim(printerProperty.PrinterName(h))
                    If Not pdocJobOrder.PrinterSettings.IsValid Then
                        pdocJobOrder.PrinterSettings.PrinterName = PrintUtilNET.PritUtilNET.PrintDocumentDefaultPrinter(pdocJobOrder.PrinterSettings)
                    End If
                    beforePrinterID = 0
                    jobOrderPrinterName = pdocJobOrder.PrinterSettings.PrinterName
                    If clsUtilData.POSJobOrderToDBFeature <> JobOrderToDBFeature_Data.NoneFeature Then
                        SavePrintJobOrderIntoDB(transID, transComID, saveOrderID, orderFromComID, 0, beforePrinterID, jobOrderPrinterName, propertyName, saleDate, False)
                    Else
                        PrintJobOrderToPrinter(True, False)
                    End If
                Next
            Next

        Next
        ' Leaves the shared buffer empty for the next job.
        arrayPOSOrderToPrint.Clear()
        Return True
    End Function
#End Region
#End Region
End Class
