Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

''' <summary>
''' Each test builds the shop with OpenShopWithSentOrders, calls one POSPrintJobOrder entry point,
''' then checks the PDFs printed on each queue and the rows left in ReprintOrderHistory.
''' </summary>
Public Class ReprintTests

    ' The shop of TestDatabase with its four orders already sent to the kitchen, and table 6.
    Private Function OpenShopWithSentOrders() As MySqlConnection
        Dim conn As MySqlConnection = TestDatabase.OpenShopWithOrders(0)
        ' Every order is marked as already sent, with print status 1, staff 7 and computer 1, so
        ' the reprints and moves below find sent orders; table 6 is the destination the move tests
        ' use.
        TestDatabase.Run(conn, "UPDATE OrderDetailFront SET OrderPrintStatus = 1, OrderStaffID = 7, OrderComputerID = 1, SubmitOrderDateTime = '2026-12-15 12:00:00';" &
                               "INSERT INTO TableNo (TableID, TableName) VALUES (6, 'T6');")
        ' Clears the queues after the setup, so only PDFs from the call under test are counted.
        PrintedPdf.ClearQueues()
        Return conn
    End Function

    Private Function History(ByVal conn As MySqlConnection) As String()
        ' Sorting by OrderDetailID keeps the array order fixed. Each row becomes its columns
        ' joined by spaces, so "1 Fried Rice 2.000 5 1 7 14" reads as order 1, product, amount,
        ' table 5, computer 1, staff 7 and function 14.
        Dim rows As DataTable = (New CDBUtil).List("SELECT OrderDetailID, ProductName, Amount, TableID, ReprintComputerID, StaffID, FrontFunctionID FROM ReprintOrderHistory ORDER BY OrderDetailID", conn)
        Return rows.Rows.Cast(Of DataRow).Select(Function(row) String.Join(" ", row.ItemArray.Select(Function(value) CStr(value)))).ToArray()
    End Function

    <Fact>
    Public Sub FrontReprintPrintsTheOrderWithItsCommentUnderTheCallersHeading()
        Using conn = OpenShopWithSentOrders()
            ' Property 22 is turned on and order 1 is given a recorded print number of 7, which
            ' the ticket is expected to show as "P# 7".
            TestDatabase.Run(conn, "INSERT INTO ProgramProperty (PropertyID, PropertyValue) VALUES (22, 1);" &
                                   "INSERT INTO OrderPrintNoRecord (TransactionID, ComputerID, OrderDetailID, PrintNo) VALUES (100, 1, 1, 7);")
            ' Settings are loaded after the inserts so that the front sees property 22.
            TestDatabase.LoadFrontSettings(conn, 1)
            Dim front As New POSPrintJobOrder.POSPrintJobOrder(New CDBUtil, conn)
            Dim resultText As String = "not set"

            ' Only order "1" is requested. The expected History row below ties table 5, staff 7
            ' and function 14 to these arguments, and resultText is expected to come back empty.
            Assert.True(front.RePrintJobOrderFromFront(100, 1, "1", 1, 5, "T5", 2, "", False, 7, "S07", "Somchai", "Jaidee", New Date(2026, 12, 15), 1, 14,
                                                       "** REPRINT **", "", False, True, resultText))

            Dim kitchen = PrintedPdf.Tickets("KITCHEN1")
            Assert.Equal(1, kitchen.Count)
            Assert.Contains("** REPRINT **", kitchen(0))
            Assert.Contains("T5", kitchen(0))
            Assert.Contains("P# 7", kitchen(0))
            Assert.Contains("2 Fried Rice", kitchen(0))
            Assert.Contains("No Chili", kitchen(0))
            ' Green Curry belongs to an order that was not requested, so it must stay off the
            ' ticket, and the bar queue gets nothing.
            Assert.DoesNotContain("Green Curry", kitchen(0))
            Assert.Empty(PrintedPdf.Tickets("BAR"))
            Assert.Equal("", resultText)
            Assert.Equal({"1 Fried Rice 2.000 5 1 7 14"}, History(conn))
            ' Function 14 marks the reprinted orders, its comment too.
            Assert.Equal("1,4", TestDatabase.Scalar(conn, "SELECT GROUP_CONCAT(OrderDetailID ORDER BY OrderDetailID) FROM OrderDetailFront WHERE NoReprint = 1"))
            ' The PrinterDetailTemp work table is expected to be left empty after the reprint.
            Assert.Equal(0L, TestDatabase.Scalar(conn, "SELECT COUNT(*) FROM PrinterDetailTemp"))
        End Using
    End Sub

    <Fact>
    Public Sub ReprintOfAPaidSaleReadsItsOrdersFromThePaidTables()
        Using conn = OpenShopWithSentOrders()
            ' Copies every transaction and order into the paid tables and empties the front ones,
            ' so the reprint can only find its orders in the paid tables.
            TestDatabase.Run(conn, "INSERT INTO OrderTransaction SELECT * FROM OrderTransactionFront; INSERT INTO OrderDetail SELECT * FROM OrderDetailFront;" &
                                   "DELETE FROM OrderTransactionFront; DELETE FROM OrderDetailFront;")
            Dim front As New POSPrintJobOrder.POSPrintJobOrder(New CDBUtil, conn)

            Assert.True(front.RePrintJobOrderFromFront(100, 1, "1", 1, 5, "T5", 2, "", False, 7, "S07", "Somchai", "Jaidee", New Date(2026, 12, 15), 1, 14,
                                                       "** REPRINT **", "", False, False, ""))

            ' Single fails unless exactly one kitchen ticket was printed.
            Dim kitchen = PrintedPdf.Tickets("KITCHEN1").Single()
            Assert.Contains("2 Fried Rice", kitchen)
            Assert.Contains("No Chili", kitchen)
            ' The NoReprint flags are expected on OrderDetail, the paid table, because the front
            ' table is now empty.
            Assert.Equal("1,4", TestDatabase.Scalar(conn, "SELECT GROUP_CONCAT(OrderDetailID ORDER BY OrderDetailID) FROM OrderDetail WHERE NoReprint = 1"))
        End Using
    End Sub

    <Fact>
    Public Sub PocketPCReprintReadsTheSaleAndStaffAndPrintsTheShopsHeading()
        Using conn = OpenShopWithSentOrders()
            ' A heading for function 15 in shop 1; the History row expected below ends in 15, so
            ' the pocket PC reprint is recorded under that function.
            TestDatabase.Run(conn, "INSERT INTO ReprintHeaderText (ShopID, FrontFunctionID, HeaderText) VALUES (1, 15, 'POCKET REPRINT');")
            Dim front As New POSPrintJobOrder.POSPrintJobOrder(New CDBUtil, conn)

            ' No staff code or name is passed here, yet the ticket must show staff S07's code and
            ' name, so both have to be read from the database.
            Assert.True(front.RePrintJobOrderFromPocketPC(100, 1, {3}, 5, 7, 1, ""))

            Dim bar = PrintedPdf.Tickets("BAR")
            Assert.Equal(1, bar.Count)
            Assert.Contains("POCKET REPRINT", bar(0))
            Assert.Contains("T5", bar(0))
            Assert.Contains("S07 Somchai", bar(0))
            Assert.Contains("3 Iced Tea", bar(0))
            Assert.Empty(PrintedPdf.Tickets("KITCHEN1"))
            Assert.Equal({"3 Iced Tea 3.000 5 1 7 15"}, History(conn))
        End Using
    End Sub

    <Fact>
    Public Sub MovingTheWholeTablePrintsOnlyAHeadingOnEachPrinter()
        Using conn = OpenShopWithSentOrders()
            ' A bonus order (print status 5) is not on the slip.
            TestDatabase.Run(conn, "UPDATE OrderDetailFront SET OrderPrintStatus = 5 WHERE OrderDetailID = 2;")
            Dim front As New POSPrintJobOrder.POSPrintJobOrder(New CDBUtil, conn)

            ' An empty order list moves the whole table from 5 to 6. Each printer is expected to
            ' get one slip with only a heading, and History is expected to hold only orders 1 and
            ' 3, under function 11.
            Assert.True(front.PrintChangeOrderFromPocketPC(100, 1, 5, 6, "", 7, 1, ""))

            For Each queue As String In {"KITCHEN1", "BAR"}
                Dim pages = PrintedPdf.Tickets(queue)
                Assert.Equal(1, pages.Count)
                Assert.Contains("T5->T6", pages(0))
                ' The fixed label and the table change must both print, but no product name may
                ' appear.
                Assert.Contains("ย้ายรายการ", pages(0))
                Assert.Contains("S07 Somchai", pages(0))
                Assert.DoesNotContain("Rice", pages(0))
                Assert.DoesNotContain("Tea", pages(0))
            Next
            Assert.Equal({"1 Fried Rice 2.000 6 1 7 11", "3 Iced Tea 3.000 6 1 7 11"}, History(conn))
        End Using
    End Sub

    <Fact>
    Public Sub MovingOrdersOfAPrintedBillReprintsThemUnderTheReceiptHeaderAndFooter()
        Using conn = OpenShopWithSentOrders()
            ' NoPrintBillDetail marks the bill as printed. Header-footer types 25 and 26 give the
            ' slip's first and last lines, and function 10's reprint heading is set only so the
            ' test can check that it is left out.
            TestDatabase.Run(conn, "UPDATE OrderTransactionFront SET NoPrintBillDetail = 1;" &
                                   "INSERT INTO ReprintHeaderText (ShopID, FrontFunctionID, HeaderText) VALUES (1, 10, 'MOVE SLIP');" &
                                   "INSERT INTO ReceiptHeaderFooter (ShopID, HeaderFooterType, LineNo, TextInLine) VALUES (1, 25, 1, 'MOVED ORDERS'), (1, 26, 1, 'PLEASE SERVE');")
            Dim front As New POSPrintJobOrder.POSPrintJobOrder(New CDBUtil, conn)

            ' "3" moves only order 3. It prints on the bar, so the kitchen queue must stay empty.
            Assert.True(front.PrintChangeOrderFromPocketPC(100, 1, 5, 6, "3", 7, 1, ""))

            Dim bar = PrintedPdf.Tickets("BAR")
            Assert.Equal(1, bar.Count)
            Assert.Contains("MOVED ORDERS", bar(0))
            Assert.Contains("T5->T6", bar(0))
            Assert.Contains("3 Iced Tea", bar(0))
            Assert.Contains("PLEASE SERVE", bar(0))
            ' A receipt header takes the place of the reprint heading.
            Assert.DoesNotContain("MOVE SLIP", bar(0))
            Assert.Empty(PrintedPdf.Tickets("KITCHEN1"))
            Assert.Equal({"3 Iced Tea 3.000 6 1 7 10"}, History(conn))
        End Using
    End Sub

    <Fact>
    Public Sub EditSlipShowsTheChangeOfAmountAndTheNote()
        Using conn = OpenShopWithSentOrders()
            ' A fast-food counter's queue, and job-order format 2 printing the ordering computer.
            TestDatabase.Run(conn, "UPDATE ShopProperty SET ShopType = 2; UPDATE OrderTransactionFront SET QueueName = 'Q12';" &
                                   "INSERT INTO ProgramProperty (PropertyID, PropertyValue, PropertyTextValue) VALUES (2, 0, '0|0|0|0|1');" &
                                   "INSERT INTO ReprintHeaderText (ShopID, FrontFunctionID, HeaderText) VALUES (1, 12, 'EDITED');")
            ' Settings are loaded after property 2 is written, so the job-order format takes
            ' effect.
            TestDatabase.LoadFrontSettings(conn, 1)
            Dim front As New POSPrintJobOrder.POSPrintJobOrder(New CDBUtil, conn)

            ' The call returns nothing to assert, so only the printout and the History row are
            ' checked; the 2 and 3 passed here both appear in the edit line checked below.
            front.PrintEditOrder("1", 100, 1, 0, "", 7, "Somchai", 2, "", 3, "less salt", False, 1, 12, False)

            Dim kitchen = PrintedPdf.Tickets("KITCHEN1")
            Assert.Equal(1, kitchen.Count)
            Assert.Contains("EDITED", kitchen(0))
            Assert.Contains("Q12", kitchen(0))
            Assert.Contains("FRONT-1", kitchen(0))
            Assert.Contains("Fried Rice", kitchen(0))
            ' Spaces are removed before the check so it does not depend on how pdftotext -layout
            ' pads the words.
            Assert.Contains("จาก2เป็น3", kitchen(0).Replace(" ", ""))
            Assert.Contains("***less salt", kitchen(0))
            Assert.Empty(PrintedPdf.Tickets("BAR"))
            ' The edit is recorded with table 0, unlike the reprints, which use table 5.
            Assert.Equal({"1 Fried Rice 2.000 0 1 7 12"}, History(conn))
        End Using
    End Sub

    <Fact>
    Public Sub ReprintOfAnOrderThatDoesNotExistPrintsNothing()
        Using conn = OpenShopWithSentOrders()
            Dim front As New POSPrintJobOrder.POSPrintJobOrder(New CDBUtil, conn)

            ' This overload takes fewer arguments. "99" names no order, yet the call is still
            ' expected to return True, with nothing printed and no History row.
            Assert.True(front.RePrintJobOrderFromFront(100, 1, "99", 5, "T5", 2, "", False, 7, "S07", "Somchai", "Jaidee", New Date(2026, 12, 15), 1, 14, False, ""))

            Assert.Empty(PrintedPdf.Tickets("KITCHEN1"))
            Assert.Empty(PrintedPdf.Tickets("BAR"))
            Assert.Empty(History(conn))
        End Using
    End Sub

    <Fact>
    Public Sub SummaryPriceReprintPrintsTheCheckerAndCustomerSlips()
        Using conn = OpenShopWithSentOrders()
            ' Property 44 at 2 names the CHECKER queue and property 59 at 1 names KITCHEN2. The
            ' checker slip must show no item price such as 80.00, while the customer slip carries
            ' the 275.00 total.
            TestDatabase.Run(conn, "INSERT INTO ProgramProperty (PropertyID, PropertyValue, PropertyTextValue) VALUES (44, 2, 'CHECKER'), (59, 1, 'KITCHEN2');")
            TestDatabase.LoadFrontSettings(conn, 1)
            Dim front As New POSPrintJobOrder.POSPrintJobOrder(New CDBUtil, conn)

            Assert.True(front.RePrintOrderSummaryPrice(100, 1, "1, 2, 3", 5, "T5", 2, "", 7, "S07", "Somchai", "Jaidee", New Date(2026, 12, 15), 1, 0, False, 1, ""))

            Dim checker = PrintedPdf.Tickets("CHECKER").Single()
            Assert.Contains("Green Curry", checker)
            Assert.DoesNotContain("80.00", checker)
            Dim customer = PrintedPdf.Tickets("KITCHEN2").Single()
            Assert.Contains("O Iced Tea", customer)
            Assert.Contains("275.00", customer)
        End Using
    End Sub

End Class
