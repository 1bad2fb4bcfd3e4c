' Prints kitchen-display (KDS) job orders that are stored in the database, records what happened
' to each print number, manages the temporary redirect of KDS orders to a printer, and notifies
' other stations to refresh. KDS_PrintJobOrderFromDBToPrinter reads the pending rows and groups
' them by print number and printer. It fills the shared arrayPOSKDSToPrint list for each group and
' prints it through pdocJobOrder. It then updates each group's status in one serializable
' transaction. KDS_SetKDSRedirectToPrinter stores the redirect target, then sends every pending
' KDS order process through KDS_AutoSetKDSStatusAndPrint one transaction at a time, and may
' message the print manager after each.
Imports MySql.Data.MySqlClient
Imports System.Web
Imports PrintUtilNET.PritUtilNET
Imports pRoMiSeUtil.pRoMiSeUtil
Imports FrontUtil.POSLanguageFunction
Imports FrontUtil.clsUtilData
Imports POSAuthorizeAndMessageModule
Imports pRoMiSeProgramProperty
Imports pRoMiSeProgramProperty.ProgramPropertyFunction

Partial Public Class POSPrintJobOrder

    ''' <summary>
    ''' Print KDS Job Order From Database To Printer
    ''' </summary>
    ''' <param name="transID"></param>
    ''' <param name="transComID"></param>
    ''' <param name="resultText"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function KDS_PrintJobOrderFromDBToPrinter(ByVal transID As Integer, ByVal transComID As Integer, ByRef resultText As String) As Boolean
        ' Logging here and in the loop below happens only when POSSaveToLogFile is on; it never
        ' changes what is printed.
        If POSSaveToLogFile Then WriteJobOrderToLogFile("Print KDS Job Order From DB For TransactionID = " & transID & ", ComputerID = " & transComID, "", clsVariable.LogFileExtName)

        Dim dtsKDSPrintJobOrderDetail As DataTable

        ' Server time is read once, before printing; it filters the fetch and is later passed as
        ' the print-log and move timestamp, separately from the second server time taken after
        ' printing.
        Dim nowDateTime As Date = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        Dim nowDateTimeStr As String = FormatDateTimeForMySQL(nowDateTime)

        Dim success As Boolean = False
        Dim retryCount As Integer = 0
        dtsKDSPrintJobOrderDetail = New DataTable

        ' The fetch is tried up to four times: each failure is logged to the error table, and the
        ' fourth failure returns False with the exception text in resultText before anything is
        ' printed.
        While success = False
            Try
                dtsKDSPrintJobOrderDetail = JobOrderSQL.GetKDSPrintJobOrderDetailForPrint(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, nowDateTime, True)

                success = True
            Catch ex As Exception
                retryCount = retryCount + 1
                Dim err As String = "Error At GetKDPrintJobOrderDetailForPrint. TransactionID = " & transID & ", ComputerID = " & transComID & " #Retry " & retryCount & vbLf & ex.ToString
                POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, err)

                If retryCount > 3 Then
                    resultText = ex.ToString
                    Return False
                End If
            End Try
        End While

        Dim strPrinterName As String
        Dim strMovePrintData As String = ""
        Dim strUpdateReadyPrintData As String = ""
        Dim strUpdateReadyToServeData As String = ""
        Dim strUpdateFailPrintData As String = ""
        strPrinterName = ""

        ' Emptying the list first keeps items from an earlier call out of this call's first group.
        arrayPOSKDSToPrint.Clear()

        Dim pass As Boolean = False
        Dim isPrintError As Boolean = False

        Try
            arrayPOSKDSToPrint.Clear()
            ' Starting both keys at -1 makes the first row always open a new group, since the
            ' row's PrintNo and PrinterID are compared against them.
            Dim curPrintNo As Integer = -1
            Dim curPrinterID As Integer = -1
            Dim i, kdsOrderNo As Integer

            ' Rows must arrive ordered so that each PrintNo/PrinterID pair is contiguous; an
            ' interleaved pair would be flushed as several separate groups under the same print
            ' number.
            For i = 0 To dtsKDSPrintJobOrderDetail.Rows.Count - 1
                If curPrintNo <> dtsKDSPrintJobOrderDetail.Rows(i)("PrintNo") Or curPrinterID <> dtsKDSPrintJobOrderDetail.Rows(i)("PrinterID") Then
                    ' A boundary at the first row has no previous group to flush; at any later
                    ' boundary the group built so far is printed or skipped before the new printer
                    ' is set up.
                    If i <> 0 Then
                        If POSSaveToLogFile Then WriteJobOrderToLogFile("Print KDS Job Order To Printer : " & strPrinterName, "", clsVariable.LogFileExtName)

                        ' pass was set when the previous group's printer was resolved; a
                        ' successful print adds its number to the ready-to-serve list, a failed
                        ' print to the fail list.
                        If pass = True Then
                            If PrintKDSOrderToPrinter(True) = True Then
                                strUpdateReadyToServeData = strUpdateReadyToServeData & curPrintNo & ", "
                            Else
                                strUpdateFailPrintData = strUpdateFailPrintData & curPrintNo & ", "
                            End If
                        Else
                            ' With no usable printer the group's items are dropped unprinted and
                            ' its number goes to the ready-print list, which later receives status
                            ' 3.
                            arrayPOSKDSToPrint.Clear()
                            strUpdateReadyPrintData = strUpdateReadyPrintData & curPrintNo & ", "
                        End If

                        ' Every flushed group goes into the move-log list, whatever its outcome,
                        ' so the log covers printed, failed and skipped groups alike.
                        strMovePrintData = strMovePrintData & curPrintNo & ", "
                    End If

                    strPrinterName = dtsKDSPrintJobOrderDetail.Rows(i).Item("PrinterName")
                    pdocJobOrder.PrinterSettings.PrinterName = strPrinterName
                    ' An invalid printer name falls back to the default printer; the warning is a
                    ' dialog when run interactively and an error-table row when run from the print
                    ' manager.
                    If pdocJobOrder.PrinterSettings.IsValid = False Then
                        If clsVariable.FromPrintManager = False Then
                            POSFrontAuthorizeAndMessage.MessageDialog(GetLanguageText(25, 2, "ไม่สามารถพิมพ์รายการไปยังเครื่อง ") & " " & dtsKDSPrintJobOrderDetail.Rows(i).Item("PrinterName") & " " & GetLanguageText(25, 3, "ได้ กรุณาตรวจสอบก่อนทำการพิมพ์ใหม่ด้วย"), GetLanguageText(25, 4, "ไม่พบเครื่องพิมพ์"), MessageBoxIcon.Warning)
                        Else
                            POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, GetLanguageText(25, 2, "ไม่สามารถพิมพ์รายการไปยังเครื่อง ") & " " & dtsKDSPrintJobOrderDetail.Rows(i).Item("PrinterName") & " " & GetLanguageText(25, 5, "ได้ โปรแกรมทำการพิมพ์ผ่านเครื่อง Default"))
                        End If

                        Try
                            ' If looking up the default printer throws, pass becomes False and the
                            ' group will be skipped rather than aborting the whole call.
                            strPrinterName = PrintDocumentDefaultPrinter(pdocJobOrder.PrinterSettings)
                            pdocJobOrder.PrinterSettings.PrinterName = strPrinterName
                            pass = True
                        Catch ex As Exception
                            pass = False
                        End Try

                    Else
                        pass = True
                    End If

                    ' The document name joins transaction, computer, print number and this
                    ' station's ID, e.g. 15, 2, 7 and station 3 give "15:2:7:3".
                    pdocJobOrder.DocumentName = dtsKDSPrintJobOrderDetail.Rows(i)("TransactionID") & ":" & dtsKDSPrintJobOrderDetail.Rows(i)("ComputerID") & ":" & dtsKDSPrintJobOrderDetail.Rows(i)("PrintNo") & ":" & POSComputerID
                    ' A null PrinterProperty is replaced with an empty string so the CStr
                    ' conversion on the next call does not fail on DBNull.
                    If IsDBNull(dtsKDSPrintJobOrderDetail.Rows(i)("PrinterProperty")) = True Then
                        dtsKDSPrintJobOrderDetail.Rows(i)("PrinterProperty") = ""
                    End If

                    ' Printer properties are parsed once per group, with defaultJobOrderPaperWidth
                    ' as the base, and kept in jobOrderProperty for the prints that follow.
                    jobOrderProperty = JobOrderProperty_Data.SetJobOrderPrinterPropertyForPrint(defaultJobOrderPaperWidth, CStr(dtsKDSPrintJobOrderDetail.Rows(i)("PrinterProperty")))

                    curPrintNo = dtsKDSPrintJobOrderDetail.Rows(i)("PrintNo")
                    curPrinterID = dtsKDSPrintJobOrderDetail.Rows(i)("PrinterID")
                End If

                ' Each null KDS or process time is replaced with Date.MinValue so the insert call
                ' always receives a date in these four fields.
                If IsDBNull(dtsKDSPrintJobOrderDetail.Rows(i)("KDSStartTime")) = True Then
                    dtsKDSPrintJobOrderDetail.Rows(i)("KDSStartTime") = Date.MinValue
                End If

                If IsDBNull(dtsKDSPrintJobOrderDetail.Rows(i)("KDSFinishTime")) = True Then
                    dtsKDSPrintJobOrderDetail.Rows(i)("KDSFinishTime") = Date.MinValue
                End If

                If IsDBNull(dtsKDSPrintJobOrderDetail.Rows(i)("ProcessStartTime")) = True Then
                    dtsKDSPrintJobOrderDetail.Rows(i)("ProcessStartTime") = Date.MinValue
                End If

                If IsDBNull(dtsKDSPrintJobOrderDetail.Rows(i)("ProcessFinishTime")) = True Then
                    dtsKDSPrintJobOrderDetail.Rows(i)("ProcessFinishTime") = Date.MinValue
                End If

                ' Result sets without a KDSOrderNo column are still accepted; every item then
                ' carries -1 as its order number.
                If dtsKDSPrintJobOrderDetail.Columns.Contains("KDSOrderNo") = False Then
                    kdsOrderNo = -1
                Else
                    kdsOrderNo = dtsKDSPrintJobOrderDetail.Rows(i).Item("KDSOrderNo")
                End If

                ' Each row adds one item to the shared list for the current group; the items are
                ' printed only when the group is flushed.
                KDSDetailForPrint_Data.InsertKDSDetailToPrintList(arrayPOSKDSToPrint, dtsKDSPrintJobOrderDetail.Rows(i)("TransactionID"), dtsKDSPrintJobOrderDetail.Rows(i)("ComputerID"), dtsKDSPrintJobOrderDetail.Rows(i)("OrderDetailID"), dtsKDSPrintJobOrderDetail.Rows(i)("ProcessID"), dtsKDSPrintJobOrderDetail.Rows(i)("SaleMode"), dtsKDSPrintJobOrderDetail.Rows(i)("SaleModeName"), dtsKDSPrintJobOrderDetail.Rows(i)("ProductHeader"), dtsKDSPrintJobOrderDetail.Rows(i)("ProductName"), dtsKDSPrintJobOrderDetail.Rows(i)("ProductComment"), dtsKDSPrintJobOrderDetail.Rows(i)("ProductSetType"), dtsKDSPrintJobOrderDetail.Rows(i)("OrderLinkID"), dtsKDSPrintJobOrderDetail.Rows(i)("Amount"), dtsKDSPrintJobOrderDetail.Rows(i)("KDSDate"), dtsKDSPrintJobOrderDetail.Rows(i)("KDSStartTime"), dtsKDSPrintJobOrderDetail.Rows(i)("KDSFinishTime"), dtsKDSPrintJobOrderDetail.Rows(i)("ProcessStartTime"), dtsKDSPrintJobOrderDetail.Rows(i)("ProcessFinishTime"), dtsKDSPrintJobOrderDetail.Rows(i)("ProcessMinute"), dtsKDSPrintJobOrderDetail.Rows(i)("DisplayTableName"), dtsKDSPrintJobOrderDetail.Rows(i)("SeatNo"), kdsOrderNo, dtsKDSPrintJobOrderDetail.Rows(i)("KDSStatus"), dtsKDSPrintJobOrderDetail.Rows(i)("PrintStaffName"), dtsKDSPrintJobOrderDetail.Rows(i)("IsPrintSummary"))

                If POSSaveToLogFile Then
                    Dim strLogFullText As String

                    strLogFullText = "OrderDetailID = " & dtsKDSPrintJobOrderDetail.Rows(i)("OrderDetailID") & ", ProcessID = " & dtsKDSPrintJobOrderDetail.Rows(i)("ProcessID") & ", ProductName = " & dtsKDSPrintJobOrderDetail.Rows(i)("ProductName") & ", DisplayTableName = " & dtsKDSPrintJobOrderDetail.Rows(i)("DisplayTableName")
                    WriteJobOrderToLogFile("Insert KDS Data : " & strLogFullText, "", clsVariable.LogFileExtName)
                End If
            Next

            ' The last group has no following boundary, so it is flushed here by the same rules; a
            ' non-empty list means at least one row was read.
            If arrayPOSKDSToPrint.Count <> 0 Then
                If POSSaveToLogFile Then WriteJobOrderToLogFile("Print Job Order To Printer : " & strPrinterName, "", clsVariable.LogFileExtName)

                If pass = True Then
                    If PrintKDSOrderToPrinter(True) = True Then
                        strUpdateReadyToServeData = strUpdateReadyToServeData & curPrintNo & ", "
                    Else
                        strUpdateFailPrintData = strUpdateFailPrintData & curPrintNo & ", "
                    End If
                Else
                    arrayPOSKDSToPrint.Clear()
                    strUpdateReadyPrintData = strUpdateReadyPrintData & curPrintNo & ", "
                End If
                strMovePrintData = strMovePrintData & curPrintNo & ", "

            End If

        Catch ex As Exception
            ' A failure while building or printing leaves resultText unchanged and makes the
            ' result False; the groups printed before it still get their log and status below.
            If clsVariable.FromPrintManager = False Then POSFrontAuthorizeAndMessage.MessageDialog("Error At PrintJobOrderFromDBToPrinter Function." & vbLf & ex.ToString, "POSPrintJobOrder Error", MessageBoxIcon.Hand)

            POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, "Error At PrintJobOrderFromDBToPrinter Function." & vbLf & ex.ToString)

            ' isPrintError only decides the final return value; the log and status updates below
            ' still run with whatever lists were built before the exception.
            isPrintError = True
        End Try

        ' The print-log row is written only when SavePrintJobOrderLog is on; it is written outside
        ' the status transaction, and a failure here is logged to the error table without changing
        ' the result.
        If clsVariable.SavePrintJobOrderLog Then
            If strMovePrintData <> "" Then
                ' Mid drops the trailing separator, e.g. "12, 13, " becomes "12, 13", giving the
                ' comma-separated print-number list the SQL call expects.
                strMovePrintData = Mid(strMovePrintData, 1, Len(strMovePrintData) - 2)

                Try
                    JobOrderSQL.InsertPrintJobOrderRecordLog(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, strMovePrintData, nowDateTimeStr, POSComputerID, True)
                Catch ex As Exception
                    strMovePrintData = "Error When Save PrintJobOrder From DB To Log : " & ex.ToString
                    POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, strMovePrintData)
                End Try
            End If
        End If

        Dim serverNowDateTimeStr As String

        ' This second server time, taken after printing, is passed to the move along with the
        ' earlier fetch time.
        serverNowDateTimeStr = FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))

        success = False
        retryCount = 0
        Dim transaction As MySqlTransaction
        ' A new serializable transaction is started on each attempt, so a rollback undoes every
        ' status change of that attempt and the next try starts from the same state.
        While success = False
            transaction = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
            Try
                If strUpdateReadyToServeData <> "" Then
                    ' The EndsWith check keeps a list that was already trimmed in an earlier,
                    ' rolled-back attempt from losing two more characters on a retry.
                    If strUpdateReadyToServeData.EndsWith(", ") Then strUpdateReadyToServeData = Mid(strUpdateReadyToServeData, 1, Len(strUpdateReadyToServeData) - 2)
                    ' Printed groups are passed to the move with status value 2, using the field
                    ' list in clsVariable.dtKDSPrintJobOrderField.
                    JobOrderSQL.MovePrintKDSJobOrderDetailToRealTable(clsVariable.POSDBUtil, clsVariable.POSConn, transaction, clsVariable.dtKDSPrintJobOrderField, transID, transComID, strUpdateReadyToServeData, nowDateTimeStr, serverNowDateTimeStr, POSComputerID, 2)
                End If

                If strUpdateReadyPrintData <> "" Then
                    If strUpdateReadyPrintData.EndsWith(", ") Then strUpdateReadyPrintData = Mid(strUpdateReadyPrintData, 1, Len(strUpdateReadyPrintData) - 2)
                    ' Groups skipped for lack of a printer get status value 3.
                    JobOrderSQL.UpdatePrintJobOrderStatus(clsVariable.POSDBUtil, clsVariable.POSConn, transaction, transID, transComID, strUpdateReadyPrintData, 3, True, True)
                End If

                If strUpdateFailPrintData <> "" Then
                    If strUpdateFailPrintData.EndsWith(", ") Then strUpdateFailPrintData = Mid(strUpdateFailPrintData, 1, Len(strUpdateFailPrintData) - 2)
                    ' Groups whose print call returned False get status value 99.
                    JobOrderSQL.UpdatePrintJobOrderStatus(clsVariable.POSDBUtil, clsVariable.POSConn, transaction, transID, transComID, strUpdateFailPrintData, 99, True, True)
                End If

                transaction.Commit()
                success = True
            Catch ex As Exception
                retryCount = retryCount + 1
                ' The rollback comes before the error row is written, so the logged failure is not
                ' part of the undone work.
                transaction.Rollback()
                Dim err As String = "Error At Move PrintJobOrder Data To Real Table. TransactionID = " & transID & ", ComputerID = " & transComID & ", PrintNo IN (" & strUpdateReadyToServeData & ") #Retry " & retryCount & vbLf & ex.ToString
                POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, err)

                ' After the fourth failed attempt the call deletes the ready-to-serve print
                ' numbers' detail rows; an error there is only logged, and the call returns False.
                If retryCount > 3 Then
                    resultText = ex.ToString
                    Try
                        If strUpdateReadyToServeData <> "" Then
                            JobOrderSQL.DeleteFinishPrintKDSJobOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, strUpdateReadyToServeData)
                        End If

                    Catch ex2 As Exception
                        Dim err2 As String = "Error At Delete Data In Move PrintJobOrder Data To Real Table. TransactionID = " & transID & ", ComputerID = " & transComID & ", PrintNo IN (" & strUpdateReadyToServeData & ") " & retryCount & vbLf & ex2.ToString
                        POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, err2)
                    End Try

                    Return False
                End If
            End Try
        End While

        ' When the status transaction succeeds, True means no exception occurred while building or
        ' printing, even if some groups failed to print or were skipped.
        Return Not isPrintError
    End Function

    ''' <summary>
    ''' Get list of transaction that required to print job order
    ''' </summary>
    ''' <param name="shopID">Shop ID for get result</param>
    ''' <param name="saleDate">Sale Date For Get Result</param>
    ''' <param name="transactionID">Variable for rerurn Transaction ID that get result</param>
    ''' <param name="computerID">Variable for rerurn Computer ID that get result</param>
    ''' <param name="resultText"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTransactionInPrintJobOrderDB(ByVal shopID As Integer, ByVal saleDate As Date, ByRef transactionID() As Integer, ByRef computerID() As Integer, ByRef resultText As String) As Boolean
        Dim i As Integer

        ' Both arrays start empty, so a caller always gets arrays of zero length when no
        ' transactions are pending.
        ReDim transactionID(-1)
        ReDim computerID(-1)

        Try
            Dim dtsResult As DataTable = JobOrderSQL.ListTransactionInPrintJobOrderLineDetail(clsVariable.POSDBUtil, clsVariable.POSConn, shopID, saleDate, True)
            For i = 0 To dtsResult.Rows.Count - 1
                ' Each row grows both arrays by one, keeping transactionID(k) and computerID(k)
                ' from the same row.
                ReDim Preserve transactionID(transactionID.Length)
                transactionID(transactionID.Length - 1) = dtsResult.Rows(i).Item("TransactionID")

                ReDim Preserve computerID(computerID.Length)
                computerID(computerID.Length - 1) = dtsResult.Rows(i).Item("ComputerID")
            Next
        Catch ex As Exception
            ' An exception can leave the arrays partly filled; the False result and resultText are
            ' how the caller learns of it.
            resultText = ex.ToString
            Return False
        End Try

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Send KDS Data to get latest KDS Data
    ''' </summary>
    ''' <param name="transID"></param>
    ''' <param name="transComID"></param>
    ''' <param name="insertFromComID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function InsertKDSRefreshDataForDisplayQueueAndSendMessage(ByVal transID As Integer, ByVal transComID As Integer, ByVal insertFromComID As Integer) As Integer
        Dim newInsertedKDSRefreshID As Integer
        Dim serverNowDateTimeStr As String = FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))
        ' The refresh row records only the sending computer and the server time; the value
        ' returned is the new row's ID.
        newInsertedKDSRefreshID = JobOrderSQL.InsertKDSRefreshData(clsVariable.POSDBUtil, clsVariable.POSConn, insertFromComID, "", 1, serverNowDateTimeStr)

        ' Both notifications are sent after the refresh row is inserted, so receivers that read
        ' the table find it.
        SendKDSDataToWebServiceViaPort(insertFromComID)
        SendKDSForDisplayQueueToWebServiceViaPort(insertFromComID)

        Return newInsertedKDSRefreshID
    End Function

    ''' <summary>
    ''' Send KDS Data to get latest KDS Data
    ''' </summary>
    ''' <param name="sendFromComputerID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SendKDSDataToWebServiceViaPort(ByVal sendFromComputerID As Integer) As Boolean
        ' Sends the KDS message to the print manager for the given computer; no value is assigned
        ' to the function result.
        FrontCenterObjectLib.FrontObjLib.SendMessageKdsToFrontPrintManager(sendFromComputerID)
    End Function

    ''' <summary>
    ''' Send KDS Data to get latest KDS Data
    ''' </summary>
    ''' <param name="sendFromComputerID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SendKDSForDisplayQueueToWebServiceViaPort(ByVal sendFromComputerID As Integer) As Boolean
        ' A property value of 1 selects the TELROMEX queue message, which also needs the
        ' current sale date and shop. When the property is unset, the default 0 uses the plain
        ' queue refresh.
        If GetProgramPropertyValue(POSProgramPropertyList, BackendProgramProperty.IsUseTELROMEXQueueForKDSAndFront, 0) = 1 Then
            FrontCenterObjectLib.FrontObjLib.SendMessageRefreshToQueueTELROMEX(clsVariable.POSConn, clsVariable.POSDBUtil, sendFromComputerID, FormatDateForMySQL(POSCurrentDate), POSShopID)
        Else
            FrontCenterObjectLib.FrontObjLib.SendMessageRefreshToQueue(clsVariable.POSConn, clsVariable.POSDBUtil, sendFromComputerID)
        End If
    End Function

    ''' <summary>
    ''' Send message to Front Print Manager
    ''' </summary>
    ''' <param name="transID">Transaction ID</param>
    ''' <param name="transComID">ComputerID that generate Transaction</param>
    ''' <param name="fromComputerID">Computer ID that send message</param>
    ''' <param name="fromStaffID">Staff ID that send message</param>
    ''' <param name="tableID">Last Table ID that send message which occure in Transaction</param>
    ''' <param name="noteForPrint">For save by, Print Job Order by PrintJOrder/DB</param>
    ''' <remarks></remarks>
    Private Sub SendMessageToFrontPrintManager(ByVal transID As Integer, ByVal transComID As Integer, ByVal fromComputerID As Integer, ByVal fromStaffID As Integer, ByVal tableID As Integer, ByVal noteForPrint As String)
        ' The text built here is used only for the local log entry; the print manager receives the
        ' separate parameters.
        Dim sendMessageTxt As String = "Send Message To Print Manager : TransactionID = " & transID & ", ComputerID = " & transComID & ", FromComputerID = " & fromComputerID

        If clsVariable.FromPrintManager = True Then sendMessageTxt = sendMessageTxt & " : From Print Manager "
        If clsVariable.FromWebService = True Then sendMessageTxt = sendMessageTxt & " : From WebService "
        If noteForPrint <> "" Then sendMessageTxt = sendMessageTxt & " : " & noteForPrint


        ' Only a call that comes from neither the web service nor the print manager logs and
        ' sends.
        If clsVariable.FromWebService = False And clsVariable.FromPrintManager = False Then
            WriteJobOrderToLogFile(sendMessageTxt, "", clsVariable.LogFileExtName)
            SendMessageToPrintManager(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, fromComputerID, fromStaffID, tableID, noteForPrint)
        End If

        Return
    End Sub

#Region "KDS Redirect To Printer"
    ''' <summary>
    ''' Clear KDS Redirect To Printer
    ''' </summary>
    ''' <returns>True : Success, False : Fail</returns>
    ''' <remarks></remarks>
    Public Function KDS_ClearKDSRedirectToPrinter(ByVal staffID As Integer, ByRef resultText As String) As Boolean
        ' Reading the current redirect happens outside the Try, so a database error here reaches
        ' the caller instead of resultText.
        Dim dtsRedirectTo As DataTable = JobOrderSQL.GetPrinterTemperaryReDirectTo(clsVariable.POSDBUtil, clsVariable.POSConn, POSShopID, 1, False)
        If dtsRedirectTo.Rows.Count = 0 Then
            'Not need to Clear
            resultText = ""
            Return True
        End If


        Dim nowDateTimeStr As String = FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))
        Try
            ' The reset runs first and the history row records the printer taken from the first
            ' current redirect row, so the history shows which target was cleared.
            JobOrderSQL.ResetPrinterTemperaryReDirectTo(clsVariable.POSDBUtil, clsVariable.POSConn, POSShopID, 1, 0)
            JobOrderSQL.InsertPrinterTemperaryReDirectToHistory(clsVariable.POSDBUtil, clsVariable.POSConn, POSShopID, 1, 0, dtsRedirectTo.Rows(0)("ToPrinterID"), 0, staffID, nowDateTimeStr)
        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Set KDS Redirect To Printer
    ''' </summary>
    ''' <param name="staffID"></param>
    ''' <param name="toPrinterID"></param>
    ''' <param name="resultText"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function KDS_SetKDSRedirectToPrinter(ByVal staffID As Integer, ByVal toPrinterID As Integer, ByRef resultText As String) As Boolean
        Dim curTransactionID, curComputerID As Integer
        ' The server time is read once, so the redirect, its history and every auto-print below
        ' share the same timestamp.
        Dim serverDateTime As Date = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        Dim serverDateTimeStr As String = FormatDateTimeForMySQL(serverDateTime)
        Try
            ' Resetting before setting leaves exactly the new target active for this shop.
            JobOrderSQL.ResetPrinterTemperaryReDirectTo(clsVariable.POSDBUtil, clsVariable.POSConn, POSShopID, 1, 0)
            JobOrderSQL.SetPrinterTemperaryReDirectTo(clsVariable.POSDBUtil, clsVariable.POSConn, POSShopID, 1, 0, toPrinterID, staffID, serverDateTimeStr)
            JobOrderSQL.InsertPrinterTemperaryReDirectToHistory(clsVariable.POSDBUtil, clsVariable.POSConn, POSShopID, 1, 0, toPrinterID, 1, staffID, serverDateTimeStr)

            ' Rows must be ordered by TransactionID and ComputerID; each contiguous run becomes
            ' one auto-print call.
            Dim dtsFromKDSOrderProcess As DataTable = JobOrderSQL.GetAllKDSOrderProcessForRedirectToPrint(clsVariable.POSDBUtil, clsVariable.POSConn, POSShopID, FormatDateForMySQL(POSCurrentDate))
            Dim i As Integer
            Dim isSentToPrint As Boolean = False
            Dim endLoop As Boolean
            If dtsFromKDSOrderProcess.Rows.Count > 0 Then
                Dim arrayProcessID() As Integer = New Integer() {}
                ' The loop runs one step past the last row to flush the final group, e.g. rows
                ' (T1,P5),(T1,P6),(T2,P7) give a call for T1 with [5,6] at i=2 and a call for T2
                ' with [7] at i=3.
                For i = 0 To dtsFromKDSOrderProcess.Rows.Count
                    ' At the first row nothing has been collected yet, so no flush happens even
                    ' though the current IDs are still zero.
                    If i = 0 Then
                        endLoop = False
                    ElseIf i = dtsFromKDSOrderProcess.Rows.Count Then
                        endLoop = True
                    ElseIf curTransactionID <> dtsFromKDSOrderProcess.Rows(i).Item("TransactionID") Or curComputerID <> dtsFromKDSOrderProcess.Rows(i).Item("ComputerID") Then
                        endLoop = True
                    Else
                        endLoop = False
                    End If

                    ' A flush sends the collected process IDs for one transaction to printing,
                    ' then empties the array for the next transaction.
                    If endLoop = True Then
                        'Insert All Redirect To Print KDS Order Process
                        KDS_AutoSetKDSStatusAndPrint(curTransactionID, curComputerID, arrayProcessID, staffID, serverDateTime, toPrinterID)

                        ' The print manager is messaged only when job orders go to the database
                        ' and the call did not come from the web service.
                        If POSJobOrderToDBFeature <> JobOrderToDB_Feature.NotUse And clsVariable.FromWebService = False Then
                            SendMessageToFrontPrintManager(curTransactionID, curComputerID, POSComputerID, staffID, 0, "KDS RedirectToPrinter")
                        End If

                        'Assign Back To Array
                        ReDim arrayProcessID(-1)
                        isSentToPrint = True
                    End If

                    ' At the extra step no row exists, so the loop ends before reading one.
                    If i = dtsFromKDSOrderProcess.Rows.Count Then Exit For 'End Loop

                    'Get Current ID
                    curTransactionID = dtsFromKDSOrderProcess.Rows(i).Item("TransactionID")
                    curComputerID = dtsFromKDSOrderProcess.Rows(i).Item("ComputerID")
                    ReDim Preserve arrayProcessID(arrayProcessID.Length)
                    arrayProcessID(arrayProcessID.Length - 1) = dtsFromKDSOrderProcess.Rows(i).Item("ProcessID")
                Next


            End If


        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try

        resultText = ""
        Return True
    End Function
#End Region

End Class
