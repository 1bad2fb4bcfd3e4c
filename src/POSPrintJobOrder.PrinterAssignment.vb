' Assigns kitchen printers to order rows, splits or merges rows by quantity, and drops rows or
' printer names whose printer is not enabled, all by editing the DataTables or array passed in.
' SetPrinterIDForPrintOrderDataTable gives rows a printer and then copies PrinterID and PrintGroup
' between linked rows through OrderLinkID and OrderDetailID. SplitPrintOrderByAmount and
' CombinePrintOrderByAmount work in opposite directions on the Amount column. Only
' CombinePrintOrderByAmount consults dtComment, keeping commented rows apart. The two
' CheckAndRemove methods look up printer status and show one summary message unless
' clsVariable.FromPrintManager is set.
Imports System.Web
Imports POSSettingClass
Imports System.Runtime.InteropServices
Imports POSBarcodeScannerForm
Imports pRoMiSeProgramProperty.ProgramPropClass
Imports FrontUtil
Imports pRoMiSeUtil.pRoMiSeUtil

Partial Public Class POSPrintJobOrder

    ''' <summary>
    ''' Always returns True. The result lives in the PrinterID and PrintGroup columns of dtOrder.
    ''' </summary>
    Private Function SetPrinterIDForPrintOrderDataTable(ByVal dtOrder As DataTable, ByVal ownPrinterID As Integer) As Boolean
        Dim i As Integer
        Dim j As Integer
        For i = 0 To dtOrder.Rows.Count - 1
            ' Only the leading run of rows still holding -99 get a printer. The first row with any
            ' other PrinterID ends this pass, and every row after it is left unchanged.
            If dtOrder.Rows(i)("PrinterID") <> -99 Then
                Exit For
            End If

            ' Types -6 and -1 take ownPrinterID only when the flag is 0. Types 6 and 7 take it
            ' only when the flag is 1. Any other type always takes it.
            Select Case dtOrder.Rows(i).Item("ProductSetType")
                Case -6, -1
                    If dtOrder.Rows(i).Item("PrintFlexibleProductFromItsOwnPrinter") = 0 Then
                        dtOrder.Rows(i)("PrinterID") = ownPrinterID
                    End If

                Case 6, 7
                    If dtOrder.Rows(i).Item("PrintFlexibleProductFromItsOwnPrinter") = 1 Then
                        dtOrder.Rows(i)("PrinterID") = ownPrinterID
                    End If
                Case Else
                    dtOrder.Rows(i)("PrinterID") = ownPrinterID
            End Select

        Next i
        ' Second pass. A row of type 6, 7 or 1 whose flag is 1 pushes its PrinterID and PrintGroup
        ' onto every row of type -6, -1 or 0 whose OrderLinkID equals its OrderDetailID.
        For i = 0 To dtOrder.Rows.Count - 1
            Select Case dtOrder.Rows(i).Item("ProductSetType")
                Case 6, 7, 1
                    If dtOrder.Rows(i).Item("PrintFlexibleProductFromItsOwnPrinter") = 1 Then
                        For j = 0 To dtOrder.Rows.Count - 1
                            Select Case dtOrder.Rows(j).Item("ProductSetType")
                                Case -6, -1, 0
                                    If dtOrder.Rows(j).Item("OrderLinkID") = dtOrder.Rows(i).Item("OrderDetailID") Then
                                        dtOrder.Rows(j).Item("PrinterID") = dtOrder.Rows(i).Item("PrinterID")
                                        dtOrder.Rows(j).Item("PrintGroup") = dtOrder.Rows(i).Item("PrintGroup")
                                    End If
                            End Select
                        Next
                    End If
                ' Types 15 and 14 instead pull PrinterID and PrintGroup from the row whose
                ' OrderDetailID equals their OrderLinkID, using that row's values at the moment
                ' row i is reached.
                Case 15, 14
                    For j = 0 To dtOrder.Rows.Count - 1
                        If dtOrder.Rows(j).Item("OrderDetailID") = dtOrder.Rows(i).Item("OrderLinkID") Then
                            dtOrder.Rows(i).Item("PrinterID") = dtOrder.Rows(j).Item("PrinterID")
                            dtOrder.Rows(i).Item("PrintGroup") = dtOrder.Rows(j).Item("PrintGroup")
                        End If
                    Next
            End Select
        Next i
        Return True
    End Function

    ''' <summary>
    ''' Expands a row of Amount n into n rows numbered 1 to n in the Amount column. Rows of type 6
    ''' and 7 are never split.
    ''' </summary>
    Private Sub SplitPrintOrderByAmount(ByRef dtPrintOrder As DataTable, ByVal splitAmountOnlyPrintKDSType As Integer)
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim rowInsert As DataRow
        Dim IsDoSplitOrder As Boolean

        ' The loop walks an unchanging copy while inserting into dtPrintOrder. indexDestinationRow
        ' follows where source row k now sits in the growing table.
        Dim dtPrintOrderSource As DataTable = dtPrintOrder.Copy()
        Dim indexDestinationRow As Integer = 0
        For k = 0 To dtPrintOrderSource.Rows.Count - 1
            ' Incremented before the type check so that skipped rows still advance the position.
            ' Example: source row 0 with Amount 3 makes rows Amount 1, 2 and 3 at positions 0 to
            ' 2, so source row 1 is found at position 3, that is, index 4 minus 1.
            indexDestinationRow += 1
            Select Case dtPrintOrderSource.Rows(k).Item("ProductSetType")
                Case 6, 7
                    Continue For
            End Select

            ' A value of -1 splits every row. Otherwise only rows whose ForPrintKDSType matches
            ' are split, and nothing is split when that column is absent.
            If splitAmountOnlyPrintKDSType = -1 Then
                IsDoSplitOrder = True
            Else
                If dtPrintOrder.Columns.Contains("ForPrintKDSType") Then
                    If dtPrintOrderSource.Rows(k)("ForPrintKDSType") = splitAmountOnlyPrintKDSType Then
                        IsDoSplitOrder = True
                    Else
                        IsDoSplitOrder = False
                    End If
                Else
                    IsDoSplitOrder = False
                End If
            End If

            If IsDoSplitOrder AndAlso dtPrintOrderSource.Rows(k).Item("Amount") > 1 Then
                Dim loopAmount As Integer = dtPrintOrderSource.Rows(k).Item("Amount")
                dtPrintOrder.Rows(indexDestinationRow - 1).Item("Amount") = 1
                For j = 0 To loopAmount - 2
                    rowInsert = dtPrintOrder.NewRow()
                    For l = 0 To dtPrintOrderSource.Columns.Count - 1
                        ' DBNull source values are not copied, so those columns keep the new row's
                        ' defaults.
                        If IsDBNull(dtPrintOrderSource.Rows(k).Item(dtPrintOrderSource.Columns(l).ColumnName)) = False Then
                            rowInsert.Item(dtPrintOrderSource.Columns(l).ColumnName) = dtPrintOrderSource.Rows(k).Item(dtPrintOrderSource.Columns(l).ColumnName)
                        End If
                    Next
                    rowInsert.Item("Amount") = j + 2
                    ' Each copy is inserted directly after the previous one, keeping the numbered
                    ' rows together in order.
                    dtPrintOrder.Rows.InsertAt(rowInsert, indexDestinationRow)
                    indexDestinationRow += 1
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Merges rows of the same product and prefix text into one row by summing Amount and
    ''' TotalAmount, unless either row has comments in dtComment. dtPrintOrder must not already have
    ''' an IsProcess column, because Columns.Add fails on a duplicate name.
    ''' </summary>
    Private Sub CombinePrintOrderByAmount(ByRef dtPrintOrder As DataTable, ByVal dtComment As DataTable)
        Dim i As Integer
        Dim j As Integer
        ' IsProcess marks each row: 0 is open, 1 has comments and is kept alone, 99 has been
        ' merged into another row and is removed at the end.
        dtPrintOrder.Columns.Add("IsProcess", Type.GetType("System.Int32"))

        For i = 0 To dtPrintOrder.Rows.Count - 1
            dtPrintOrder.Rows(i).Item("IsProcess") = 0
            ' Null prefixes become empty strings so that the equality filter below can match them.
            If IsDBNull(dtPrintOrder.Rows(i).Item("PrefixTextPrinting")) = True Then
                dtPrintOrder.Rows(i).Item("PrefixTextPrinting") = ""
            End If
        Next

        For i = 0 To dtPrintOrder.Rows.Count - 1
            Select Case dtPrintOrder.Rows(i).Item("ProductSetType")
                Case 6, 7
                    Continue For
            End Select
            Dim rowComments() As DataRow = dtComment.Select("CommentForOrderID = " & dtPrintOrder.Rows(i).Item("OrderDetailID"))
            If rowComments.Length > 0 Then dtPrintOrder.Rows(i).Item("IsProcess") = 1

            ' Rows already set to 99 by an earlier row skip this step. A later duplicate therefore
            ' never absorbs the row that absorbed it.
            If dtPrintOrder.Rows(i).Item("IsProcess") = 0 Then
                ' The prefix is passed through ReplaceSuitableStringForSQL before being quoted
                ' into the DataTable.Select filter. The row's own OrderDetailID is excluded so the
                ' row is not added to itself.
                Dim condition As String = "ProductID = " & dtPrintOrder.Rows(i).Item("ProductID") & " AND " & _
                                            " PrefixTextPrinting = '" & ReplaceSuitableStringForSQL(dtPrintOrder.Rows(i).Item("PrefixTextPrinting")) & "' AND " & _
                                            " OrderDetailID <> " & dtPrintOrder.Rows(i).Item("OrderDetailID")
                Select Case dtPrintOrder.Rows(i).Item("ProductSetType")
                    ' For type -6 rows the match also needs the same OrderLinkID, so they merge
                    ' only with rows under the same linked row.
                    Case -6
                        condition &= " AND OrderLinkID = " & dtPrintOrder.Rows(i).Item("OrderLinkID")
                End Select
                Dim rowsPrintOrder2() As DataRow = dtPrintOrder.Select(condition)

                For j = 0 To rowsPrintOrder2.Length - 1
                    rowComments = dtComment.Select("CommentForOrderID = " & rowsPrintOrder2(j).Item("OrderDetailID"))
                    If rowComments.Length = 0 Then
                        dtPrintOrder.Rows(i).Item("Amount") += rowsPrintOrder2(j).Item("Amount")
                        dtPrintOrder.Rows(i).Item("TotalAmount") += rowsPrintOrder2(j).Item("TotalAmount")
                        rowsPrintOrder2(j).Item("IsProcess") = 99
                    End If
                Next
            End If
        Next

        ' The For upper bound is evaluated once, so after removals the index can reach Rows.Count.
        ' The guard stops the loop there, and stepping i back re-reads the row that moved into the
        ' removed slot.
        For i = 0 To dtPrintOrder.Rows.Count - 1
            If i = dtPrintOrder.Rows.Count Then Exit For
            If dtPrintOrder.Rows(i).Item("IsProcess") = 99 Then
                dtPrintOrder.Rows.RemoveAt(i)
                i = i - 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Disabled printers are blanked to "" in printerName rather than removed, so the array keeps
    ''' its length. Only the first name that matches after trimming is blanked for each status row.
    ''' </summary>
    Private Sub CheckAndRemoveNotAvailablePrinterFromPrinterNameArray(ByRef printerName As String(), ByVal isDisplayErrorMessage As Boolean)
        Dim txtNoPrint As String = ""
        Dim i As Integer
        Dim j As Integer
        Dim dt As DataTable = JobOrderSQL.GetPrinterDetailFronPrinterName(clsVariable.POSDBUtil, clsVariable.POSConn, printerName)

        For i = 0 To dt.Rows.Count - 1
            If dt.Rows(i).Item("PrinterStatus") <> PRINTERSTATUS_ENABLE Then
                For j = 0 To printerName.Length - 1
                    If Trim(printerName(j)) = Trim(dt.Rows(i).Item("PrinterDeviceName")) Then
                        txtNoPrint &= printerName(j) & ", "
                        printerName(j) = ""
                        Exit For
                    End If
                Next
            End If
        Next
        If (clsVariable.FromPrintManager = False And txtNoPrint <> "") And isDisplayErrorMessage = True Then
            ' Cuts the trailing ", ", turning "A, B, " into "A, B".
            txtNoPrint = Mid(txtNoPrint, 1, Len(txtNoPrint) - 2)
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(25, 2, "ไม่สามารถพิมพ์รายการไปยังเครื่อง ") & " " & txtNoPrint & " " & POSLanguageFunction.GetLanguageText(25, 30, "เนื่องจากเครื่องพิมพ์ยังไม่สามารถใช้งานได้"), POSLanguageFunction.GetLanguageText(25, 31, "เครื่องพิมพ์ไม่อยู่ในสถานะใช้งานได้"), MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Removes every row whose PrinterStatus is not PRINTERSTATUS_ENABLE. The removed PrinterIDs
    ''' are then looked up to get the names shown in the message.
    ''' </summary>
    Private Sub CheckAndRemoveNotAvailablePrinterFromDataTable(ByRef dtOrder As DataTable, ByVal isDisplayErrorMessage As Boolean)
        Dim i As Integer
        Dim txtNoPrint As String = ""

        For i = 0 To dtOrder.Rows.Count - 1
            If i = dtOrder.Rows.Count Then Exit For
            If dtOrder.Rows(i).Item("PrinterStatus") <> PRINTERSTATUS_ENABLE Then
                txtNoPrint &= dtOrder.Rows(i).Item("PrinterID") & ", "
                dtOrder.Rows.RemoveAt(i)
                ' Setting i to -1 makes Next restart the scan at row 0 after each removal. The
                ' guard above handles the bound, which was fixed when the loop started.
                i = -1
            End If
        Next
        If (clsVariable.FromPrintManager = False And txtNoPrint <> "") And isDisplayErrorMessage = True Then
            txtNoPrint = Mid(txtNoPrint, 1, Len(txtNoPrint) - 2)
            ' The comma-separated PrinterID list, such as "3, 5", is sent to the lookup. Names
            ' that come back null are left out of the message.
            Dim dtPrinterGroup As DataTable = JobOrderSQL.GetGroupOfPrinterName(clsVariable.POSDBUtil, clsVariable.POSConn, txtNoPrint)
            txtNoPrint = ""
            For i = 0 To dtPrinterGroup.Rows.Count - 1
                If IsDBNull(dtPrinterGroup.Rows(i).Item("PrinterName")) = False Then
                    txtNoPrint &= dtPrinterGroup.Rows(i).Item("PrinterName") & ", "
                End If
            Next
            If txtNoPrint <> "" Then txtNoPrint = Mid(txtNoPrint, 1, Len(txtNoPrint) - 2)
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(25, 2, "ไม่สามารถพิมพ์รายการไปยังเครื่อง ") & " " & txtNoPrint & " " & POSLanguageFunction.GetLanguageText(25, 30, "เนื่องจากเครื่องพิมพ์ยังไม่สามารถใช้งานได้"), POSLanguageFunction.GetLanguageText(25, 31, "เครื่องพิมพ์ไม่อยู่ในสถานะใช้งานได้"), MessageBoxIcon.Exclamation)
        End If
    End Sub

End Class
