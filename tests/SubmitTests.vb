Imports FrontUtil
Imports POSMySQL.POSControl

Public Class SubmitTests

    <Fact>
    Public Sub SubmitPrintsOneTicketPerPrinterAndMarksTheOrdersSent()
        ' Checker system off (argument 0): orders 1 and 2 print on printer 10 (KITCHEN1), order 3
        ' on printer 20 (BAR), and order 4 (No Chili) links to order 1 with no printer of its own.
        Using conn = TestDatabase.OpenShopWithOrders(0)
            ' The curry goes to seat 2, and a timed (spa) order to place 2 of a room for two.
            TestDatabase.Run(conn, "INSERT INTO TableSeat (SeatID, SeatName, SeatPrintName) VALUES (1, '2', 'Window'); UPDATE OrderDetailFront SET SeatNo = '2' WHERE OrderDetailID = 2;" &
                                   "INSERT INTO Room (RoomID, RoomName, RoomCapacity) VALUES (1, 'Lotus', 2); INSERT INTO Products (ProductID, ProductName, DurationTime) VALUES (4, 'Foot Massage', 60);" &
                                   "INSERT INTO ProductPrinter (ProductID, PrinterID) VALUES (4, 10);" &
                                   "INSERT INTO OrderDetailFront (OrderDetailID, TransactionID, ComputerID, ProductID, RoomID, SubRoomNumber) VALUES (5, 100, 1, 4, 1, 2);")
            PrintedPdf.ClearQueues()
            ' Starts as a non-empty value so the check further down shows that the submit wrote an
            ' empty string back through the ByRef argument.
            Dim resultText As String = "not set"

            Assert.True(TestDatabase.SubmitAsFront(conn, resultText))

            Dim kitchen = PrintedPdf.Tickets("KITCHEN1")
            ' A single kitchen ticket must hold every order for printer 10, including the timed
            ' massage added above.
            Assert.Equal(1, kitchen.Count)
            Assert.Contains("T5", kitchen(0))
            Assert.Contains("S07 Somchai", kitchen(0))
            Assert.Contains("2 Fried Rice", kitchen(0))
            ' Seat 2's print name, Window, is expected in parentheses after the product name.
            Assert.Contains("1 Green Curry(Window)", kitchen(0))
            ' No Chili has no ProductPrinter row, yet it must appear on the kitchen ticket because
            ' order 4 has OrderLinkID 1 (the Fried Rice).
            Assert.Contains("No Chili", kitchen(0))
            Assert.Contains("Foot Massage", kitchen(0))
            ' The room name and the order's SubRoomNumber are expected joined by a hyphen: Lotus
            ' and 2 give Lotus-2.
            Assert.Contains("Lotus-2", kitchen(0))
            Assert.DoesNotContain("Iced Tea", kitchen(0))
            Dim bar = PrintedPdf.Tickets("BAR")
            Assert.Equal(1, bar.Count)
            Assert.Contains("3 Iced Tea", bar(0))
            Assert.Equal("", resultText)
            ' After the submit, every order must be printed, have a submit time and belong to
            ' staff 7; a count of 0 proves that no row was missed.
            Assert.Equal(0L, TestDatabase.Scalar(conn, "SELECT COUNT(*) FROM OrderDetailFront WHERE OrderPrintStatus = 0 OR SubmitOrderDateTime IS NULL OR OrderStaffID <> 7"))
            Assert.Equal(0L, TestDatabase.Scalar(conn, "SELECT COUNT(*) FROM PrinterDetailTemp"))

            ' A second submit of the same transaction must print nothing, because its orders are
            ' already marked sent.
            PrintedPdf.ClearQueues()
            Assert.True(TestDatabase.SubmitAsFront(conn, resultText))
            Assert.Empty(PrintedPdf.Tickets("KITCHEN1"))
            Assert.Empty(PrintedPdf.Tickets("BAR"))
        End Using
    End Sub

    <Fact>
    Public Sub PrintManagerLeavesOffOrdersOfAPrinterNotInUse()
        Using conn = TestDatabase.OpenShopWithOrders(0)
            ' Printer 20 (BAR) is turned off, and order 2's sale mode is set to 0 so the check at
            ' the end can see it rewritten.
            TestDatabase.Run(conn, "UPDATE Printers SET PrinterStatus = 0 WHERE PrinterID = 20; UPDATE OrderDetailFront SET SaleMode = 0 WHERE OrderDetailID = 2;")
            Dim printManager = TestDatabase.PrintManager(conn)
            PrintedPdf.ClearQueues()

            Assert.True(printManager.SubmitAndPrintProduct(100, 1, 5, 7, New Date(2026, 12, 15), 1, ""))

            Dim kitchen = PrintedPdf.Tickets("KITCHEN1")
            Assert.Equal(1, kitchen.Count)
            Assert.Contains("Green Curry", kitchen(0))
            Assert.Contains("S07 Somchai", kitchen(0))
            ' The Iced Tea's only printer is off, so no BAR ticket is expected.
            Assert.Empty(PrintedPdf.Tickets("BAR"))
            ' The print manager's submit turns sale mode 0 into dine in on the transaction's own computer.
            Assert.Equal(1, CInt(TestDatabase.Scalar(conn, "SELECT SaleMode FROM OrderDetailFront WHERE OrderDetailID = 2")))
        End Using
    End Sub

    <Fact>
    Public Sub UnderProperty10OrdersAndSummaryPrintOnThePrinterOfTheTablesZone()
        ' Property 10 is on, and the table is in zone 3, where PrinterZone sends printer 10's work
        ' to printer 15 (KITCHEN2). The zone 4 row doesn't match the table, so BAR keeps its own
        ' ticket.
        Using conn = TestDatabase.OpenShopWithOrders(0, "INSERT INTO ProgramProperty (PropertyID, PropertyValue, PropertyTextValue) VALUES (10, 1, NULL), (44, 2, '10');" &
                                                        "INSERT INTO Printers (PrinterID, PrinterName, PrinterDeviceName) VALUES (15, 'Kitchen 2', 'KITCHEN2');" &
                                                        "UPDATE TableNo SET ZoneID = 3; INSERT INTO PrinterZone (PrinterID, ZoneID, ZonePrinterID) VALUES (10, 3, 15), (20, 4, 15);")
            PrintedPdf.ClearQueues()

            Assert.True(TestDatabase.SubmitAsFront(conn))

            Assert.Empty(PrintedPdf.Tickets("KITCHEN1"))
            Dim kitchen2 = PrintedPdf.Tickets("KITCHEN2")
            ' Two tickets are expected on KITCHEN2, the summary ("Order No. 1") first and the
            ' orders second.
            Assert.Equal(2, kitchen2.Count)
            Assert.Contains("Order No. 1", kitchen2(0))
            Assert.Contains("2 Fried Rice", kitchen2(1))
            Assert.DoesNotContain("Iced Tea", kitchen2(1))
            Assert.Contains("3 Iced Tea", PrintedPdf.Tickets("BAR").Single())
        End Using
    End Sub

    <Fact>
    Public Sub PrintManagerMadeFromItsConfigFilePrintsTheCopyOnItsOwnPrinterWhenTheShopSaysZero()
        Using conn = TestDatabase.OpenShopWithOrders(0)
            ' Copy printer 0 means the kitchen copy goes to computer 9's own printer, COPY.
            TestDatabase.Run(conn, "UPDATE ShopProperty SET PrinterForPrintToKitchenCopy = 0; UPDATE ComputerName SET PrinterName = 'COPY' WHERE ComputerID = 9;")
            ' A print manager's own process, where no shop's settings are loaded yet.
            clsUtilData.POSShopID = 0
            ' Built directly from the config file, without LoadFrontSettings, so the instance must
            ' read the shop's settings itself.
            Dim printManager As New POSPrintJobOrder.POSPrintJobOrder(New CDBUtil, conn, TestDatabase.CopyOfExampleConfig(), 9, 1)
            PrintedPdf.ClearQueues()

            Assert.True(printManager.SubmitAndPrintProduct(100, 1, 5, 7, New Date(2026, 12, 15), 1, ""))

            Assert.Contains("2 Fried Rice", PrintedPdf.Tickets("KITCHEN1").Single())
            Dim copies = PrintedPdf.Tickets("COPY")
            ' One copy per kitchen ticket, in the same order: KITCHEN1's first, then BAR's.
            Assert.Equal(2, copies.Count)
            Assert.Contains("<COPY>", copies(0))
            Assert.Contains("2 Fried Rice", copies(0))
            Assert.Contains("3 Iced Tea", copies(1))
        End Using
    End Sub

    <Fact>
    Public Sub CheckerSystemNumbersTheOrdersSent()
        ' Argument 1 turns the shop's checker system on.
        Using conn = TestDatabase.OpenShopWithOrders(1)
            ' Another transaction of the same shop and sale date already holds number 41, so the
            ' new orders must continue from 42.
            TestDatabase.Run(conn, "INSERT INTO OrderProcessDetailFront (TransactionID, ComputerID, OrderDetailID, ShopID, SaleDate, ProcessOrderNo) VALUES (99, 1, 1, 1, '2026-12-15', 41);")
            PrintedPdf.ClearQueues()

            Assert.True(TestDatabase.SubmitAsFront(conn))

            Dim kitchen = PrintedPdf.Tickets("KITCHEN1").Single()
            ' Numbers run across printers in order-detail order: Fried Rice 42, Green Curry 43,
            ' Iced Tea 44.
            Assert.Matches("# 42\s+2 Fried Rice", kitchen)
            Assert.Matches("# 43\s+1 Green Curry", kitchen)
            Assert.Matches("# 44\s+3 Iced Tea", PrintedPdf.Tickets("BAR").Single())
        End Using
    End Sub

End Class
