Imports MySql.Data.MySqlClient
Imports POSDBSQLFront
Imports POSMySQL.POSControl

''' <summary>
''' The SQL of reprints, move-table slips and the reprint history.
''' </summary>
Partial Public Module JobOrderSQL
    Public Function GetComputerName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal computerID As Integer) As String
        ' An unknown computer gives "" instead of an error.
        Dim dtComputer As DataTable = dbUtil.List("SELECT ComputerName FROM ComputerName WHERE ComputerID = @p0", conn, computerID)
        If dtComputer.Rows.Count = 0 Then Return ""
        Return CStr(dtComputer.Rows(0)("ComputerName"))
    End Function

    Public Function GetTransactionQueueNo(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal isFromTempTable As Boolean) As String
        ' isFromTempTable True reads OrderTransactionFront, and False reads OrderTransaction. A
        ' NULL QueueName and a missing transaction both give "".
        Dim dtTransaction As DataTable = dbUtil.List("SELECT QueueName FROM " & SaleTable("OrderTransaction", isFromTempTable) & " WHERE TransactionID = @p0 AND ComputerID = @p1", conn, transID, computerID)
        If dtTransaction.Rows.Count = 0 OrElse IsDBNull(dtTransaction.Rows(0)("QueueName")) Then Return ""
        Return CStr(dtTransaction.Rows(0)("QueueName"))
    End Function

    Public Function GetMoveTableFromTransactionDetailFromMoveToTransaction(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal moveToTransID As Integer, ByVal moveToComputerID As Integer, ByVal moveOrderIDList As String, ByVal isFromTempTable As Boolean) As DataTable
        ' The sale the moved orders came from.
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(moveToTransID)
        parameterValues.Add(moveToComputerID)
        ' MoveOrderDetailFront links each moved order back to its source transaction, whose
        ' details are read from OrderTransactionFront. DISTINCT gives one row per source, even
        ' when several moved orders came from it. An empty moveOrderIDList matches nothing.
        Return dbUtil.List("SELECT DISTINCT t.TransactionID, t.ComputerID, t.TableID, t.NoCustomer, t.TransactionName, t.ServiceCharge, t.ServiceChargeVAT, t.TransactionExcludeVAT" &
                           " FROM MoveOrderDetailFront m INNER JOIN OrderTransactionFront t ON t.TransactionID = m.FromTransactionID AND t.ComputerID = m.FromComputerID" &
                           " WHERE m.TransactionID = @p0 AND m.ComputerID = @p1 AND m.OrderDetailID IN (" & InList(moveOrderIDList, parameterValues) & ")", conn, parameterValues.ToArray())
    End Function

    Public Function GetListOfOrderDetailID(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal statusList As String) As String
        ' The orders of the list (all the sale's orders when it is empty) whose print status is in
        ' statusList, as a comma list like the one given.
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(transID)
        parameterValues.Add(computerID)
        ' statusList is bound first, so its values follow @p1 and the order IDs come after them.
        ' For example, statusList "0,1" takes @p2 and @p3, and the first order ID takes @p4. An
        ' empty statusList becomes IN (NULL), so the result is "".
        Dim sql As String = "SELECT OrderDetailID FROM OrderDetailFront WHERE TransactionID = @p0 AND ComputerID = @p1 AND OrderPrintStatus IN (" & InList(statusList, parameterValues) & ")"
        If orderDetailIDList <> "" Then sql &= " AND OrderDetailID IN (" & InList(orderDetailIDList, parameterValues) & ")"
        Dim dtOrder As DataTable = dbUtil.List(sql & " ORDER BY OrderDetailID", conn, parameterValues.ToArray())
        ' The rows are already sorted by OrderDetailID, so the text comes back as, for example,
        ' "11, 12". This is the shape InList reads, so the result can be passed straight to the
        ' other methods.
        Return JoinOrderDetailIDs(dtOrder)
    End Function

    Public Function GetOrderDetailIDFromOrderLink(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal isFromFrontTable As Boolean) As DataTable
        ' The orders linked to those of the list (comments, the items of a set) that the list lacks.
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(transID)
        parameterValues.Add(computerID)
        ' The one set of parameter names is used in both IN lists, so each ID is bound only once.
        ' For example, list "5" finds orders whose OrderLinkID is 5, but not order 5 itself. An
        ' empty list puts NULL in both and returns no rows.
        Dim idList As String = InList(orderDetailIDList, parameterValues)
        Return dbUtil.List("SELECT OrderDetailID FROM " & SaleTable("OrderDetail", isFromFrontTable) & " WHERE TransactionID = @p0 AND ComputerID = @p1" &
                           " AND OrderLinkID IN (" & idList & ") AND OrderDetailID NOT IN (" & idList & ") ORDER BY OrderDetailID", conn, parameterValues.ToArray())
    End Function

    Public Function GetReprintHeaderText(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal frontFunctionID As Integer, ByVal shopID As Integer) As String
        ' A shop and function pair with no header row gives "".
        Dim dtHeader As DataTable = dbUtil.List("SELECT HeaderText FROM ReprintHeaderText WHERE ShopID = @p0 AND FrontFunctionID = @p1", conn, shopID, frontFunctionID)
        If dtHeader.Rows.Count = 0 Then Return ""
        Return CStr(dtHeader.Rows(0)("HeaderText"))
    End Function

    Public Sub UpdateNoReprintOrder(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal noReprint As Integer, ByVal isFromTempTable As Boolean, ByVal isEditWithPromotionCard As Boolean)
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(transID)
        parameterValues.Add(computerID)
        parameterValues.Add(noReprint)
        ' noReprint is @p2, so the order IDs follow from @p3. An empty list becomes IN (NULL) and
        ' updates no order.
        dbUtil.Execute("UPDATE " & SaleTable("OrderDetail", isFromTempTable) & " SET NoReprint = @p2 WHERE TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID IN (" & InList(orderDetailIDList, parameterValues) & ")",
                       conn, parameterValues.ToArray())
    End Sub

    Public Sub InsertReprintOrderHistory(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailID As Integer, ByVal tableID As Integer, ByVal productID As Integer, ByVal productName As String, ByVal amount As Decimal, ByVal reprintComputerID As Integer, ByVal staffID As Integer, ByVal reprintDateTime As String, ByVal frontFunctionID As Integer)
        ' One history row per reprinted order. The eleven values bind to @p0 to @p10 in the order
        ' of the column list, and reprintDateTime goes in as the text the caller formats.
        dbUtil.Execute("INSERT INTO ReprintOrderHistory (TransactionID, ComputerID, OrderDetailID, TableID, ProductID, ProductName, Amount, ReprintComputerID, StaffID, ReprintDateTime, FrontFunctionID)" &
                       " VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10)",
                       conn, transID, computerID, orderDetailID, tableID, productID, productName, amount, reprintComputerID, staffID, reprintDateTime, frontFunctionID)
    End Sub

    Public Function GetPrintNoRecordForPrintOrder(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal isTempTable As Boolean) As DataTable
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(transID)
        parameterValues.Add(computerID)
        ' Returns every recorded PrintNo of the listed orders from OrderPrintNoRecord. An empty
        ' list returns no rows.
        Return dbUtil.List("SELECT OrderDetailID, PrintNo FROM OrderPrintNoRecord WHERE TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID IN (" & InList(orderDetailIDList, parameterValues) & ")",
                           conn, parameterValues.ToArray())
    End Function

End Module
