' Moves kitchen job-order print lines through the database. Buffered lines in
' arrayPOSOrderToPrint, or arrayPOSKDSToPrint for KDS, are turned into multi-row insert fragments
' and written in batches under one print number. Later they are read back, grouped by PrintNo and
' sent to printers. Printing chooses the hospital or the normal layout from
' clsVariable.JobOrderPrintForm, flushes each PrintNo group to its own printer, and then records
' each group's outcome in one serializable transaction that is retried on failure. The print pass
' clears and refills the same arrayPOSOrderToPrint that the save pass reads, and it shares
' pdocJobOrder, jobOrderProperty and clsVariable.POSConn between groups.
Imports System.Text
Imports POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage
Imports POSDBSQLFront.POSSaleMode
Imports POSDBSQLFront.POSManageTransaction
Imports POSDBSQLFront.POSPaymentTransaction
Imports FrontCenterObjectLib.CommonControlsClass
Imports pRoMiSeUtil.pRoMiSeUtil
Imports FrontUtil.clsUtilData
Imports pRoMiSeDBConnectorClass
Imports POSDBSQLFront.POSUtilSQL
Imports FrontUtil.POSDBSQLQuery
Imports POSOrderProcessSQL.POSOrderManageProcessSQL
Imports FrontCenterObjectLib
Imports FrontUtil.POSLanguageFunction
Imports POSPrintJobOrder.JobOrderSQL
Imports POSPrintJobOrder.JobOrderForZapDelivery
Imports System.Drawing.Printing
Imports PrintUtilNET.PritUtilNET
Imports System.Web
Partial Public Class POSPrintJobOrder

#Region "Save Job Order To DB"
    ''' <summary>
    ''' Writes each buffered line as a PrintJobOrderLineDetail row and each orderID entry as a
    ''' PrintJobOrderDetail row, all under the print number fetched once for this transaction and
    ''' sale date. Errors go to the error table and the log file and are not rethrown. The buffer is
    ''' cleared only when isClearPrintArray is True and both loops have finished.
    ''' </summary>
    Private Sub SavePrintJobOrderIntoDB(ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID() As Integer, ByVal orderFromComID As Integer, ByVal isPrintSummary As Integer, ByVal printerID As Integer, ByVal printerName As String, ByVal printerProperty As String, ByVal saleDate As Date, ByVal isClearPrintArray As Boolean)

        Dim count As Integer
        Dim queryString As StringBuilder
        Dim saveSQL As String
        Dim orderData As PrintJobOrder_Data

        Dim no_of_data As Integer
        Dim PrintNo As Integer
        Dim chkFlag As Boolean
        Dim isPrintRedColor As Integer

        Dim currentDateTime As String
        Dim currentDate As String
        Dim printJobOrderPrintNo As Integer

        ' The hospital form carries on even when the line buffer is empty, so its order rows in
        ' the second loop are still written. Every other form stops here when there is nothing to
        ' print.
        If clsVariable.JobOrderPrintForm = JobOrderPrintFormat.HospitalGovernment Then
        Else
            If arrayPOSOrderToPrint.Count = 0 Then
                Exit Sub
            End If
        End If

        ' When summaries are set to print on the ordering computer and that computer is a mobile
        ' order device, printerID and printerName are replaced by the fixed values below before
        ' anything is built. Every line row of this save then carries them.
        If clsVariable.IsiOrderPrintSummaryFromItsComputer = True And isPrintSummary = 1 Then
            If IsComputerMobileOriOrder(clsVariable.POSDBUtil, clsVariable.POSConn, orderFromComID) = True Then
                printerID = -100
                printerName = "PrintFromMobile"
            End If
        End If

        ' Server time, not local time, stamps the order rows. One print number is fetched up
        ' front, so every row written by this call shares it.
        currentDateTime = FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))
        printJobOrderPrintNo = GetPrintJobOrderPrintNo(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, saleDate, False)
        currentDate = FormatDateForMySQL(saleDate)

        queryString = New StringBuilder
        no_of_data = 0

        If POSSaveToLogFile = True Then
            WriteJobOrderToLogFile("Save Print Job Order To DB (Array Print = " & arrayPOSOrderToPrint.Count & " Line : " & "Print No = " & printJobOrderPrintNo & ", TransactionID = " & transID & ", ComputerID = " & transComID, "", clsVariable.LogFileExtName)
        End If
        Try
            ' The loop runs one step past the last index. At count = Count nothing is appended;
            ' that step only flushes the final partial batch. A batch is flushed before appending
            ' once 500 fragments are pending. For example, 1200 lines are sent as three
            ' statements, at count 500, 1000 and 1200, holding 500, 500 and 200 rows.
            For count = 0 To arrayPOSOrderToPrint.Count
                If count = 0 Then
                    chkFlag = False
                Else
                    If no_of_data >= 500 Then
                        chkFlag = True
                    Else
                        If count = arrayPOSOrderToPrint.Count Then
                            chkFlag = True
                        Else
                            chkFlag = False
                        End If
                    End If
                End If

                If chkFlag = True Then
                    saveSQL = queryString.ToString()
                    If saveSQL <> "" Then

                        If POSSaveToLogFile = True Then
                            WriteJobOrderToLogFile("Add Data Into PrintJobOrderLineDetail", "", clsVariable.LogFileExtName)
                        End If
                        ' Each fragment was appended with a trailing ", ", so the last two
                        ' characters are cut to leave a comma-separated list of value groups.
                        saveSQL = Mid(saveSQL, 1, Len(saveSQL) - 2)
                        AddDataIntoPrintJobLineDetail(clsVariable.POSDBUtil, clsVariable.POSConn, saveSQL)
                    End If

                    queryString = New StringBuilder
                    no_of_data = 0
                End If
                If count = arrayPOSOrderToPrint.Count Then
                    Exit For
                End If
                orderData = arrayPOSOrderToPrint(count)
                If orderData.IsPrintRedColor = True Then
                    isPrintRedColor = 1
                Else
                    isPrintRedColor = 0
                End If
                ' The loop index goes in as the line's position within this print number, and an
                ' empty string fills the fourth text slot. The printer, summary flag and sale date
                ' are the same on every line.
                queryString.Append(GenerateStringForAddPrintJobOrderLineDetail(transID, transComID, printJobOrderPrintNo, count, orderData.PrintAtLeft, orderData.PrintAtCenter, orderData.PrintAtRight, "", orderData.LineType, orderData.UseFontType, isPrintRedColor, isPrintSummary, printerID, printerName, printerProperty, currentDate) & ", ")
                no_of_data = no_of_data + 1
            Next

            ' The order loop starts from the builder reset by the last line flush, and it has no
            ' 500-row limit: all orderID entries go out in one statement when count reaches
            ' orderID.Count. An empty orderID writes nothing, because the only flush needs count >
            ' 0.
            For count = 0 To orderID.Count
                If count = 0 Then
                    chkFlag = False
                Else
                    If count = orderID.Count Then
                        chkFlag = True
                    Else
                        chkFlag = False
                    End If
                End If
                If chkFlag = True Then
                    saveSQL = queryString.ToString()
                    If saveSQL <> "" Then
                        If POSSaveToLogFile = True Then
                            WriteJobOrderToLogFile("Add Data Into PrintJobOrderDetail", "", clsVariable.LogFileExtName)
                        End If
                        saveSQL = Mid(saveSQL, 1, Len(saveSQL) - 2)

                        AddDataIntoPrintJobDetail(clsVariable.POSDBUtil, clsVariable.POSConn, saveSQL)
                    End If

                    queryString = New StringBuilder
                    no_of_data = 0

                End If
                If count = orderID.Count Then
                    Exit For
                End If
                ' Each order row shares the print number, summary flag, server time and ordering
                ' computer with the line rows written above.
                queryString.Append(GenerateStringForAddPrintJobOrder(transID, transComID, orderID(count), printJobOrderPrintNo, isPrintSummary, currentDateTime, currentDate, orderFromComID, 1) & ", ")
                no_of_data = no_of_data + 1
            Next
            ' Clearing happens only here, so an exception in either loop leaves the buffer as it
            ' was for the caller.
            If isClearPrintArray = True Then
                arrayPOSOrderToPrint.Clear()
            End If
        Catch ex As Exception
            ' The error text reuses saveSQL and names the transaction and computer. The exception
            ' ends here and is not passed on.
            saveSQL = "Error At SavePrintJobOrderIntoDB (TransactionID = " & transID & ", ComputerID = " & transComID & " : " & ex.ToString
            InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, saveSQL)
            If POSSaveToLogFile = True Then
                WriteJobOrderToLogFile(saveSQL, " ", clsVariable.LogFileExtName)
            End If
        End Try

        If POSSaveToLogFile = True Then
            WriteJobOrderToLogFile("Save Data To Print Job Order Finish", " ", clsVariable.LogFileExtName)
        End If
    End Sub
    ''' <summary>
    ''' Returns the number of rows the print-number query gives for the computer group on
    ''' POSCurrentDate, or zero when the query returns no rows.
    ''' </summary>
    Public Function GetNoOfPrintNoInPrintJobOrder(ByVal groupOfOrderFromComputerID As String) As Integer
        Dim dt As DataTable

        dt = JobOrderSQL.GetAllTransactionPrintNoInJobOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, groupOfOrderFromComputerID, POSCurrentDate)

        Return dt.Rows.Count
    End Function
    ''' <summary>
    ''' Prints each transaction returned for the computer group on POSCurrentDate, one at a time,
    ''' through the per-transaction overload. It stops at the first transaction that returns False
    ''' and leaves the later ones untouched. resultText then holds whatever that failing call set.
    ''' </summary>
    Public Function PrintJobOrderFromDBToPrinter(ByVal groupOfOrderFromComputerID As String, ByRef resultText As String) As Boolean
        Dim count As Integer
        Dim dtPrintJobOrder As DataTable
        Dim printResult As Boolean

        dtPrintJobOrder = JobOrderSQL.GetAllTransactionPrintJobOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, groupOfOrderFromComputerID, POSCurrentDate)


        For count = 0 To dtPrintJobOrder.Rows.Count - 1
            printResult = PrintJobOrderFromDBToPrinter(CInt(dtPrintJobOrder.Rows(count)("TransactionID")), CInt(dtPrintJobOrder.Rows(count)("ComputerID")), resultText)
            If printResult = False Then
                Return False
            End If
        Next

        Return True
    End Function
    Public Function PrintJobOrderFromDBToPrinter(ByVal transID As Integer, ByVal transComID As Integer, ByRef resultText As String) As Boolean
        ' Passes -99 as specificPrinterID to the full overload.
        Return PrintJobOrderFromDBToPrinter(transID, transComID, -99, resultText)
    End Function
    Public Function PrintJobOrderFromDBToPrinter(ByVal transID As Integer, ByVal transComID As Integer, ByVal specificPrinterID As Integer, ByRef resultText As String) As Boolean
        Dim dtPrintJobOrder As DataTable

        Dim fn_return As Boolean

        Dim currentDateTime As Date

        ' One server time is read and given to both the query and the print step, which records it
        ' as the start of printing.
        currentDateTime = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)

        ' Only the normal layout receives specificPrinterID; the hospital query ignores it.
        If clsVariable.JobOrderPrintForm = JobOrderPrintFormat.HospitalGovernment Then ' Print Hospital Form
            dtPrintJobOrder = JobOrderSQL.GetPrintJobOrderDetailForPrintHospitalForm(clsVariable.POSDBUtil, clsVariable.POSConn,
                                                                                     transID, transComID, True, currentDateTime, False, "")
            fn_return = PrintJobOrderForHospitalFormFromDBToPrinter(transID, transComID, True, currentDateTime, dtPrintJobOrder, resultText)
        Else 'Normal Form
            dtPrintJobOrder = JobOrderSQL.GetPrintJobOrderLineDetailForPrint(clsVariable.POSDBUtil, clsVariable.POSConn,
                                                                           transID, transComID, True, specificPrinterID, currentDateTime, False, "")
            fn_return = PrintJobOrderFromDBToPrinterProcess(transID, transComID, currentDateTime, dtPrintJobOrder, resultText)
        End If

        Return fn_return
    End Function
    ''' <summary>
    ''' Prints rows already fetched for one transaction. Each run of consecutive rows with the same
    ''' PrintNo is one document, so rows must arrive grouped by PrintNo, because a group ends
    ''' whenever that value changes. Each finished group goes into one of three lists: printed,
    ''' failed, or skipped because its printer was invalid. Those lists drive the database update at
    ''' the end. Returns False when printing threw, or when the final update fails four times.
    ''' </summary>
    Public Function PrintJobOrderFromDBToPrinterProcess(ByVal transID As Integer, ByVal transComID As Integer, ByVal startPrintDateTime As Date, ByVal dtPrintJobOrder As DataTable, ByRef resultText As String) As Boolean

        Dim count As Integer

        Dim dtPrintJobOrderDetail As DataTable
        Dim currentPrintNo As Integer
        Dim currentPrinterName As String
        Dim printSuccess As Boolean

        Dim startPrintDateTimeStr As String

        Dim printedOrder As String
        Dim printSuccessOrder As String
        Dim printUnSuccessOrder As String
        Dim printOnlySummaryOrder As String

        Dim isPrintSuccessFromDefaultPrinter As Boolean
        Dim resultPrint As Boolean

        Dim transStep As Integer
        Dim realDataTransaction As MySql.Data.MySqlClient.MySqlTransaction
        Dim printJobOrderDetailStatus As String
        Dim messageText As String

        Dim P_Isolation As Integer
        Dim complete As Boolean
        Dim retryCount As Integer
        Dim transactionSaleMode As Integer
        Dim isRedColor As Boolean
        Dim currentDateTime As String
        Dim isPrintSummary As Integer
        Dim prevPrintSummary As Integer
        Dim isPrintError As Boolean

        startPrintDateTimeStr = FormatDateTimeForMySQL(startPrintDateTime)

        ' The four order lists are strings built as "3, 4, " and trimmed before use as
        ' print-number lists.
        printedOrder = "" 'string for keep print Job Order No that already print
        currentPrinterName = ""
        printSuccessOrder = ""
        printUnSuccessOrder = ""
        printOnlySummaryOrder = ""
        arrayPOSOrderToPrint.Clear()
        isPrintSuccessFromDefaultPrinter = False

        transactionSaleMode = GetTransactionSaleMode(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, True)
        prevPrintSummary = 0
        Try

            arrayPOSOrderToPrint.Clear()
            ' Starting at -1 makes the first row open a group.
            currentPrintNo = -1

            For count = 0 To dtPrintJobOrder.Rows.Count - 1
                ' When a boundary is found, the buffer holds the previous group. That is why the
                ' previous row's IsPrintSummary picks its format, where 2 selects the Melnevex
                ' delivery layout.
                If count > 0 Then
                    prevPrintSummary = dtPrintJobOrder.Rows(count - 1)("IsPrintSummary")
                End If
                If currentPrintNo <> dtPrintJobOrder.Rows(count)("PrintNo") Then

                    ' A new PrintNo first flushes the previous group's buffer. Only afterwards are
                    ' the printer, document name and jobOrderProperty switched to the new row, so
                    ' the previous group prints with its own settings.
                    If count <> 0 Then
                        If POSSaveToLogFile = True Then
                            WriteJobOrderToLogFile("Print Job Order To Printer : " & currentPrinterName, "", clsVariable.LogFileExtName)
                        End If

                        ' The flag is True only when the group's named printer was valid. When it
                        ' was not, the buffered lines are dropped unprinted and the print number
                        ' goes to printOnlySummaryOrder, which later gets status 3.
                        If isPrintSuccessFromDefaultPrinter = True Then
                            If prevPrintSummary = ISFORPRINTKDS_PRINTZAPPDELIVERY Then
                                resultPrint = PrintJobOrderForMelnevexDeliveryToPrinter(clsVariable,
                                     False, True, jobOrderProperty, jobOrderFormat, currentPrinterName, pdocJobOrder.DocumentName, arrayPOSOrderToPrint)
                            Else
                                resultPrint = PrintJobOrderToPrinter(False, True)
                            End If
                            If resultPrint = True Then
                                printSuccessOrder = printSuccessOrder & currentPrintNo & ", "
                            Else
                                printUnSuccessOrder = printUnSuccessOrder & currentPrintNo & ", "
                            End If
                        Else
                            arrayPOSOrderToPrint.Clear()
                            printOnlySummaryOrder = printOnlySummaryOrder & currentPrintNo & ", "
                        End If

                        ' printedOrder gathers every finished group whatever its outcome, for the
                        ' optional record log.
                        printedOrder = printedOrder & currentPrintNo & ", "
                    End If


                    currentPrinterName = dtPrintJobOrder.Rows(count)("PrinterName")
                    pdocJobOrder.PrinterSettings.PrinterName = currentPrinterName
                    ' An unknown printer name makes the settings invalid. The document is then
                    ' pointed at the default printer, the user is warned unless the call comes
                    ' from the print manager, and a line naming the swap is put first in the
                    ' buffer. Because the flag is set False, this group is still not printed at
                    ' flush time.
                    If pdocJobOrder.PrinterSettings.IsValid = False Then
                        messageText = GetLanguageText(25, 2, "ไม่สามารถพิมพ์รายการไปยังเครื่อง ") & " " & dtPrintJobOrder.Rows(count)("PrinterName") & " " & GetLanguageText(25, 5, "ได้ โปรแกรมทำการพิมพ์ผ่านเครื่อง Default")
                        If clsVariable.FromPrintManager = False Then
                            MessageDialog(messageText, GetLanguageText(25, 4, "ไม่พบเครื่องพิมพ์"), MessageBoxIcon.Exclamation)
                        End If
                        InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, messageText)

                        WriteJobOrderToLogFile(messageText, "", clsVariable.LogFileExtName)

                        currentPrinterName = PrintDocumentDefaultPrinter(pdocJobOrder.PrinterSettings)
                        pdocJobOrder.PrinterSettings.PrinterName = currentPrinterName
                        isPrintSuccessFromDefaultPrinter = False
                        messageText = dtPrintJobOrder.Rows(count)("PrinterName") & " To " & currentPrinterName
                        WriteJobOrderToLogFile("Set Printer From " & messageText, "", clsVariable.LogFileExtName)

                        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(messageText, "", 0, False))

                    Else
                        isPrintSuccessFromDefaultPrinter = True
                    End If
                    ' The document name packs TransactionID:ComputerID:PrintNo:POSComputerID, for
                    ' example 15:2:3:7. The delivery layout also receives it.
                    pdocJobOrder.DocumentName = dtPrintJobOrder.Rows(count)("TransactionID") & ":" & dtPrintJobOrder.Rows(count)("ComputerID") & ":" & dtPrintJobOrder.Rows(count)("PrintNo") & ":" & FrontUtil.clsUtilData.POSComputerID
                    ' A DBNull PrinterProperty is replaced by an empty string in the row itself,
                    ' so the property parser always gets a string.
                    If IsDBNull(dtPrintJobOrder.Rows(count)("PrinterProperty")) = True Then
                        dtPrintJobOrder.Rows(count)("PrinterProperty") = ""
                    End If
                    ' Built per group from the default paper width and this group's property
                    ' string, and kept in the shared jobOrderProperty field that the flush uses.
                    jobOrderProperty = JobOrderProperty_Data.SetJobOrderPrinterPropertyForPrint(defaultJobOrderPaperWidth, dtPrintJobOrder.Rows(count)("PrinterProperty"))

                    currentPrintNo = dtPrintJobOrder.Rows(count)("PrintNo")
                End If

                ' An IsRedColor of 0 means False; any other value means True.
                If dtPrintJobOrder.Rows(count)("IsRedColor") = 0 Then
                    isRedColor = False
                Else
                    isRedColor = True
                End If

                ' Every row is buffered, including the first row of each group, which also opened
                ' that group above.
                arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(dtPrintJobOrder.Rows(count)("LeftText"), dtPrintJobOrder.Rows(count)("CenterText"), dtPrintJobOrder.Rows(count)("RightText"), dtPrintJobOrder.Rows(count)("JobOrderLineType"), isRedColor, dtPrintJobOrder.Rows(count)("UseFontType")))

            Next

            ' After the loop the last group is still buffered. VB leaves count at Rows.Count, so
            ' count - 1 is the last row: with 5 rows, count is 5 and row 4 supplies
            ' IsPrintSummary. An empty table never gets here, because the buffer was cleared at
            ' the start.
            If arrayPOSOrderToPrint.Count <> 0 Then
                prevPrintSummary = dtPrintJobOrder.Rows(count - 1)("IsPrintSummary")
                If POSSaveToLogFile = True Then
                    WriteJobOrderToLogFile("Print Job Order To Printer : " & currentPrinterName, "", clsVariable.LogFileExtName)
                End If

                If isPrintSuccessFromDefaultPrinter = True Then
                    If prevPrintSummary = ISFORPRINTKDS_PRINTZAPPDELIVERY Then
                        resultPrint = PrintJobOrderForMelnevexDeliveryToPrinter(clsVariable,
                                       False, True, jobOrderProperty, jobOrderFormat, currentPrinterName, pdocJobOrder.DocumentName, arrayPOSOrderToPrint)
                    Else
                        resultPrint = PrintJobOrderToPrinter(False, True)
                    End If
                    If resultPrint = True Then
                        printSuccessOrder = printSuccessOrder & currentPrintNo & ", "
                    Else
                        printUnSuccessOrder = printUnSuccessOrder & currentPrintNo & ", "
                    End If
                Else
                    arrayPOSOrderToPrint.Clear()
                    printOnlySummaryOrder = printOnlySummaryOrder & currentPrintNo & ", "
                End If
                printedOrder = printedOrder & currentPrintNo & ", "

            End If

        Catch ex As Exception
            ' The message lists only the print numbers that had succeeded before the exception.
            ' The group being built at that moment is in none of the lists.
            messageText = "Error At PrintJobOrderFromDBToPrinter Function. JobOrderComputerID = " & FrontUtil.clsUtilData.POSComputerID & ", TransactionID = " & transID & ", ComputerID = " & transComID & ", PrintNo IN (" & printSuccessOrder & "), CurrentPrinterName = " & currentPrinterName & vbLf & ex.ToString
            If clsVariable.FromPrintManager = False Then
                MessageDialog(messageText, "POSPrintJobOrder Error", MessageBoxIcon.Error)

            End If
            InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, messageText)
            WriteJobOrderToLogFile(messageText, "", clsVariable.LogFileExtName)
            ' The groups printed before the error still get their status below; the rest stay
            ' waiting.
            isPrintError = True

        End Try



        ' The record log is optional. A failure while writing it is logged and does not stop the
        ' status update below.
        If clsVariable.SavePrintJobOrderLog = True Then
            If printedOrder <> "" Then

                ' The trailing ", " is cut, so "4, 5, " becomes "4, 5".
                printedOrder = Mid(printedOrder, 1, Len(printedOrder) - 2)

                Try
                    InsertPrintJobOrderRecordLog(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, printedOrder, startPrintDateTimeStr, FrontUtil.clsUtilData.POSComputerID, False)
                Catch ex As Exception
                    printedOrder = "Error When Save PrintJobOrder From DB To Log : " & ex.ToString
                    InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, printedOrder)

                End Try
            End If
        End If

        ' A second server time is read after printing and passed along with the start time to the
        ' move of the printed groups.
        currentDateTime = FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))

        complete = False
        retryCount = 0

        ' All three status writes share one Serializable transaction, so they commit or roll back
        ' together, and a failure retries the whole set. After the fourth failure resultText gets
        ' the exception text and the function returns False.
        Do While complete = False
            realDataTransaction = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
            Try
                If printSuccessOrder <> "" Then
                    ' A retry finds the lists already trimmed, so each is cut only while it still
                    ' ends with ", ".
                    If printSuccessOrder.EndsWith(", ") Then printSuccessOrder = Mid(printSuccessOrder, 1, Len(printSuccessOrder) - 2)
                    ' Printed groups are moved with status argument 2 and the reading computer's
                    ' ID. For example, printSuccessOrder "4, 5" covers PrintNo 4 and 5.
                    MovePrintJobOrderDetailToRealTable(clsVariable.POSDBUtil, clsVariable.POSConn, realDataTransaction, clsVariable.dtPrintJobOrderField,
                                                       transID, transComID, printSuccessOrder, startPrintDateTimeStr, currentDateTime, FrontUtil.clsUtilData.POSComputerID, 2)
                End If

                If printOnlySummaryOrder <> "" Then
                    If printOnlySummaryOrder.EndsWith(", ") Then printOnlySummaryOrder = Mid(printOnlySummaryOrder, 1, Len(printOnlySummaryOrder) - 2)
                    ' Groups skipped because of an invalid printer get status 3; below, failed
                    ' prints get status 99.
                    UpdatePrintJobOrderStatus(clsVariable.POSDBUtil, clsVariable.POSConn, realDataTransaction, transID, transComID, printOnlySummaryOrder, 3, True, False)
                End If

                If printUnSuccessOrder <> "" Then
                    If printUnSuccessOrder.EndsWith(", ") Then printUnSuccessOrder = Mid(printUnSuccessOrder, 1, Len(printUnSuccessOrder) - 2)
                    UpdatePrintJobOrderStatus(clsVariable.POSDBUtil, clsVariable.POSConn, realDataTransaction, transID, transComID, printUnSuccessOrder, 99, True, False)
                End If

                realDataTransaction.Commit()
                complete = True

            Catch ex As Exception
                retryCount = retryCount + 1
                realDataTransaction.Rollback()
                messageText = "Error At Move PrintJobOrder Data To Real Table. JobOrderComputerID = " & FrontUtil.clsUtilData.POSComputerID & ", TransactionID = " & transID & ", ComputerID = " & transComID & ", PrintNo IN (" & printSuccessOrder & ") #Retry " & retryCount & vbLf & ex.ToString
                InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, messageText)
                If retryCount > 3 Then
                    resultText = ex.ToString
                    Return False
                End If
            End Try
        Loop
        ' Returns False when printing threw, even though the statuses of groups flushed before the
        ' error have been committed.
        Return Not isPrintError

    End Function
#End Region

#Region "KDS Job Order"
    ''' <summary>
    ''' Saves the buffered KDS lines under one new print number, in batches of 100, retrying from
    ''' the first line not yet written on error.
    ''' </summary>
    Private Sub KDS_SaveKDSPrintJobOrderIntoDB(ByVal transID As Integer, ByVal transComID As Integer, ByVal processID As String, ByVal kdsStep As Integer, ByVal kdsID As Integer, ByVal orderFromComID As Integer, ByVal printKDSType As Integer, ByVal printerID As Integer, ByVal printerName As String, ByVal printerProperty As String, ByVal isClearPrintArray As Boolean)

        Dim count As Integer
        Dim queryString As StringBuilder
        Dim saveSQL As String
        Dim KDSDataDetail As KDSDetailForPrint_Data

        Dim no_of_data As Integer
        Dim PrintNo As Integer
        Dim chkFlag As Boolean
        Dim isPrintRedColor As Integer

        Dim currentDateTime As String
        Dim printJobOrderPrintNo As Integer
        Dim KDSStartTime As String
        Dim KDSFinishTime As String
        Dim ProcessStartTime As String
        Dim ProcessFinishTime As String

        ' An empty KDS buffer exits before any server call, so no print number is fetched.
        If arrayPOSKDSToPrint.Count = 0 Then
            Exit Sub
        End If
        currentDateTime = FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))

        ' The print number is fetched with the first line's KDSDate and a True flag, while each
        ' row still stores its own KDSDate below.
        printJobOrderPrintNo = GetPrintJobOrderPrintNo(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, arrayPOSKDSToPrint(0).KDSDate, True)

        queryString = New StringBuilder
        no_of_data = 0
        If POSSaveToLogFile = True Then
            WriteJobOrderToLogFile("Save KDS Print Job Order To DB (Array Print = " & arrayPOSKDSToPrint.Count & " Line : " & "Print No = " & printJobOrderPrintNo & ", TransactionID = " & transID & ", ComputerID = " & transComID, ", ProcessID IN (" & processID & "), KDSStep = " & kdsStep, clsVariable.LogFileExtName)
        End If

        Dim complete As Boolean
        Dim retryCount As Integer
        Dim savedCount As Integer

        complete = False
        retryCount = 0
        savedCount = 0
        While complete = False
            Try
                ' A flush happens before appending once 100 fragments are pending, and again at
                ' the extra step count = Count. For example, 250 lines from a fresh start flush at
                ' 100, 200 and 250, the last batch holding 50 rows.
                For count = savedCount To arrayPOSKDSToPrint.Count
                    If count = 0 Then
                        chkFlag = False
                    Else
                        If no_of_data >= 100 Then
                            chkFlag = True
                        Else
                            If count = arrayPOSKDSToPrint.Count Then
                                chkFlag = True
                            Else
                                chkFlag = False
                            End If
                        End If
                    End If

                    If chkFlag = True Then
                        saveSQL = queryString.ToString()
                        If saveSQL <> "" Then
                            saveSQL = Mid(saveSQL, 1, Len(saveSQL) - 2)
                            If POSSaveToLogFile = True Then
                                WriteJobOrderToLogFile("Add Data Into KDSPrintJobOrderLineDetail", "", clsVariable.LogFileExtName)
                            End If
                            AddDataIntoKDSPrintJobDetail(clsVariable.POSDBUtil, clsVariable.POSConn, clsVariable.dtKDSPrintJobOrderField, saveSQL)
                        End If
                        ' savedCount moves to the flush point only after the insert returns. An
                        ' exception inside the insert leaves it at the start of that batch, so the
                        ' whole batch is rebuilt on retry.
                        savedCount = count

                        queryString = New StringBuilder
                        no_of_data = 0
                    End If
                    If count = arrayPOSKDSToPrint.Count Then
                        Exit For
                    End If
                    KDSDataDetail = arrayPOSKDSToPrint(count)
                    ' #12:00:00 AM# is the default Date value, so an unset time is passed as the
                    ' text NULL instead of a formatted date. The same rule applies to all four
                    ' times.
                    If KDSDataDetail.KDSStartTime = #12:00:00 AM# Then
                        KDSStartTime = "NULL"
                    Else
                        KDSStartTime = FormatDateTimeForMySQL(KDSDataDetail.KDSStartTime)
                    End If
                    If KDSDataDetail.KDSFinishTime = #12:00:00 AM# Then
                        KDSFinishTime = "NULL"
                    Else
                        KDSFinishTime = FormatDateTimeForMySQL(KDSDataDetail.KDSFinishTime)
                    End If
                    If KDSDataDetail.ProcessStartTime = #12:00:00 AM# Then
                        ProcessStartTime = "NULL"
                    Else
                        ProcessStartTime = FormatDateTimeForMySQL(KDSDataDetail.ProcessStartTime)
                    End If
                    If KDSDataDetail.ProcessFinishTime = #12:00:00 AM# Then
                        ProcessFinishTime = "NULL"
                    Else
                        ProcessFinishTime = FormatDateTimeForMySQL(KDSDataDetail.ProcessFinishTime)
                    End If

                    ' Besides the line's own fields, every row carries the KDS step, KDS id, print
                    ' type, printer details and ordering computer given to this call, plus one
                    ' server time shared by all rows.
                    queryString.Append(GenerateStringForAddKDSPrintJobOrder(clsVariable.dtKDSPrintJobOrderField, transID, transComID, KDSDataDetail.OrderDetailID, KDSDataDetail.KDSProcessID,
                                                            kdsStep, kdsID, printJobOrderPrintNo, printKDSType, KDSDataDetail.SaleMode, KDSDataDetail.SaleModeName,
                                                            KDSDataDetail.ProductHeader, KDSDataDetail.ProductName, KDSDataDetail.ProductComment, KDSDataDetail.ProductSetType, KDSDataDetail.OrderLinkID, KDSDataDetail.Amount, FormatDateForMySQL(KDSDataDetail.KDSDate),
                                                            KDSStartTime, KDSFinishTime, ProcessStartTime, ProcessFinishTime,
                                                            KDSDataDetail.ProcessMinute,
                                                            KDSDataDetail.DisplayTableName, KDSDataDetail.SeatNo, KDSDataDetail.KDSOrderNo, KDSDataDetail.KDSStatus, KDSDataDetail.PrintStaffName, currentDateTime,
                                                            printerID, printerName, printerProperty, orderFromComID, 1) & ", ")
                    no_of_data = no_of_data + 1
                Next


                ' The buffer is cleared only after every batch has been written without error.
                If isClearPrintArray = True Then
                    arrayPOSKDSToPrint.Clear()
                End If
                complete = True
                Exit While

            Catch ex As Exception
                ' The save is tried at most four times. The fourth failure is thrown on to the
                ' caller, without clearing the buffer and without writing the finish log line.
                retryCount = retryCount + 1
                ' A retry starts with an empty batch at the first line not yet written.
                queryString = New StringBuilder
                no_of_data = 0
                ' Tables are unlocked through the shared connection before the error is recorded
                ' and before the next attempt.
                POSDBSQLFront.POSUtilSQL.UnLockAllTable(clsVariable.POSDBUtil, clsVariable.POSConn)
                saveSQL = "Error In KDS_SavePrintJobOrderIntoDB #" & retryCount & "(TransactionID = " & transID & ", ComputerID = " & transComID & " :" & ex.ToString()
                InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, saveSQL)
                If retryCount > 3 Then
                    Throw
                End If
            Finally

            End Try
        End While

        If POSSaveToLogFile = True Then
            WriteJobOrderToLogFile("Save Data To KDS Print Job Order Finish", " ", clsVariable.LogFileExtName)
        End If
    End Sub
#End Region


End Class
