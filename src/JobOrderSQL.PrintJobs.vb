Imports MySql.Data.MySqlClient
Imports POSDBSQLFront
Imports POSMySQL.POSControl

''' <summary>
''' The SQL of print jobs kept in the database for the print manager and the web service.
''' </summary>
Partial Public Module JobOrderSQL
    ''' <summary>
    ''' An unknown computer gives False instead of an error. The column is read as a number, and any
    ''' value other than 0 counts as True.
    ''' </summary>
    Public Function IsComputerMobileOriOrder(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal computerID As Integer) As Boolean
        Dim dtComputer As DataTable = dbUtil.List("SELECT IsMobileOriOrder FROM ComputerName WHERE ComputerID = @p0", conn, computerID)
        Return dtComputer.Rows.Count > 0 AndAlso CInt(dtComputer.Rows(0)("IsMobileOriOrder")) <> 0
    End Function

    Public Function GetPrintJobOrderPrintNo(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal saleDate As Date, ByVal isForKDS As Boolean) As Integer
        ' The next number of the transaction, after those still waiting and those already moved.
        If isForKDS Then
            ' Each MAX is wrapped in IFNULL, so a transaction with no rows in a table counts as 0
            ' and its first number is 1. GREATEST keeps the new number above every one still in
            ' either KDS table. For example, front maximum 3 and moved maximum 5 give 6. The
            ' aggregate SELECT always returns one row, so Rows(0) exists.
            Return CInt(dbUtil.List("SELECT GREATEST(" &
                                    " IFNULL((SELECT MAX(PrintNo) FROM KDS_PrintJobOrderDetailFront WHERE TransactionID = @p0 AND ComputerID = @p1), 0)," &
                                    " IFNULL((SELECT MAX(PrintNo) FROM KDS_PrintJobOrderDetail WHERE TransactionID = @p0 AND ComputerID = @p1), 0)) + 1 AS PrintNo",
                                    conn, transID, computerID).Rows(0)("PrintNo"))
        End If
        ' Kitchen print numbers are checked across three tables: the lines, the waiting orders and
        ' the moved orders. Each print number stays unique for the transaction and computer while
        ' rows remain in any of them. For example, maxima 2 and 4 and an empty third table give 5.
        Return CInt(dbUtil.List("SELECT GREATEST(" &
                                " IFNULL((SELECT MAX(PrintNo) FROM PrintJobOrderLineDetail WHERE TransactionID = @p0 AND ComputerID = @p1), 0)," &
                                " IFNULL((SELECT MAX(PrintNo) FROM PrintJobOrderDetail WHERE TransactionID = @p0 AND ComputerID = @p1), 0)," &
                                " IFNULL((SELECT MAX(PrintNo) FROM PrintJobOrderDetailReal WHERE TransactionID = @p0 AND ComputerID = @p1), 0)) + 1 AS PrintNo",
                                conn, transID, computerID).Rows(0)("PrintNo"))
    End Function

    ''' <summary>
    ''' InsertValuesFragments binds values by position, so this argument order must match the column
    ''' list in AddDataIntoPrintJobLineDetail. Both have sixteen entries, in the same order.
    ''' </summary>
    Public Function GenerateStringForAddPrintJobOrderLineDetail(ByVal transID As Integer, ByVal computerID As Integer, ByVal printNo As Integer, ByVal lineNo As Integer, ByVal printAtLeft As String, ByVal printAtCenter As String, ByVal printAtRight As String, ByVal extraText As String, ByVal lineType As Integer, ByVal useFontType As Integer, ByVal isPrintRedColor As Integer, ByVal isPrintSummary As Integer, ByVal printerID As Integer, ByVal printerName As String, ByVal printerProperty As String, ByVal saleDate As String) As String
        Return ValuesFragment(transID, computerID, printNo, lineNo, printAtLeft, printAtCenter, printAtRight, extraText, lineType, useFontType, isPrintRedColor, isPrintSummary, printerID, printerName, printerProperty, saleDate)
    End Function

    ''' <summary>
    ''' Nine values here match the nine columns of AddDataIntoPrintJobDetail in order.
    ''' insertDateTime and saleDate travel as the text the caller gives, and they are bound as text.
    ''' </summary>
    Public Function GenerateStringForAddPrintJobOrder(ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailID As Integer, ByVal printNo As Integer, ByVal isPrintSummary As Integer, ByVal insertDateTime As String, ByVal saleDate As String, ByVal orderFromComID As Integer, ByVal printStatus As Integer) As String
        Return ValuesFragment(transID, computerID, orderDetailID, printNo, isPrintSummary, insertDateTime, saleDate, orderFromComID, printStatus)
    End Function

    ''' <summary>
    ''' valuesSQL is the ", "-joined output of GenerateStringForAddPrintJobOrderLineDetail. All its
    ''' rows go in as one INSERT, and an empty string inserts nothing.
    ''' </summary>
    Public Sub AddDataIntoPrintJobLineDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal valuesSQL As String)
        InsertValuesFragments(dbUtil, conn, "INSERT INTO PrintJobOrderLineDetail (TransactionID, ComputerID, PrintNo, LineNo, LeftText, CenterText, RightText, ExtraText," &
                              " JobOrderLineType, UseFontType, IsRedColor, IsPrintSummary, PrinterID, PrinterName, PrinterProperty, SaleDate) VALUES ", valuesSQL)
    End Sub

    ''' <summary>
    ''' valuesSQL is the ", "-joined output of GenerateStringForAddPrintJobOrder. All its rows are
    ''' inserted in one statement, and an empty string inserts nothing.
    ''' </summary>
    Public Sub AddDataIntoPrintJobDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal valuesSQL As String)
        InsertValuesFragments(dbUtil, conn, "INSERT INTO PrintJobOrderDetail (TransactionID, ComputerID, OrderDetailID, PrintNo, IsPrintSummary, InsertDateTime, SaleDate," &
                              " OrderFromComputerID, PrintStatus) VALUES ", valuesSQL)
    End Sub

    ''' <summary>
    ''' Lists each waiting transaction with its print numbers, limited to jobs ordered from the
    ''' listed computers on that day. saleDate.Date drops the time part before the comparison. An
    ''' empty computerIDList becomes IN (NULL), so no rows come back.
    ''' </summary>
    Public Function GetAllTransactionPrintNoInJobOrderDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal computerIDList As String, ByVal saleDate As Date) As DataTable
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(saleDate.Date)
        Return dbUtil.List("SELECT DISTINCT TransactionID, ComputerID, PrintNo FROM PrintJobOrderDetail WHERE SaleDate = @p0 AND PrintStatus = 1" &
                           " AND OrderFromComputerID IN (" & InList(computerIDList, parameterValues) & ")", conn, parameterValues.ToArray())
    End Function

    Public Function GetAllTransactionPrintJobOrderDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal computerIDList As String, ByVal saleDate As Date) As DataTable
        ' Oldest waiting job first.
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(saleDate.Date)
        ' GROUP BY folds a transaction's many order rows into one, and MIN(InsertDateTime) sorts
        ' the groups by their earliest row. TransactionID and ComputerID break ties, so two
        ' transactions queued in the same instant always come back in the same order.
        Return dbUtil.List("SELECT TransactionID, ComputerID FROM PrintJobOrderDetail WHERE SaleDate = @p0 AND PrintStatus = 1" &
                           " AND OrderFromComputerID IN (" & InList(computerIDList, parameterValues) & ")" &
                           " GROUP BY TransactionID, ComputerID ORDER BY MIN(InsertDateTime), TransactionID, ComputerID", conn, parameterValues.ToArray())
    End Function

    Public Function GetPrintJobOrderLineDetailForPrint(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal isFrontTable As Boolean, ByVal printerID As Integer, ByVal printDateTime As Date, ByVal flag As Boolean, ByVal groupOfPrintNo As String) As DataTable
        ' The waiting lines of the transaction, a ticket's lines together and in order; printer
        ' -99 is every printer, an empty group every print number.
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(transID)
        parameterValues.Add(computerID)
        Dim sql As String = "SELECT PrintNo, PrinterName, PrinterProperty, TransactionID, ComputerID, IsPrintSummary, IsRedColor, LeftText, CenterText, RightText," &
                            " JobOrderLineType, UseFontType FROM PrintJobOrderLineDetail WHERE TransactionID = @p0 AND ComputerID = @p1 AND PrintStatus = 1"
        If printerID <> -99 Then
            ' The name is taken from Count before Add, so the printer becomes @p2. Any print
            ' numbers that InList adds afterwards then start at @p3.
            sql &= " AND PrinterID = @p" & parameterValues.Count
            parameterValues.Add(printerID)
        End If
        If groupOfPrintNo <> "" Then sql &= " AND PrintNo IN (" & InList(groupOfPrintNo, parameterValues) & ")"
        Return dbUtil.List(sql & " ORDER BY PrintNo, LineNo", conn, parameterValues.ToArray())
    End Function

    Public Sub UpdatePrinterNameInPrintJobOrderLineDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal isFrontTable As Boolean, ByVal groupOfPrintNo As String, ByVal printerName As String)
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(transID)
        parameterValues.Add(computerID)
        parameterValues.Add(printerName)
        dbUtil.Execute("UPDATE PrintJobOrderLineDetail SET PrinterName = @p2 WHERE TransactionID = @p0 AND ComputerID = @p1" &
                       " AND PrintNo IN (" & InList(groupOfPrintNo, parameterValues) & ")", conn, parameterValues.ToArray())
    End Sub

    Public Sub MovePrintJobOrderDetailToRealTable(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transaction As MySqlTransaction, ByVal dtPrintJobOrderField As DataTable, ByVal transID As Integer, ByVal computerID As Integer, ByVal printNoList As String, ByVal printDateTime As String, ByVal serverDateTime As String, ByVal printComputerID As Integer, ByVal printStatus As Integer)
        ' The order rows go to the real table with the status and when and where they were
        ' printed (no print time: NULL); the tickets' lines are no longer needed.
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(transID)
        parameterValues.Add(computerID)
        If printDateTime = "" Then
            parameterValues.Add(Nothing)
        Else
            parameterValues.Add(printDateTime)
        End If
        ' MovePrintJobsToRealTable refers to these values by number as "@p5, @p2, @p3, @p4". The
        ' print time, server time, print computer and status must therefore stay third to sixth.
        ' InList then appends the print numbers from @p6 on.
        parameterValues.Add(serverDateTime)
        parameterValues.Add(printComputerID)
        parameterValues.Add(printStatus)
        ' The returned WHERE clause already names the print-number parameters, and parameterValues
        ' now holds their values. The same list therefore serves the line DELETE below without
        ' rebuilding it.
        Dim printNoFilter As String = MovePrintJobsToRealTable(dbUtil, conn, transaction, dtPrintJobOrderField, "PrintJobOrderDetail", "PrintJobOrderDetailReal",
                                                               "PrintStatus, PrintDateTime, FinishDateTime, PrintComputerID", "@p5, @p2, @p3, @p4", printNoList, parameterValues)
        ' This runs in the caller's transaction, like the copy and the order delete inside
        ' MovePrintJobsToRealTable. All three take effect or are rolled back together.
        dbUtil.ExecuteInTransaction("DELETE FROM PrintJobOrderLineDetail" & printNoFilter, conn, transaction, parameterValues.ToArray())
    End Sub

    Public Sub UpdatePrintJobOrderStatus(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transaction As MySqlTransaction, ByVal transID As Integer, ByVal computerID As Integer, ByVal printNoList As String, ByVal printStatus As Integer, ByVal isFrontTable As Boolean, ByVal isForKDS As Boolean)
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(transID)
        parameterValues.Add(computerID)
        parameterValues.Add(printStatus)
        ' printStatus is @p2, so the print numbers begin at @p3. An empty printNoList becomes IN
        ' (NULL) and changes no row in either table.
        Dim sqlSetAndWhere As String = " SET PrintStatus = @p2 WHERE TransactionID = @p0 AND ComputerID = @p1 AND PrintNo IN (" & InList(printNoList, parameterValues) & ")"
        ' A KDS job updates only KDS_PrintJobOrderDetailFront. Otherwise the same SET and WHERE
        ' clause, with the same parameter array, is run on both the line table and the order
        ' table, so the two statuses stay alike.
        If isForKDS Then
            dbUtil.ExecuteInTransaction("UPDATE KDS_PrintJobOrderDetailFront" & sqlSetAndWhere, conn, transaction, parameterValues.ToArray())
            Exit Sub
        End If
        dbUtil.ExecuteInTransaction("UPDATE PrintJobOrderLineDetail" & sqlSetAndWhere, conn, transaction, parameterValues.ToArray())
        dbUtil.ExecuteInTransaction("UPDATE PrintJobOrderDetail" & sqlSetAndWhere, conn, transaction, parameterValues.ToArray())
    End Sub

    Public Sub InsertPrintJobOrderRecordLog(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal printNoList As String, ByVal printDateTime As String, ByVal printComputerID As Integer, ByVal isForKDS As Boolean)
        ' One row for each print number handled.
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(transID)
        parameterValues.Add(computerID)
        parameterValues.Add(printDateTime)
        parameterValues.Add(printComputerID)
        ' IsForKDS is stored as 1 or 0 through @p4, which is shared by every row inserted below.
        If isForKDS Then
            parameterValues.Add(1)
        Else
            parameterValues.Add(0)
        End If
        Dim valuesList As New List(Of String)
        ' InList returns parameter names such as "@p5, @p6", and splitting them again gives one
        ' VALUES row per print number. For example, "3, 4" gives (@p0, @p1, @p5, @p2, @p3, @p4)
        ' and (@p0, @p1, @p6, @p2, @p3, @p4). An empty list yields "NULL", and that one row has a
        ' NULL PrintNo.
        For Each printNoParameter As String In InList(printNoList, parameterValues).Split(","c)
            valuesList.Add("(@p0, @p1, " & printNoParameter.Trim() & ", @p2, @p3, @p4)")
        Next
        dbUtil.Execute("INSERT INTO PrintJobOrderRecordLog (TransactionID, ComputerID, PrintNo, PrintDateTime, PrintComputerID, IsForKDS) VALUES " & String.Join(", ", valuesList), conn, parameterValues.ToArray())
    End Sub

    ''' <summary>
    ''' The inner join with OrderTransactionFront keeps only lines whose transaction is still open
    ''' in the front table and belongs to the shop. DISTINCT gives one row per transaction, however
    ''' many lines and print numbers it has.
    ''' </summary>
    Public Function ListTransactionInPrintJobOrderLineDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal saleDate As Date, ByVal isFrontTable As Boolean) As DataTable
        Return dbUtil.List("SELECT DISTINCT l.TransactionID, l.ComputerID FROM PrintJobOrderLineDetail l" &
                           " INNER JOIN OrderTransactionFront t ON t.TransactionID = l.TransactionID AND t.ComputerID = l.ComputerID" &
                           " WHERE t.ShopID = @p0 AND l.SaleDate = @p1 AND l.PrintStatus = 1 ORDER BY l.TransactionID, l.ComputerID", conn, shopID, saleDate.Date)
    End Function

    Public Sub SendMessageToPrintManager(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal fromComputerID As Integer, ByVal fromStaffID As Integer, ByVal tableID As Integer, ByVal noteForPrint As String)
        ' The print manager listens where the config file's PrintManager element says; no
        ' address, no print manager to tell.
        If clsUtilData.POSPrintManagerAddress = "" Then Exit Sub
        ' The message is ";"-separated key=value text sent as UTF-8, for example
        ' "TransactionID=12;ComputerID=3;FromComputerID=3;StaffID=7;TableID=5;Note=...". The note
        ' is appended as it is, last.
        Dim message As Byte() = Text.Encoding.UTF8.GetBytes("TransactionID=" & transID & ";ComputerID=" & computerID & ";FromComputerID=" & fromComputerID &
                                                            ";StaffID=" & fromStaffID & ";TableID=" & tableID & ";Note=" & noteForPrint)
        ' UDP sends one datagram with no reply and no delivery check. The Using block closes the
        ' socket right after the send.
        Using client As New Net.Sockets.UdpClient
            client.Send(message, message.Length, clsUtilData.POSPrintManagerAddress, clsUtilData.POSPrintManagerPort)
        End Using
    End Sub

    ' The Generate* functions give a row as text that the caller joins with ", " and hands to an
    ' AddData* sub; each value is Base64 (no commas, spaces or brackets; "-" for Nothing) so that
    ' the sub can split the rows and put their values in as parameters.
    Private Function ValuesFragment(ByVal ParamArray values() As Object) As String
        Dim encodedValues As New List(Of String)
        For Each value As Object In values
            If value Is Nothing Then
                encodedValues.Add("-")
            Else
                ' InvariantCulture gives numbers and dates one text form whatever the machine's
                ' culture. The text is then UTF-8 encoded and Base64'd. For example, 12 becomes
                ' "12", then bytes 0x31 0x32, then "MTI=".
                encodedValues.Add(Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(Convert.ToString(value, Globalization.CultureInfo.InvariantCulture))))
            End If
        Next
        ' Values are separated by single spaces inside brackets. For example, 12, 3 and Nothing
        ' give "(MTI= Mw== -)", which InsertValuesFragments splits apart again.
        Return "(" & String.Join(" ", encodedValues) & ")"
    End Function

    ' Copies the print jobs of printNoList (parameterValues starts with the transaction and the
    ' computer) from fromTable to toTable: every column of dtField but PrintStatus, then
    ' extraColumns with extraValues. Deletes them from fromTable and gives their WHERE clause.
    Private Function MovePrintJobsToRealTable(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transaction As MySqlTransaction, ByVal dtField As DataTable, ByVal fromTable As String, ByVal toTable As String, ByVal extraColumns As String, ByVal extraValues As String, ByVal printNoList As String, ByVal parameterValues As List(Of Object)) As String
        ' InList appends the print numbers after the values the caller already put in
        ' parameterValues. The filter's parameter names therefore follow the caller's own, and the
        ' caller's list grows with them.
        Dim printNoFilter As String = " WHERE TransactionID = @p0 AND ComputerID = @p1 AND PrintNo IN (" & InList(printNoList, parameterValues) & ")"
        Dim fieldList As String = ""
        For Each fieldRow As DataRow In dtField.Rows
            ' PrintStatus is left out of the copied columns because the shown caller sets it
            ' through extraColumns. The copy thus takes the new status. Backquotes let any column
            ' name be used, even a reserved word.
            If CStr(fieldRow("Field")) <> "PrintStatus" Then fieldList &= "`" & CStr(fieldRow("Field")) & "`, "
        Next
        ' The same fieldList is used for the INSERT columns and the SELECT, so each copied value
        ' lands in the column it came from. extraValues must follow the order of extraColumns.
        dbUtil.ExecuteInTransaction("INSERT INTO " & toTable & " (" & fieldList & extraColumns & ") SELECT " & fieldList & extraValues & " FROM " & fromTable & printNoFilter,
                                    conn, transaction, parameterValues.ToArray())
        ' The delete uses the same filter and parameters as the copy, inside the same transaction,
        ' so the rows removed are the rows just copied.
        dbUtil.ExecuteInTransaction("DELETE FROM " & fromTable & printNoFilter, conn, transaction, parameterValues.ToArray())
        Return printNoFilter
    End Function

    Private Sub InsertValuesFragments(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal insertInto As String, ByVal valuesSQL As String)
        Dim parameterValues As New List(Of Object)
        Dim rowList As New List(Of String)
        ' Rows are split on ", ", which Base64 text and the "-" marker never contain. For example,
        ' "(MTI= Mw==), (MTQ= -)" gives two rows. RemoveEmptyEntries makes an empty valuesSQL give
        ' no rows.
        For Each fragment As String In valuesSQL.Split({", "}, StringSplitOptions.RemoveEmptyEntries)
            Dim parameterNames As New List(Of String)
            ' Each value gets the next parameter number counted across all rows, so a second row
            ' of nine values starts at @p9. "-" becomes Nothing, which the database stores as
            ' NULL.
            For Each encodedValue As String In fragment.Trim("("c, ")"c).Split(" "c)
                parameterNames.Add("@p" & parameterValues.Count)
                If encodedValue = "-" Then
                    parameterValues.Add(Nothing)
                Else
                    parameterValues.Add(Text.Encoding.UTF8.GetString(Convert.FromBase64String(encodedValue)))
                End If
            Next
            rowList.Add("(" & String.Join(", ", parameterNames) & ")")
        Next
        ' With no rows there is nothing to insert, and no SQL is run.
        If rowList.Count = 0 Then Exit Sub
        dbUtil.Execute(insertInto & String.Join(", ", rowList), conn, parameterValues.ToArray())
    End Sub

End Module
