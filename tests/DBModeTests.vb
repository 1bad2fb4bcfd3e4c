Imports FrontUtil
Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

''' <summary>
''' Job orders kept in the database: a front in DB mode saves them, the print manager and the web
''' service print or hand them out.
''' </summary>
Public Class DBModeTests

    ' The seeded shop with its computers set to keep job orders in the database, as the front
    ' (computer 1) loads it.
    Private Function OpenShopInDBMode() As MySqlConnection
        Return TestDatabase.OpenShopWithOrders(0, "UPDATE ComputerName SET JobOrderToDBFeature = 1;")
    End Function

    ' Each saved ticket: "PrintNo PrinterName: its left texts", runs of spaces made one as in the
    ' printed PDF's text.
    Private Function SavedTickets(ByVal conn As MySqlConnection) As String()
        ' Grouping on PrintNo and PrinterName gives one string a ticket, with its lines joined by
        ' '|' in LineNo order and ticket 1 first, so a test can match a whole line by the pipes on
        ' both sides.
        Return (New CDBUtil).List("SELECT CONCAT(PrintNo, ' ', PrinterName, ': ', GROUP_CONCAT(LeftText ORDER BY LineNo SEPARATOR '|')) AS Ticket" &
                                  " FROM PrintJobOrderLineDetail GROUP BY PrintNo, PrinterName ORDER BY PrintNo", conn).Rows.Cast(Of DataRow).Select(Function(row) OneSpace(CStr(row("Ticket")))).ToArray()
    End Function

    Private Function OneSpace(ByVal value As String) As String
        ' Only spaces are merged: "2   Fried Rice" becomes "2 Fried Rice", while tabs and line
        ' breaks stay as they are.
        Return Text.RegularExpressions.Regex.Replace(value, " +", " ")
    End Function

    <Fact>
    Public Sub FrontInDBModeSavesTheTicketsPrintsNothingAndTellsThePrintManager()
        Using conn = OpenShopInDBMode()
            ' The name holds non-Latin text, a comma, parentheses and a quote (doubled in the SQL,
            ' so stored once), and it must come through the saved ticket unchanged.
            TestDatabase.Run(conn, "UPDATE Products SET ProductName = 'ข้าวผัด, ''Hot'' (L)' WHERE ProductID = 1;")
            PrintedPdf.ClearQueues()

            ' Only what SentMessages records under 9301 while the submit runs is kept, so the last
            ' assertion sees this submit's notice alone.
            Dim messages = SentMessages.MessagesWhile(9301, Sub() Assert.True(TestDatabase.SubmitAsFront(conn)))

            Assert.Empty(PrintedPdf.Tickets("KITCHEN1"))
            Assert.Empty(PrintedPdf.Tickets("BAR"))
            Dim tickets = SavedTickets(conn)
            Assert.Equal(2, tickets.Length)
            Assert.StartsWith("1 KITCHEN1: ", tickets(0))
            ' The pipes on both sides prove that the amount and name fill a whole line that is
            ' neither first nor last on the kitchen ticket, with the quote not doubled.
            Assert.Contains("|2 ข้าวผัด, 'Hot' (L)|", tickets(0))
            Assert.Contains("No Chili", tickets(0))
            Assert.StartsWith("2 BAR: ", tickets(1))
            Assert.Contains("3 Iced Tea", tickets(1))
            Assert.Equal("1:1,1:2,2:3", TestDatabase.Scalar(conn, "SELECT GROUP_CONCAT(PrintNo, ':', OrderDetailID ORDER BY PrintNo, OrderDetailID) FROM PrintJobOrderDetail" &
                                                                  " WHERE PrintStatus = 1 AND OrderFromComputerID = 1 AND SaleDate = '2026-12-15'"))
            ' No order line is left at status 0, so the next submit saves only new lines, as
            ' PrintNumbersGoOnAfterTheTicketsPrinted shows.
            Assert.Equal(0L, TestDatabase.Scalar(conn, "SELECT COUNT(*) FROM OrderDetailFront WHERE OrderPrintStatus = 0"))
            ' Exactly one notice goes out, naming the sale, its computer twice, the staff, the
            ' table and the PrintJobOrder note.
            Assert.Equal({"TransactionID=100;ComputerID=1;FromComputerID=1;StaffID=7;TableID=5;Note=PrintJobOrder"}, messages.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub PrintManagerPrintsTheWaitingTicketsOnceAndMovesThemToTheRealTable()
        Using conn = OpenShopInDBMode()
            Assert.True(TestDatabase.SubmitAsFront(conn))
            Dim printManagerInstance = TestDatabase.PrintManager(conn)
            Dim transIDs() As Integer = Nothing
            Dim comIDs() As Integer = Nothing
            ' transIDs and comIDs start as Nothing and come back filled by reference as parallel
            ' arrays: sale 100 on computer 1.
            Assert.True(printManagerInstance.GetTransactionInPrintJobOrderDB(1, New Date(2026, 12, 15), transIDs, comIDs, ""))
            Assert.Equal({100}, transIDs)
            Assert.Equal({1}, comIDs)
            ' Two tickets wait under "1" and none under "2".
            Assert.Equal(2, printManagerInstance.GetNoOfPrintNoInPrintJobOrder("1"))
            Assert.Equal(0, printManagerInstance.GetNoOfPrintNoInPrintJobOrder("2"))
            PrintedPdf.ClearQueues()

            Assert.True(printManagerInstance.PrintJobOrderFromDBToPrinter("1", ""))

            Dim kitchen = PrintedPdf.Tickets("KITCHEN1")
            Assert.Equal(1, kitchen.Count)
            Assert.Contains("T5", kitchen(0))
            Assert.Contains("S07 Somchai", kitchen(0))
            Assert.Contains("2 Fried Rice", kitchen(0))
            Assert.Contains("No Chili", kitchen(0))
            Dim bar = PrintedPdf.Tickets("BAR")
            Assert.Equal(1, bar.Count)
            Assert.Contains("3 Iced Tea", bar(0))
            ' Adding the two counts checks that both waiting tables are empty in one assertion.
            Assert.Equal(0L, TestDatabase.Scalar(conn, "SELECT COUNT(*) FROM PrintJobOrderLineDetail") + TestDatabase.Scalar(conn, "SELECT COUNT(*) FROM PrintJobOrderDetail"))
            ' Each item is PrintNo:OrderDetailID:PrintStatus:PrintComputerID, and only rows with a
            ' print time are read: all three lines moved with status 2 and computer 9, the print
            ' manager's computer in these tests.
            Assert.Equal("1:1:2:9,1:2:2:9,2:3:2:9", TestDatabase.Scalar(conn, "SELECT GROUP_CONCAT(PrintNo, ':', OrderDetailID, ':', PrintStatus, ':', PrintComputerID ORDER BY PrintNo, OrderDetailID)" &
                                                                              " FROM PrintJobOrderDetailReal WHERE PrintDateTime IS NOT NULL"))
            Assert.Equal(0, printManagerInstance.GetNoOfPrintNoInPrintJobOrder("1"))

            PrintedPdf.ClearQueues()
            ' A second run finds nothing waiting and still returns True, so no ticket prints
            ' twice.
            Assert.True(printManagerInstance.PrintJobOrderFromDBToPrinter("1", ""))
            Assert.Empty(PrintedPdf.Tickets("KITCHEN1"))
            Assert.Empty(PrintedPdf.Tickets("BAR"))
        End Using
    End Sub

    <Fact>
    Public Sub WebServiceHandsOutTheWaitingTicketsPrintsOneOnANamedPrinterAndMarksTheOtherDone()
        ' A web-service instance keeps the job orders in the database whatever the computer's setting.
        Using conn = TestDatabase.OpenShopWithOrders(0)
            Dim webService As New POSPrintJobOrder.POSPrintJobOrder(New CDBUtil, conn, True)
            Assert.True(webService.SubmitAndPrintProduct(100, 1, 5, 7, "S07", "Somchai", "Jaidee", New Date(2026, 12, 15), 1, False, ""))
            Dim slips() As List(Of POSTypeClass.PrintDataListToPrinter_Data) = Nothing
            Dim groupOfPrintNo As String = Nothing
            PrintedPdf.ClearQueues()

            ' slips comes back with one list of lines a print number, and groupOfPrintNo lists
            ' those numbers joined by ", ".
            Assert.True(webService.WebService_GetOrderSummaryPriceListFromDB(100, 1, 1, slips, groupOfPrintNo, ""))

            Assert.Equal("1, 2", groupOfPrintNo)
            Assert.Equal(2, slips.Length)
            Assert.Contains(slips(0), Function(line) OneSpace(line.LeftText).Contains("2 Fried Rice"))
            Assert.Contains(slips(0), Function(line) OneSpace(line.LeftText).Contains("No Chili"))
            Assert.Contains(slips(1), Function(line) OneSpace(line.LeftText).Contains("3 Iced Tea"))
            Assert.Empty(PrintedPdf.Tickets("KITCHEN1"))
            Assert.Empty(PrintedPdf.Tickets("BAR"))

            ' Ticket 1 prints on KITCHEN2, the printer named in the call, not the KITCHEN1 it was
            ' saved for.
            Assert.True(webService.WebService_PrintJobOrderToPrinterName(100, 1, 1, "1", "KITCHEN2", ""))
            ' Ticket 2 is only marked finished and moved, so the BAR queue stays empty below.
            Assert.True(webService.WebService_MoveFinishJobOrderToRealTable(100, 1, 1, "2", ""))

            Dim kitchen2 = PrintedPdf.Tickets("KITCHEN2")
            Assert.Equal(1, kitchen2.Count)
            Assert.Contains("2 Fried Rice", kitchen2(0))
            Assert.Empty(PrintedPdf.Tickets("KITCHEN1"))
            Assert.Empty(PrintedPdf.Tickets("BAR"))
            Assert.Equal(0L, TestDatabase.Scalar(conn, "SELECT COUNT(*) FROM PrintJobOrderLineDetail"))
            ' DISTINCT folds a ticket's lines into one PrintNo:PrintStatus:printed triple: both
            ' tickets end at status 2, but only ticket 1, which was printed, has a PrintDateTime
            ' (1 against 0).
            Assert.Equal("1:2:1,2:2:0", TestDatabase.Scalar(conn, "SELECT GROUP_CONCAT(DISTINCT PrintNo, ':', PrintStatus, ':', PrintDateTime IS NOT NULL ORDER BY PrintNo) FROM PrintJobOrderDetailReal"))
        End Using
    End Sub

    <Fact>
    Public Sub PrintNumbersGoOnAfterTheTicketsPrinted()
        Using conn = OpenShopInDBMode()
            Assert.True(TestDatabase.SubmitAsFront(conn))
            ' This overload takes the sale and computer and prints tickets 1 and 2, moving them
            ' out of the waiting table before the new line is added.
            Assert.True(TestDatabase.PrintManager(conn).PrintJobOrderFromDBToPrinter(100, 1, ""))
            TestDatabase.Run(conn, "INSERT INTO OrderDetailFront (OrderDetailID, TransactionID, ComputerID, ProductID, Amount) VALUES (5, 100, 1, 2, 1);")
            TestDatabase.LoadFrontSettings(conn, 1)

            Assert.True(TestDatabase.SubmitAsFront(conn))

            ' Single proves only the new line is saved, and its print number is 3: numbering goes
            ' on past tickets no longer in the waiting table.
            Assert.StartsWith("3 KITCHEN1: ", SavedTickets(conn).Single())
            Assert.Equal("3:5", TestDatabase.Scalar(conn, "SELECT CONCAT(PrintNo, ':', OrderDetailID) FROM PrintJobOrderDetail"))
        End Using
    End Sub

    <Fact>
    Public Sub PrintManagerPrintsOnlyTheTicketsOfTheGivenPrinter()
        Using conn = OpenShopInDBMode()
            Assert.True(TestDatabase.SubmitAsFront(conn))
            Dim printManagerInstance = TestDatabase.PrintManager(conn)
            PrintedPdf.ClearQueues()

            ' 20 is BAR's printer ID, so only ticket 2 prints and the kitchen ticket stays
            ' waiting.
            Assert.True(printManagerInstance.PrintJobOrderFromDBToPrinter(100, 1, 20, ""))

            Assert.Empty(PrintedPdf.Tickets("KITCHEN1"))
            Assert.Contains("3 Iced Tea", PrintedPdf.Tickets("BAR").Single())
            ' Substring(0, 10) is exactly "1 KITCHEN1" (a digit, a space and eight letters),
            ' showing ticket 1 is still saved and alone.
            Assert.Equal({"1 KITCHEN1"}, SavedTickets(conn).Select(Function(ticket) ticket.Substring(0, 10)).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub PrintManagerLogsEveryTicketItHandledWhenProperty87IsOne()
        Using conn = OpenShopInDBMode()
            TestDatabase.Run(conn, "INSERT INTO ProgramProperty (PropertyID, PropertyValue, PropertyTextValue) VALUES (87, 1, '1');")
            Assert.True(TestDatabase.SubmitAsFront(conn))

            Assert.True(TestDatabase.PrintManager(conn).PrintJobOrderFromDBToPrinter(100, 1, ""))

            ' One log row a ticket, print numbers 1 and 2 on computer 9, with IsForKDS 0 setting
            ' them apart from the KDS jobs KDSTests logs with 1.
            Assert.Equal("1:9,2:9", TestDatabase.Scalar(conn, "SELECT GROUP_CONCAT(PrintNo, ':', PrintComputerID ORDER BY PrintNo) FROM PrintJobOrderRecordLog WHERE TransactionID = 100 AND ComputerID = 1 AND IsForKDS = 0"))
        End Using
    End Sub

End Class
