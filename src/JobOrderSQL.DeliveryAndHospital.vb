Imports MySql.Data.MySqlClient
Imports POSDBSQLFront
Imports POSMySQL.POSControl

''' <summary>
''' The SQL of the hospital meal form and the delivery slip.
''' </summary>
Partial Public Module JobOrderSQL
    ''' <summary>
    ''' Reads DeliveryConfig without a filter, so every row comes back. PrintSaleMode1 to
    ''' PrintSaleMode5 are the per-sale-mode switches that the delete in
    ''' CheckAndRemoveNotPrintMelnevexDeliveryInPrinterDetailTemp tests.
    ''' </summary>
    Public Function GetDeliveryConfigSettingForPrint(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection) As DataTable
        Return dbUtil.List("SELECT PrinterIDForJobOrder, NewLineChar, PrintIncludePrice, PrintSaleMode1, PrintSaleMode2, PrintSaleMode3, PrintSaleMode4, PrintSaleMode5 FROM DeliveryConfig", conn)
    End Function

    ''' <summary>
    ''' The LEFT JOIN keeps the table when its ZoneID has no Zone row, and ZoneName is then DBNull.
    ''' An unknown tableID gives an empty table.
    ''' </summary>
    Public Function GetTableZoneAndName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal tableID As Integer) As DataTable
        Return dbUtil.List("SELECT t.TableName, z.ZoneName FROM TableNo t LEFT JOIN Zone z ON z.ZoneID = t.ZoneID WHERE t.TableID = @p0", conn, tableID)
    End Function

    ''' <summary>
    ''' The memberDiscountID argument is matched against Members.MemberID, and Religion comes back
    ''' under the name OptionName.
    ''' </summary>
    Public Function GetMemberReligionForHospital(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal memberDiscountID As Integer) As DataTable
        Return dbUtil.List("SELECT Religion AS OptionName FROM Members WHERE MemberID = @p0", conn, memberDiscountID)
    End Function

    ''' <summary>
    ''' A product listed in several sets gives one row per set product, and a product in no set
    ''' gives an empty table.
    ''' </summary>
    Public Function GetProductSetFromFlexibleProductForHospital(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal productID As Integer) As DataTable
        ' The meal: the product set the flexible product (the menu of the meal) belongs to.
        Return dbUtil.List("SELECT p.ProductID, p.ProductName FROM ProductSetItem s INNER JOIN Products p ON p.ProductID = s.SetProductID WHERE s.ProductID = @p0", conn, productID)
    End Function

    ''' <summary>
    ''' Only this sale's PrinterDetailTemp rows with ForPrintKDSType 2, the value of
    ''' ForPrintKDSType.Summary, can go. The comma join tests every DeliveryConfig row, so a row is
    ''' deleted when any config row leaves its sale mode unprinted, and nothing is deleted when
    ''' DeliveryConfig is empty. A sale mode outside 1 to 5 matches no switch, so such rows are
    ''' removed whenever a config row exists.
    ''' </summary>
    Public Sub CheckAndRemoveNotPrintMelnevexDeliveryInPrinterDetailTemp(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal isFromTempTable As Boolean, ByVal shopID As Integer)
        ' Orders of a sale mode the delivery config doesn't print leave the delivery printers.
        dbUtil.Execute("DELETE t FROM PrinterDetailTemp t INNER JOIN " & SaleTable("OrderDetail", isFromTempTable) & " od ON od.TransactionID = t.TransactionID AND od.ComputerID = t.ComputerID AND od.OrderDetailID = t.OrderDetailID," &
                       " DeliveryConfig c WHERE t.TransactionID = @p0 AND t.ComputerID = @p1 AND t.ForPrintKDSType = 2" &
                       " AND NOT ((od.SaleMode = 1 AND c.PrintSaleMode1 = 1) OR (od.SaleMode = 2 AND c.PrintSaleMode2 = 1) OR (od.SaleMode = 3 AND c.PrintSaleMode3 = 1)" &
                       " OR (od.SaleMode = 4 AND c.PrintSaleMode4 = 1) OR (od.SaleMode = 5 AND c.PrintSaleMode5 = 1))", conn, transID, computerID)
    End Sub

    Public Function GetOrderForPrintToHospital(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal isFrontTable As Boolean, ByRef dtComponent As DataTable, ByRef dtUdOption As DataTable) As DataTable
        ' The orders with their product's first printer; dtComponent links each menu item to its
        ' meal (OrderLinkID), dtUdOption gives the calories of the items that count them.
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(transID)
        parameterValues.Add(computerID)
        Dim orderFilter As String = " od.TransactionID = @p0 AND od.ComputerID = @p1 AND od.OrderDetailID IN (" & InList(orderDetailIDList, parameterValues) & ")"
        ' Only orders whose OrderLinkID is nonzero appear.
        dtComponent = dbUtil.List("SELECT od.TransactionID, od.ComputerID, od.OrderDetailID, od.OrderLinkID FROM OrderDetailFront od WHERE" & orderFilter & " AND od.OrderLinkID <> 0", conn, parameterValues.ToArray())
        ' TotalCalorie multiplies by the amount, so 250 calories ordered twice gives 500. Items
        ' with Calorie 0 or below are left out rather than listed as 0.
        dtUdOption = dbUtil.List("SELECT od.TransactionID, od.ComputerID, od.OrderDetailID, p.Calorie * od.Amount AS TotalCalorie FROM OrderDetailFront od" &
                                 " INNER JOIN Products p ON p.ProductID = od.ProductID WHERE" & orderFilter & " AND p.Calorie > 0", conn, parameterValues.ToArray())
        ' The printer is the lowest non-negative PrinterID in ProductPrinter for the product, so
        ' rows -1, 3 and 5 give printer 3. With none, PrinterID is 0 and PrinterName DBNull.
        ' AlreadyProcess starts at 0 on every row.
        Return dbUtil.List("SELECT od.TransactionID, od.ComputerID, od.OrderDetailID, od.ProductID, p.ProductName, p.ProductSetType, od.Amount, od.Comment, p.ProductDesp, p.ProductDeptName," &
                           " IFNULL(pr.PrinterID, 0) AS PrinterID, pr.PrinterDeviceName AS PrinterName, 0 AS AlreadyProcess FROM OrderDetailFront od INNER JOIN Products p ON p.ProductID = od.ProductID" &
                           " LEFT JOIN Printers pr ON pr.PrinterID = (SELECT MIN(pp.PrinterID) FROM ProductPrinter pp WHERE pp.ProductID = od.ProductID AND pp.PrinterID >= 0)" &
                           " WHERE" & orderFilter & " ORDER BY od.OrderDetailID", conn, parameterValues.ToArray())
    End Function

    Public Function GetPrintJobOrderDetailForPrintHospitalForm(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal isFrontTable As Boolean, ByVal printDateTime As Date, ByVal flag As Boolean, ByVal groupOfPrintNo As String) As DataTable
        ' The orders of the transaction's waiting tickets (of the given group of print numbers, when
        ' one is given), a ticket after the other.
        Dim parameterValues As New List(Of Object)
        parameterValues.Add(transID)
        parameterValues.Add(computerID)
        Dim sql As String = "SELECT OrderDetailID, PrintNo FROM PrintJobOrderDetail WHERE TransactionID = @p0 AND ComputerID = @p1 AND PrintStatus = 1"
        ' An empty groupOfPrintNo takes every waiting ticket of the sale. Otherwise the print
        ' numbers join the parameter list after @p0 and @p1.
        If groupOfPrintNo <> "" Then sql &= " AND PrintNo IN (" & InList(groupOfPrintNo, parameterValues) & ")"
        Return dbUtil.List(sql & " ORDER BY PrintNo, OrderDetailID", conn, parameterValues.ToArray())
    End Function

    Public Function GetPrintJobOrderLineDetailForPrintHospitalForm(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal printNo As String, ByVal isFrontTable As Boolean) As DataTable
        ' The lines saved with the ticket (its reprint heading).
        Return dbUtil.List("SELECT LeftText FROM PrintJobOrderLineDetail WHERE TransactionID = @p0 AND ComputerID = @p1 AND PrintNo = @p2 ORDER BY LineNo",
                           conn, transID, computerID, CInt(printNo))
    End Function

End Module
