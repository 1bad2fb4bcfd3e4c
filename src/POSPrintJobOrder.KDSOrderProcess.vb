' Prints KDS order processes for a transaction, either as per-step detail or as a summary. The
' public wrappers all call KDS_PrintKDSOrderProcess with fixed print-type and summary-type codes.
' The hold-transaction wrapper first joins the unprinted header ProcessIDs into a comma list. The
' private method resolves the sale mode and checks the shared sale-mode property table to decide
' whether to print at all. It then resolves redirected summary printers, stages rows into the
' printer-detail temp table, reads them back and hands them to PrintKDSOrder. On the success path
' the temp rows are deleted afterwards, and for summaries the header may be flagged so more detail
' can still be added.
Partial Public Class POSPrintJobOrder

#Region "Print Order"
    'isFromTempTable ระบุว่า จะ Read ข้อมูลมาจาก Temp Table หรือไม่
    'forPrintType = 1 for Only Print Summary To Printer
    'forPrintType = 2 for Only Print Detail To Printer
    'forPrintType = 3 for Print Detail And Summary To Printer
    'processSaleMode
    '    = 0 Auto Detect Order ของ ProcessID นี้เป็น Sale Mode อะไร
    '    = 1 Process Order manual
    '    = 2 Buffet Order manual 
    'printSummaryType
    '    = 1 for Print Summary To Printer
    '    = 2 for Print Summary To Summary Printer    
    Private Function KDS_PrintKDSOrderProcess(ByVal transID As Integer, ByVal comID As Integer, ByVal strOrderID As String, ByVal processID As String, _
                                              ByVal kdsStep As Integer, ByVal kdsID As Integer, ByVal printFromComputerID As Integer, ByVal reprintHeader As String, ByVal reprintReason As String, _
                                              ByVal isFromTempTable As Boolean, ByVal forPrintType As Integer, _
                                              ByVal processSaleMode As Integer, ByVal printSummaryType As Integer, _
                                              ByRef resultText As String) As Boolean

        Dim isPrintToDefaultPrinter As Boolean
        Dim canPrintToPrinter As Boolean

        Dim orderFromKDSTable As DataTable
        Dim staffDT As DataTable
        Dim i As Integer
        Dim result As Boolean
        Dim crtDate As DateTime
        Dim redirectDestinationPrinterIDArray() As String
        Dim retryCount As Integer
        Dim kdsStepStr As String
        Dim destinationSummaryPrinterID As String = ""

        '---------------------------------
        arrayPOSOrderToPrint.Clear()
        ' With sale mode 0 the mode is read from the first KDS process header row. When no header
        ' is found it stays 0, which later makes the method return True without printing.
        If processSaleMode = 0 Then
            orderFromKDSTable = JobOrderSQL.GetKDSProcessHeader(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, processID, isFromTempTable)
            If orderFromKDSTable.Rows.Count = 0 Then
                processSaleMode = 0
            Else
                processSaleMode = CInt(orderFromKDSTable.Rows(0)("SaleModeID"))
            End If
        End If

        ' Codes 1 and 3 take the summary path; 0 and 2, which the wrappers pass, and any other
        ' value take the detail path.
        Select Case forPrintType
            Case 1, 3
                isPrintToDefaultPrinter = True
            Case Else
                isPrintToDefaultPrinter = False
        End Select
        ' Here a True canPrintToPrinter means printing is skipped, because the check after this
        ' block returns early, so a sale mode of 0 never prints.
        If processSaleMode = 0 Then
            canPrintToPrinter = True
        Else
            canPrintToPrinter = False
            ' Only the first row whose SaleMode matches is used; if no row matches, the flag stays
            ' False and printing goes ahead.
            For i = 0 To FrontUtil.clsUtilData.POSKDSSaleModeProperty.Rows.Count - 1
                If FrontUtil.clsUtilData.POSKDSSaleModeProperty.Rows.Item(i)("SaleMode") = processSaleMode Then
                    If isPrintToDefaultPrinter = True Then
                        ' A summary prints only when IsPrintSummaryToPrinter equals
                        ' printSummaryType. For example, type 1 against a stored 1 prints, while
                        ' against a stored 2 the method returns early.
                        If FrontUtil.clsUtilData.POSKDSSaleModeProperty.Rows.Item(i)("IsPrintSummaryToPrinter") = printSummaryType Then
                            canPrintToPrinter = False
                        Else
                            canPrintToPrinter = True
                        End If

                        ' A DBNull SummaryPrinterID is overwritten with an empty string in the
                        ' shared table itself, so later reads of that row see an empty string
                        ' instead of DBNull.
                        If IsDBNull(FrontUtil.clsUtilData.POSKDSSaleModeProperty.Rows.Item(i)("SummaryPrinterID")) = True Then
                            FrontUtil.clsUtilData.POSKDSSaleModeProperty.Rows.Item(i)("SummaryPrinterID") = ""
                        End If

                        destinationSummaryPrinterID = FrontUtil.clsUtilData.POSKDSSaleModeProperty.Rows.Item(i)("SummaryPrinterID")

                    Else
                        ' Detail printing applies the same equal-means-print rule to the
                        ' IsPrintToPrinter column.
                        If FrontUtil.clsUtilData.POSKDSSaleModeProperty.Rows.Item(i)("IsPrintToPrinter") = printSummaryType Then
                            canPrintToPrinter = False
                        Else
                            canPrintToPrinter = True
                        End If
                    End If
                    Exit For
                End If
            Next
        End If

        ' The early exit counts as success with an empty resultText; nothing is staged or printed.
        If canPrintToPrinter = True Then
            resultText = ""
            Return True
        End If

        If isPrintToDefaultPrinter = True Then
            ' Any temporary redirect rows for this shop replace the sale mode's SummaryPrinterID
            ' entirely.
            orderFromKDSTable = JobOrderSQL.GetPrinterTemperaryReDirectTo(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSShopID, 1, False)
            If orderFromKDSTable.Rows.Count <> 0 Then
                destinationSummaryPrinterID = ""
                For i = 0 To orderFromKDSTable.Rows.Count - 1
                    ' For example, redirect rows 5 and 7 give "5, 7" once the trailing comma and
                    ' space are cut. Split on the comma then yields "5" and " 7", keeping the
                    ' leading space.
                    destinationSummaryPrinterID = destinationSummaryPrinterID & orderFromKDSTable.Rows(i)("ToPrinterID") & ", "
                Next
                If destinationSummaryPrinterID <> "" Then
                    destinationSummaryPrinterID = Mid(destinationSummaryPrinterID, 1, Len(destinationSummaryPrinterID) - 2)
                End If
            End If
            If destinationSummaryPrinterID = "" Then
                redirectDestinationPrinterIDArray = New String() {}
            Else
                redirectDestinationPrinterIDArray = Split(destinationSummaryPrinterID, ",")
            End If
        Else
            redirectDestinationPrinterIDArray = New String() {}
        End If
        ' No computer redirection is used; an empty array is always passed to the staging call.
        Dim redirectDestinationComputerIDArray() As String = New String() {}
        Try
            ' Server time, not local time, becomes the print date passed to PrintKDSOrder.
            crtDate = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
            Dim crtDateStr As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(crtDate)
            ' canPrintToPrinter is reused here as the success flag of the retry loop below.
            canPrintToPrinter = False
            orderFromKDSTable = New DataTable
            retryCount = 0
            If isPrintToDefaultPrinter = True Then
                ' The summary path selects steps 99 and 100 as a list; the detail path uses only
                ' the requested step.
                kdsStepStr = "99, 100"
            Else
                kdsStepStr = CStr(kdsStep)
            End If
            ' Staging and reading are retried together, and the insert is repeated on every
            ' attempt. Each failure is logged with its retry count, and the third failure returns
            ' False, so at most three attempts run.
            Do Until canPrintToPrinter = True
                Try
                    JobOrderSQL.InsertAllTransactionDataIntoPrinterDetailTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, strOrderID, redirectDestinationPrinterIDArray, _
                                                                             isFromTempTable, processID, kdsStepStr, kdsID, True, False, printFromComputerID, redirectDestinationComputerIDArray, 0)
                    orderFromKDSTable = JobOrderSQL.GetKDSOrderForPrint(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, processID, kdsStepStr, kdsID, strOrderID, isFromTempTable, printFromComputerID)
                    canPrintToPrinter = True
                Catch ex As Exception
                    retryCount = retryCount + 1
                    POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, "Error when try to List KDS Order For Print KDS." & vbLf & "Print From ComputerID = " & printFromComputerID & ", TransactionID = " & transID & ", ComputerID = " & comID & ", ProcessID = " & processID & ", KDSStep = " & kdsStep & " #Retry " & retryCount & vbLf & ex.ToString)
                    ' retryCount reaches 3 on the third failure; this return skips the temp table
                    ' deletion further down.
                    If retryCount > 2 Then
                        resultText = "Error when try to get list of KDS Order for Print." & vbLf & ex.Message
                        Return False
                    End If
                End Try
            Loop

            If orderFromKDSTable.Rows.Count > 0 Then
                Dim staffIDStr As String = ""
                For i = 0 To orderFromKDSTable.Rows.Count - 1
                    ' Each row adds three staff IDs (finish, process-finish and submit), so IDs
                    ' can repeat in the list sent to GetStaffDetail.
                    staffIDStr = staffIDStr & orderFromKDSTable.Rows(i)("FinishStaffID") & ", " & orderFromKDSTable.Rows(i)("ProcessFinishStaffID") & ", " & orderFromKDSTable.Rows(i)("SubmitOrderStaffID") & ", "
                Next
                If staffIDStr = "" Then
                    staffDT = New DataTable
                Else
                    ' Cuts the final comma and space so the list ends on an ID.
                    staffIDStr = Mid(staffIDStr, 1, Len(staffIDStr) - 2)
                    staffDT = JobOrderSQL.GetStaffDetail(clsVariable.POSDBUtil, clsVariable.POSConn, staffIDStr)
                End If

                If isPrintToDefaultPrinter = True Then
                    ' Summary data is prepared for display before rows with a not-print status are
                    ' removed and the remaining rows are printed.
                    POSOrderProcessSQL.POSOrderProcessSQL.KDS_PreapreDataForDisplaySummaryProcessDetail(orderFromKDSTable)
                End If
                KDSPrintOrderModule.KDS_RemoveNotPrintStatusFromKDSOrderForPrint(orderFromKDSTable)
                PrintKDSOrder(transID, comID, processID, kdsStep, kdsID, orderFromKDSTable, staffDT, reprintHeader, crtDate, printFromComputerID, isFromTempTable, forPrintType)
            End If

            ' Runs whether or not any rows were found, and deletes by this computer's
            ' POSComputerID rather than by printFromComputerID.
            JobOrderSQL.DeleteDataInPrinterDetailTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, "", FrontUtil.clsUtilData.POSComputerID)
            If isPrintToDefaultPrinter = True Then
                ' Applies only to summaries when HasCheckerSystem is 3 and PrintToKitchen is not
                ' 1. If the resolved sale mode has InsertKDSWhenAddOrder set to 1, the header is
                ' set to 1 through KDS_SetCanAddDetailInKDSHeader, at most once.
                If FrontUtil.clsUtilData.POSShopProperty("HasCheckerSystem") = 3 And FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") <> 1 Then
                    For i = 0 To FrontUtil.clsUtilData.POSKDSSaleModeProperty.Rows.Count - 1
                        If processSaleMode = FrontUtil.clsUtilData.POSKDSSaleModeProperty.Rows.Item(i)("SaleMode") And FrontUtil.clsUtilData.POSKDSSaleModeProperty.Rows.Item(i)("InsertKDSWhenAddOrder") = 1 Then
                            POSOrderProcessSQL.POSOrderProcessSQL.KDS_SetCanAddDetailInKDSHeader(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, processID, 1, isFromTempTable)
                            Exit For
                        End If
                    Next
                End If
            End If

            resultText = ""
            result = True
        Catch ex As Exception
            ' Any other failure is logged with the full exception text and returned through
            ' resultText. Temp rows may remain if the failure came before the deletion.
            resultText = "Error At KDS_PrintKDSOrderProcess" & vbLf & "TransactionID = " & transID & ", ComputerID = " & comID & ", ProcessID = " & processID & ", KDSStep = " & kdsStep & ", Print From ComputerID = " & printFromComputerID & vbLf & ex.ToString
            POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, resultText)
            result = False
        End Try

        Return result
    End Function

    Public Function KDS_RePrintOrderPrcessToPrinter(ByVal transID As Integer, ByVal comID As Integer, ByVal processID As Integer, ByVal kdsStep As Integer, ByVal kdsID As Integer, ByVal orderID As Integer, _
                                                    ByVal printFromComputerID As Integer, ByRef resultText As String) As Boolean

        ' Reprints one order's step: forPrintType 2 takes the detail path, the sale mode is
        ' auto-detected, data is read from the temp tables, and the order and process IDs are
        ' passed as strings.
        Return KDS_PrintKDSOrderProcess(transID, comID, CStr(orderID), CStr(processID), kdsStep, kdsID, printFromComputerID, "", "", True, _
                                        2, 0, 1, resultText)

    End Function

    Public Function KDS_PrintOrderProcessToPrinter(ByVal transID As Integer, ByVal comID As Integer, ByVal processID As Integer, ByVal kdsStep As Integer, ByVal kdsID As Integer, ByVal orderID As Integer, _
                                                    ByVal printFromComputerID As Integer, ByRef resultText As String) As Boolean

        ' Takes the same arguments as the reprint wrapper except forPrintType 0. Inside
        ' KDS_PrintKDSOrderProcess both take the detail path and differ only in the forPrintType
        ' that PrintKDSOrder receives.
        Return KDS_PrintKDSOrderProcess(transID, comID, CStr(orderID), CStr(processID), kdsStep, kdsID, printFromComputerID, "", "", True, _
                                        0, 0, 1, resultText)

    End Function

    'Print แสดงยอด Summary ที่มีการ Update แก้ไข ไปยัง Kitchen Report เพื่อแสดงว่าแก้ไขไปเท่าไหร่แล้ว
    Public Function KDS_RePrintOrderPrcessSummaryToPrinter(ByVal transID As Integer, ByVal comID As Integer, ByVal processID As Integer, _
                                                    ByVal printFromComputerID As Integer, ByRef resultText As String) As Boolean

        ' Prints a summary with forPrintType 3 for a single process, with no order filter and with
        ' step and KDS ID set to 0.
        Return KDS_PrintKDSOrderProcess(transID, comID, "", CStr(processID), 0, 0, printFromComputerID, "", "", True, _
                                        3, 0, 1, resultText)

    End Function

    Public Function KDS_PrintOrderProcessSummaryToPrinterWhenHoldTransaction(ByVal transID As Integer, ByVal comID As Integer, _
                                                    ByVal printFromComputerID As Integer, ByRef resultText As String) As Boolean

        Dim tb As DataTable
        Dim i As Integer

        ' Collects the ProcessIDs of headers not yet printed that can still take detail; for
        ' example, 3 and 8 become "3, 8" after the trailing separator is cut.
        tb = POSOrderProcessSQL.POSOrderProcessSQL.KDS_GetHeaderThatNotPrintFromCanStillAddDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID)
        Dim headerIDStr As String = ""
        For i = 0 To tb.Rows.Count - 1
            headerIDStr = headerIDStr & tb.Rows(i)("ProcessID") & ", "
        Next

        If headerIDStr = "" Then
            ' With no such headers the method returns True without printing, leaving resultText as
            ' the caller passed it.
            Return True
        End If
        headerIDStr = Mid(headerIDStr, 1, Len(headerIDStr) - 2)

        ' The joined list is passed as processID, so the auto-detected sale mode comes from the
        ' first header row only and applies to every listed process. printSummaryType 2 is matched
        ' against IsPrintSummaryToPrinter.
        Return KDS_PrintKDSOrderProcess(transID, comID, "", headerIDStr, 0, 0, printFromComputerID, "", "", True, _
                                        1, 0, 2, resultText)
    End Function

    Public Function KDS_PrintOrderProcessSummaryToPrinter(ByVal transID As Integer, ByVal comID As Integer, ByVal processID As Integer, _
                                                    ByVal printFromComputerID As Integer, ByRef resultText As String) As Boolean

        ' Plain summary print for one process, with forPrintType 1 and printSummaryType 1.
        Return KDS_PrintKDSOrderProcess(transID, comID, "", CStr(processID), 0, 0, printFromComputerID, "", "", True, _
                                        1, 0, 1, resultText)
    End Function

#End Region

End Class
