' Builds kitchen job-order output from a table of order rows, batching the rows by OrderPrinterID
' in the shared list arrayPOSKDSToPrint. PrintKDSOrder walks the rows, picks a printer name
' whenever the printer ID changes, fills null columns, works out a process time, resolves seat and
' staff names, and appends each row to the list. Each finished batch either goes to the database
' through KDS_SaveKDSPrintJobOrderIntoDB or is printed through PrintKDSOrderToPrinter, depending
' on clsUtilData.POSJobOrderToDBFeature. Rows for one printer must be adjacent, because every
' change of printer ID flushes the batch.
Imports System.Data
Imports System.Windows.Forms
Imports POSMySQL.POSControl
Imports POSMySQL.Public_Sub
Imports POSMySQL.ClassPropertyTool
Imports POSDBSQLFront.POSPrintAndDisplay
Imports POSDBSQLFront.POSManageTransaction
Imports POSDBSQLFront.POSUtilSQL
Imports MySql.Data.MySqlClient
Imports POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage
Imports FrontCenterObjectLib
Imports FrontCenterObjectLib.POSFrontCenterObject
Imports PrintUtilNET.PritUtilNET
Imports FrontUtil
Imports FrontUtil.POSLanguageFunction

Partial Public Class POSPrintJobOrder

#Region "Print KDS"

    ''' <summary>
    ''' Print KDS Order.
    ''' </summary>
    Private Function PrintKDSOrder(ByVal transID As Integer,
                                   ByVal transComID As Integer,
                                   ByVal processID As String,
                                   ByVal kdsStep As Integer,
                                   ByVal kdsID As Integer,
                                   ByVal dtOrder As DataTable,
                                   ByVal dtPrintStaff As DataTable,
                                   ByVal reprintHeader As String,
                                   ByVal printDateTime As Date,
                                   ByVal printFromComID As Integer,
                                   ByVal isFromTempTable As Boolean,
                                   ByVal forPrintType As Integer) As Boolean
        ' -1 means no batch is open yet; after the loop it also decides whether a last batch still
        ' needs flushing.
        Dim currentPrinterID As Integer = -1

        Dim i As Integer
        Dim kdsOrderNo As Integer
        Dim kdsStatus As Integer
        Dim intQty As Integer
        Dim strPrinterName As String = ""
        Dim strPrinterProperty As String = ""

        Dim dtmTmpProcessStartTime As Date
        Dim dtmTmpKDSStartTime As Date
        Dim dtmTmpProcessFinishTime As Date
        Dim dtmTmpKDSFinishTime As Date
        Dim intTmpProcessTime As Integer

        ' Unavailable printers are removed from the caller's table first. Null fixes and seat
        ' names are then written only into the copy.
        CheckAndRemoveNotAvailablePrinterFromDataTable(dtOrder, True)
        Dim tmpdtOrder As DataTable = dtOrder.Copy

        Dim AllSeatname() As DataRow
        ' The seat table is loaded once here and searched for each row below.
        Dim dtSeatName As DataTable = GetSeatName(clsVariable.POSDBUtil, clsVariable.POSConn, 0)
        Dim strTmpPrintStaffFirstname As String
        Dim logText As String

        ' The computer's own printer name is looked up at most once, and only if some row targets
        ' printer ID 0. It is kept in jobOrderComputerPrinterName for the Case 0 branch.
        For i = 0 To tmpdtOrder.Rows.Count - 1
            If tmpdtOrder.Rows(i).Item("OrderPrinterID") = 0 Then
                jobOrderComputerPrinterName = JobOrderSQL.GetComputerPrinterName(clsVariable.POSDBUtil, clsVariable.POSConn, printFromComID)
                Exit For
            End If
        Next

        ' Row-level logging happens only when printing directly; in database mode only printer
        ' switches are logged.
        If clsUtilData.POSSaveToLogFile And clsUtilData.POSJobOrderToDBFeature = JobOrderToDBFeature_Data.NoneFeature Then
            clsUtilData.WriteJobOrderToLogFile("Print KDS Job Order From KDS Front For TransactionID = " & transID & ", ComputerID = " & transComID, "", clsVariable.LogFileExtName)
        End If

        ' The list is shared by both methods and read while the document prints, so leftovers from
        ' an earlier call must not reach this batch.
        arrayPOSKDSToPrint.Clear()
        strPrinterName = ""
        strPrinterProperty = ""
        intQty = -1

        Dim bolIsError As Boolean


        For i = 0 To tmpdtOrder.Rows.Count - 1
            ' Rows with ID -1 or an empty PrinterName are skipped completely: they neither open a
            ' batch nor join one.
            bolIsError = False
            'If assume print error to default printer
            If tmpdtOrder.Rows(i)("OrderPrinterID") = -1 Or tmpdtOrder.Rows(i)("PrinterName") = "" Then
                bolIsError = True
            End If

            If bolIsError = False Then
                Try
                    ' currentPrinterID starts at -1 and such rows are skipped, so the first accepted
                    ' row always opens a batch. strPrinterName is still empty at that point, so
                    ' nothing is flushed.
                    If tmpdtOrder.Rows(i)("OrderPrinterID") <> currentPrinterID Then
                        'Print Old Printer
                        If strPrinterName <> "" Then
                            If clsUtilData.POSSaveToLogFile Then
                                clsUtilData.WriteJobOrderToLogFile("Print KDS Job Order To Printer : " & strPrinterName, "", clsVariable.LogFileExtName)
                            End If

                            ' The batch is flushed with the previous printer's ID, name and
                            ' property. In direct mode pdocJobOrder still points at that printer,
                            ' and passing True empties the list so the new batch starts clean.
                            If clsUtilData.POSJobOrderToDBFeature <> JobOrderToDBFeature_Data.NoneFeature Then
                                KDS_SaveKDSPrintJobOrderIntoDB(transID, transComID, processID, kdsStep, kdsID, printFromComID, forPrintType,
                                                               currentPrinterID, strPrinterName, strPrinterProperty, True)
                            Else
                                PrintKDSOrderToPrinter(True)
                            End If
                        End If
                        'Set Printer'
                        Select Case tmpdtOrder.Rows(i)("OrderPrinterID")
                            ' ID 0 uses the computer's printer and falls back to the default
                            ' printer when that name is empty. ID 1 always uses the default
                            ' printer. Other IDs use the row's own PrinterName.
                            Case 0
                                strPrinterName = jobOrderComputerPrinterName
                                If strPrinterName = "" Then strPrinterName = PrintDocumentDefaultPrinter(pdocJobOrder.PrinterSettings)
                            Case 1
                                strPrinterName = PrintDocumentDefaultPrinter(pdocJobOrder.PrinterSettings)
                            Case -1
                                strPrinterName = ""
                            Case Else
                                strPrinterName = tmpdtOrder.Rows(i)("PrinterName")
                        End Select

                        currentPrinterID = tmpdtOrder.Rows(i)("OrderPrinterID")
                        ' A null PrinterProperty becomes "" in the copy before it sets
                        ' jobOrderProperty, using defaultJobOrderPaperWidth as the base. The same
                        ' string is kept for the database save.
                        If IsDBNull(tmpdtOrder.Rows(i)("PrinterProperty")) Then tmpdtOrder.Rows(i)("PrinterProperty") = ""
                        jobOrderProperty = JobOrderProperty_Data.SetJobOrderPrinterPropertyForPrint(defaultJobOrderPaperWidth, tmpdtOrder.Rows(i)("PrinterProperty"))
                        strPrinterProperty = tmpdtOrder.Rows(i)("PrinterProperty")

                        If currentPrinterID <> -1 Then
                            If clsUtilData.POSSaveToLogFile Then
                                clsUtilData.WriteJobOrderToLogFile("Set Printer To " & strPrinterName, "", clsVariable.LogFileExtName)
                            End If

                            ' Only direct printing points the document at the printer and checks
                            ' it. An invalid name falls back to the default printer: a dialog
                            ' appears when run interactively, and an error row is written under
                            ' the print manager.
                            If clsUtilData.POSJobOrderToDBFeature = JobOrderToDBFeature_Data.NoneFeature Then
                                'Set Printer To Print'
                                pdocJobOrder.PrinterSettings.PrinterName = strPrinterName
                                If pdocJobOrder.PrinterSettings.IsValid = False Then
                                    If clsVariable.FromPrintManager = False Then
                                        MessageDialog(GetLanguageText(25, 2, "ไม่สามารถพิมพ์รายการไปยังเครื่อง ") & " " & strPrinterName & " " & GetLanguageText(25, 3, "ได้ กรุณาตรวจสอบก่อนทำการพิมพ์ใหม่ด้วย"), GetLanguageText(25, 4, "ไม่พบเครื่องพิมพ์"), MessageBoxIcon.Exclamation)
                                    Else
                                        InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, GetLanguageText(25, 2, "ไม่สามารถพิมพ์รายการไปยังเครื่อง ") & " " & strPrinterName & " " & GetLanguageText(25, 5, "ได้ โปรแกรมทำการพิมพ์ผ่านเครื่อง Default"))
                                    End If
                                    strPrinterName = PrintDocumentDefaultPrinter(pdocJobOrder.PrinterSettings)
                                    pdocJobOrder.PrinterSettings.PrinterName = strPrinterName
                                End If
                            End If
                        End If
                    End If

                    ' Null text columns become "" so the list entry gets strings and not DBNull.
                    If IsDBNull(tmpdtOrder.Rows(i)("SaleModeName")) Then tmpdtOrder.Rows(i)("SaleModeName") = ""
                    If IsDBNull(tmpdtOrder.Rows(i)("ProductHeaderName")) Then tmpdtOrder.Rows(i)("ProductHeaderName") = ""
                    If IsDBNull(tmpdtOrder.Rows(i)("ProductName")) Then tmpdtOrder.Rows(i)("ProductName") = ""
                    If IsDBNull(tmpdtOrder.Rows(i)("ProductComment")) Then tmpdtOrder.Rows(i)("ProductComment") = ""

                    ' Date.MinValue marks a missing time from here on.
                    If IsDBNull(tmpdtOrder.Rows(i)("ProcessStartTime")) Then tmpdtOrder.Rows(i)("ProcessStartTime") = Date.MinValue
                    If IsDBNull(tmpdtOrder.Rows(i)("ProcessFinishTime")) Then tmpdtOrder.Rows(i)("ProcessFinishTime") = Date.MinValue
                    dtmTmpProcessStartTime = tmpdtOrder.Rows(i)("ProcessStartTime")
                    dtmTmpProcessFinishTime = tmpdtOrder.Rows(i)("ProcessFinishTime")
                    If IsDBNull(tmpdtOrder.Rows(i)("KDSStartTime")) Then tmpdtOrder.Rows(i)("KDSStartTime") = Date.MinValue
                    If IsDBNull(tmpdtOrder.Rows(i)("KDSFinishTime")) Then tmpdtOrder.Rows(i)("KDSFinishTime") = Date.MinValue
                    dtmTmpKDSStartTime = tmpdtOrder.Rows(i)("KDSStartTime")
                    dtmTmpKDSFinishTime = tmpdtOrder.Rows(i)("KDSFinishTime")

                    ' Process time is in whole minutes from process start to KDS finish, and -1 if
                    ' any of those two or the KDS start time is missing. ProcessFinishTime is not
                    ' checked. Example: 10:00 to 10:25 gives 25. DateDiff counts minute boundaries
                    ' crossed, so 10:00:50 to 10:01:10 gives 1.
                    If dtmTmpProcessStartTime = Date.MinValue Or dtmTmpKDSStartTime = Date.MinValue Or dtmTmpKDSFinishTime = Date.MinValue Then
                        intTmpProcessTime = -1
                    Else
                        intTmpProcessTime = DateDiff(DateInterval.Minute, dtmTmpProcessStartTime, dtmTmpKDSFinishTime)
                    End If

                    If IsDBNull(tmpdtOrder.Rows(i)("DisplayTableName")) Then
                        tmpdtOrder.Rows(i)("DisplayTableName") = ""
                    End If
                    ' For a non-zero SeatID, SeatNo is replaced by the seat's SeatPrintName when
                    ' found and non-empty. A null or unreadable value is caught as "", which
                    ' leaves SeatNo as it was. The staff-name variable is borrowed here as a
                    ' temporary.
                    If tmpdtOrder.Rows(i)("SeatID") = 0 Then
                        'do nothing'
                    Else
                        AllSeatname = dtSeatName.Select("SeatID = " & tmpdtOrder.Rows(i)("SeatID"))
                        If AllSeatname.Length > 0 Then
                            Try
                                strTmpPrintStaffFirstname = AllSeatname(0)("SeatPrintName")
                            Catch ex As Exception
                                strTmpPrintStaffFirstname = ""
                            End Try
                            If Not strTmpPrintStaffFirstname = "" Then tmpdtOrder.Rows(i)("SeatNo") = strTmpPrintStaffFirstname
                        End If
                    End If
                    If IsDBNull(tmpdtOrder.Rows(i)("SeatNo")) Then tmpdtOrder.Rows(i)("SeatNo") = ""

                    ' KDSOrderNo is optional in the input table; -1 is passed when the column is
                    ' absent.
                    If tmpdtOrder.Columns.Contains("KDSOrderNo") Then
                        kdsOrderNo = tmpdtOrder.Rows(i)("KDSOrderNo")
                    Else
                        kdsOrderNo = -1
                    End If

                    ' AllSeatname is reused for staff rows. The first staff match on
                    ' SubmitOrderStaffID gives the first name, and no match gives "".
                    AllSeatname = dtPrintStaff.Select("StaffID = " & tmpdtOrder.Rows(i)("SubmitOrderStaffID"))
                    If AllSeatname.Length = 0 Then
                        strTmpPrintStaffFirstname = ""
                    Else
                        strTmpPrintStaffFirstname = AllSeatname(0)("StaffFirstName")
                    End If

                    ' forPrintType is fixed for the whole call, so kdsStatus is read from the row
                    ' only for type 0. For any other type it stays at its initial 0 for every row.
                    Select Case forPrintType
                        Case 0
                            kdsStatus = tmpdtOrder.Rows(i)("KDSStatus") 'for KDS Print, KDSStatus to know current step
                        Case Else
                            'do nothing
                    End Select

                    ' Appends one entry to the shared list; nothing is printed or saved until the
                    ' batch is flushed.
                    Call KDSDetailForPrint_Data.InsertKDSDetailToPrintList(arrayPOSKDSToPrint, tmpdtOrder.Rows(i)("TransactionID"), tmpdtOrder.Rows(i)("ComputerID"), tmpdtOrder.Rows(i)("OrderDetailID"), tmpdtOrder.Rows(i)("ProcessID"), tmpdtOrder.Rows(i)("SaleModeID"),
                                                     tmpdtOrder.Rows(i)("SaleModeName"), tmpdtOrder.Rows(i)("ProductHeaderName"), tmpdtOrder.Rows(i)("ProductName"), tmpdtOrder.Rows(i)("ProductComment"), tmpdtOrder.Rows(i)("ProductSetType"), tmpdtOrder.Rows(i)("OrderLinkID"), tmpdtOrder.Rows(i)("ProductAmount"), tmpdtOrder.Rows(i)("OrderDate"),
                                                     dtmTmpKDSStartTime, dtmTmpKDSFinishTime, dtmTmpProcessStartTime, dtmTmpProcessFinishTime, intTmpProcessTime, tmpdtOrder.Rows(i)("DisplayTableName"), tmpdtOrder.Rows(i)("SeatNo"), kdsOrderNo, kdsStatus, strTmpPrintStaffFirstname, forPrintType)

                    If clsUtilData.POSSaveToLogFile And clsUtilData.POSJobOrderToDBFeature = JobOrderToDBFeature_Data.NoneFeature Then
                        logText = "OrderDetailID = " & tmpdtOrder.Rows(i)("OrderDetailID") & ", ProcessID = " & tmpdtOrder.Rows(i)("ProcessID") & ", ProductName = " & tmpdtOrder.Rows(i)("ProductName") & ", DisplayTableName = " & tmpdtOrder.Rows(i)("DisplayTableName")
                        clsUtilData.WriteJobOrderToLogFile("Insert KDS Data : " & logText, "", clsVariable.LogFileExtName)
                    End If
                Catch ex As Exception
                    If clsVariable.FromPrintManager = False Then
                        MessageDialog("Error At PrintKDSOrder Function." & vbLf & ex.Message, "POSPrintKDSOrder Error", MessageBoxIcon.Hand)
                    Else
                        InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, "Error At PrintJobOrder Function." & vbLf & ex.ToString)
                    End If
                    Return False
                End Try
            End If
        Next

        ' currentPrinterID differs from -1 only if at least one row was accepted, so this flushes
        ' the last batch. Errors thrown by PrintKDSOrderToPrinter are caught here.
        If currentPrinterID <> -1 Then
            Try
                If clsUtilData.POSSaveToLogFile Then
                    clsUtilData.WriteJobOrderToLogFile("Print KDS Job Order To Printer : " & strPrinterName, "", clsVariable.LogFileExtName)
                End If

                If clsUtilData.POSJobOrderToDBFeature <> JobOrderToDBFeature_Data.NoneFeature Then
                    KDS_SaveKDSPrintJobOrderIntoDB(transID, transComID, processID, kdsStep, kdsID, printFromComID, forPrintType,
                                                   currentPrinterID, strPrinterName, strPrinterProperty, True)
                Else
                    PrintKDSOrderToPrinter(True)
                End If
            Catch ex As Exception
                ' Unlike the row loop, this handler writes the error detail to the database in
                ' every mode, and shows a dialog too when run interactively.
                If clsVariable.FromPrintManager = False Then
                    MessageDialog("Error At PrintKDSOrder Function." & vbLf & ex.ToString, "POSPrintKDSOrder Error", MessageBoxIcon.Hand)
                End If
                InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, "Error At PrintKDSOrder Function.(Order From ComputerID = " & printFromComID & vbLf & ex.ToString)
                Return False
            End Try
        End If

        Return True
    End Function

    ''' <summary>
    ''' Prints whatever is in arrayPOSKDSToPrint on pdocJobOrder, which must already point at the
    ''' batch's printer. It then optionally empties the list and resets the document name. It
    ''' returns True or throws.
    ''' </summary>
    Private Function PrintKDSOrderToPrinter(isClearPrintArray As Boolean) As Boolean
        Try
            ' An empty list prints nothing, but the list is still cleared and the name reset when
            ' asked.
            If arrayPOSKDSToPrint.Count = 0 Then
                'do nothing When not have order for Print
            Else
                If clsUtilData.POSSaveToLogFile Then
                    clsUtilData.WriteJobOrderToLogFile("Start Print KDS Order", "", clsVariable.LogFileExtName)
                End If
                ' StandardPrintController is set explicitly; it prints without showing a progress
                ' dialog.
                pdocJobOrder.PrintController = New System.Drawing.Printing.StandardPrintController
                If clsUtilData.POSSaveToLogFile Then
                    clsUtilData.WriteJobOrderToLogFile("Finish Set Print Controller", "", clsVariable.LogFileExtName)
                End If

                ' The flag is set before Print, so code that runs during printing sees this run as
                ' a KDS print.
                bolIsForPrintKDS = True

                ' Print runs the document's page events before returning. So the list must stay
                ' unchanged until this call ends, which is why clearing comes after it.
                pdocJobOrder.Print()

                If clsUtilData.POSSaveToLogFile Then
                    clsUtilData.WriteJobOrderToLogFile("Finish Print KDS Order To Printer", " ", clsVariable.LogFileExtName)
                    clsUtilData.WriteJobOrderToLogFile("", " ", clsVariable.LogFileExtName)
                End If
            End If

            ' Clearing here lets PrintKDSOrder start each new batch empty. The shared document
            ' gets its usual job-order name back for the next print.
            If isClearPrintArray Then
                arrayPOSKDSToPrint.Clear()
                pdocJobOrder.DocumentName = JOBORDER_DOCUMENTNAME
            End If
        Catch ex As Exception
            ' The exception goes to the caller. In PrintKDSOrder both call sites are inside Try
            ' blocks that report it and return False.
            Throw ex
        End Try

        Return True
    End Function

#End Region

End Class
