Imports System.Text.RegularExpressions
Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

''' <summary>
''' Each test builds a KDS shop, drives a front (computer 1) or the print manager (computer 9), and
''' reads the printed PDF text, the messages sent and the KDS tables.
''' </summary>
Public Class KDSTests

    ''' <summary>
    ''' The seeded shop as a KDS shop (HasCheckerSystem 3) with dine in's KDS settings (the values
    ''' of InsertKDSWhenAddOrder, IsPrintToPrinter, IsPrintSummaryToPrinter, SummaryPrinterID,
    ''' KDSPrintForm), extraSql run, and the computer's settings loaded.
    ''' </summary>
    Private Function OpenKDSShop(ByVal dineInSettings As String, ByVal computerID As Integer, Optional ByVal extraSql As String = "") As MySqlConnection
        ' 3 is the HasCheckerSystem value of a KDS shop, where the other test classes pass 0.
        Dim conn As MySqlConnection = TestDatabase.OpenShopWithOrders(3)
        ' dineInSettings is pasted in as the five values in column order: "0, 0, 2, '20', 0" means
        ' no feeding on add, no printed tickets, summary setting 2, summary printer 20 and print
        ' form 0.
        TestDatabase.Run(conn, "INSERT INTO KDSSaleModeProperty (ShopID, SaleMode, InsertKDSWhenAddOrder, IsPrintToPrinter, IsPrintSummaryToPrinter, SummaryPrinterID, KDSPrintForm)" &
                               " VALUES (1, 1, " & dineInSettings & ");" & extraSql)
        ' Loading after the inserts lets the computer given, 1 for a front or 9 for the print
        ' manager, see them.
        TestDatabase.LoadFrontSettings(conn, computerID)
        Return conn
    End Function

    ' What a front does when orders are added to sale 100 (all those not on the KDS yet for "").
    Private Sub AddOrders(ByVal front As POSPrintJobOrder.POSPrintJobOrder, ByVal orderIDs As String)
        Assert.True(front.SubmitOrderToKDSProcessAfterAddNewOrder(100, 1, orderIDs, 1, 5, 7, "S07", "Somchai", "Jaidee", New Date(2026, 12, 15), 1, False, ""))
    End Sub

    Private Function Text(ByVal conn As MySqlConnection, ByVal sql As String) As String
        ' Convert.ToString gives "" for DBNull or Nothing, so a NULL or missing value compares as
        ' an empty string.
        Return Convert.ToString(TestDatabase.Scalar(conn, sql))
    End Function

    <Fact>
    Public Sub SubmitMakesAKDSProcessPrintsItsSummaryAndRefreshesTheScreens()
        ' A free drink comes with the fried rice.
        Using conn = OpenKDSShop("0, 0, 2, '20', 0", 9, "INSERT INTO Products (ProductID, ProductName, ProductSetType) VALUES (4, 'Free Water', 10); INSERT INTO ProductPrinter (ProductID, PrinterID) VALUES (4, 20);" &
                                                      "INSERT INTO OrderDetailFront (OrderDetailID, TransactionID, ComputerID, ProductID, OrderLinkID) VALUES (5, 100, 1, 4, 1);")
            Dim submitter = TestDatabase.PrintManager(conn)
            PrintedPdf.ClearQueues()

            Dim messages = SentMessages.MessagesWhile(9301, Sub() Assert.True(submitter.SubmitAndPrintProduct(100, 1, 5, 7, New Date(2026, 12, 15), 1, "")))

            Assert.Equal({"RefreshKDS FromComputerID=1"}, messages)
            ' The screens of the orders' kitchen printers and the checker screen (0) refresh.
            Assert.Equal("1|10, 0, 20|0", Text(conn, "SELECT CONCAT_WS('|', FromComputerID, RefreshKDSIDList, RefreshType) FROM KDSRefreshData"))
            ' The orders on the KDS print no kitchen ticket, but the free drink does; the summary
            ' (IsPrintSummaryToPrinter 2) follows on its printer.
            Assert.Empty(PrintedPdf.Tickets("KITCHEN1"))
            Dim bar = PrintedPdf.Tickets("BAR")
            ' Two prints on BAR: first Free Water's own ticket, without the Iced Tea sharing that
            ' printer, then the summary of every order with table and sale mode.
            Assert.Equal(2, bar.Count)
            Assert.Contains("Free Water", bar(0))
            Assert.DoesNotContain("Iced Tea", bar(0))
            Assert.Contains("### Summary ###", bar(1))
            Assert.Contains("Dine In", bar(1))
            Assert.Contains("T5", bar(1))
            Assert.Contains("2 Fried Rice", bar(1))
            Assert.Contains("- No Chili", bar(1))
            Assert.Contains("1 Green Curry", bar(1))
            Assert.Contains("3 Iced Tea", bar(1))
            Assert.Equal(0L, TestDatabase.Scalar(conn, "SELECT COUNT(*) FROM PrinterDetailTemp"))
        End Using
    End Sub

    <Fact>
    Public Sub OrdersFedWhenAddedJoinTheOpenProcessAndSubmitPrintsThemOnlyOnTheKDS()
        ' Orders join the KDS as they are added (InsertKDSWhenAddOrder 1); tickets stay off
        ' printers, with summary setting 1 on printer 20.
        Using conn = OpenKDSShop("1, 0, 1, '20', 0", 1)
            Dim front As New POSPrintJobOrder.POSPrintJobOrder(New CDBUtil, conn)

            Dim messages = SentMessages.MessagesWhile(9301, Sub()
                                                                AddOrders(front, "1, 4")
                                                                AddOrders(front, "")
                                                            End Sub)

            Assert.Equal({"RefreshKDS FromComputerID=1", "RefreshKDS FromComputerID=1"}, messages)
            ' The summary of process 1 holds the orders of both adds.
            PrintedPdf.ClearQueues()
            ' Both adds fed process 1, so its summary on BAR holds the Fried Rice, its comment and
            ' the Iced Tea.
            Assert.True(front.KDS_RePrintOrderPrcessSummaryToPrinter(100, 1, 1, 1, ""))
            Dim summary = PrintedPdf.Tickets("BAR").Single()
            Assert.Contains("2 Fried Rice", summary)
            Assert.Contains("- No Chili", summary)
            Assert.Contains("3 Iced Tea", summary)

            PrintedPdf.ClearQueues()
            Assert.True(TestDatabase.PrintManager(conn).SubmitAndPrintProduct(100, 1, 5, 7, New Date(2026, 12, 15), 1, ""))

            Assert.Empty(PrintedPdf.Tickets("KITCHEN1"))
            Assert.Empty(PrintedPdf.Tickets("BAR"))
            ' One process row, ID 1, at AddDetailStatus 2 after the submit, where holding the bill
            ' in SaleModeSettingsDecideWhichKDSPrintsGoOut leaves 1.
            Assert.Equal("1 2", Text(conn, "SELECT GROUP_CONCAT(CONCAT_WS(' ', ProcessID, AddDetailStatus)) FROM KDS_OrderProcessFront"))
            Assert.Equal(0L, TestDatabase.Scalar(conn, "SELECT COUNT(*) FROM OrderDetailFront WHERE OrderPrintStatus = 0"))
        End Using
    End Sub

    <Fact>
    Public Sub QueueRefreshGivesItsRowAndTellsThePrintManagerAndTheQueueDisplay()
        Using conn = OpenKDSShop("0, 0, 0, NULL, 0", 1)
            Dim front As New POSPrintJobOrder.POSPrintJobOrder(New CDBUtil, conn)
            Dim refreshID As Integer
            Dim queueMessages As List(Of String) = Nothing

            ' The inner capture takes 9302 and the outer 9301, keeping the queue display's and the
            ' print manager's messages apart; the call returns the new refresh row's ID.
            Dim printManagerMessages = SentMessages.MessagesWhile(9301, Sub() queueMessages = SentMessages.MessagesWhile(9302, Sub() refreshID = front.InsertKDSRefreshDataForDisplayQueueAndSendMessage(100, 1, 1)))

            ' The ID matches the RefreshType 1 row the call added, and is not 0.
            Assert.Equal(CInt(TestDatabase.Scalar(conn, "SELECT KDSRefreshID FROM KDSRefreshData WHERE FromComputerID = 1 AND RefreshType = 1")), refreshID)
            Assert.NotEqual(0, refreshID)
            Assert.Equal({"RefreshKDS FromComputerID=1"}, printManagerMessages)
            Assert.Equal({"RefreshQueue FromComputerID=1"}, queueMessages)

            ' Program property 141 asks for the TELROMEX queue's message, which names the sale day and shop.
            TestDatabase.Run(conn, "INSERT INTO ProgramProperty (PropertyID, PropertyValue) VALUES (141, 1);")
            ' Property 141 arrives after the settings were loaded, so they are loaded again; only
            ' 9302 messages are captured this time.
            TestDatabase.LoadFrontSettings(conn, 1)
            queueMessages = SentMessages.MessagesWhile(9302, Sub() front.InsertKDSRefreshDataForDisplayQueueAndSendMessage(100, 1, 1))
            ' The TELROMEX message adds the sale day as yyyy-MM-dd and shop 1 to the sending
            ' computer.
            Assert.Equal({"RefreshQueueTELROMEX FromComputerID=1 SaleDate=2026-12-15 ShopID=1"}, queueMessages)
        End Using
    End Sub

    <Fact>
    Public Sub KDSTicketPrintsTheOrderWithItsTimesAndItsReprintIsMarked()
        Using conn = OpenKDSShop("0, 1, 0, NULL, 0", 1)
            Dim front As New POSPrintJobOrder.POSPrintJobOrder(New CDBUtil, conn)
            AddOrders(front, "")
            PrintedPdf.ClearQueues()
            ' Starting at "not set" lets the assertion below prove the calls clear resultText.
            Dim resultText As String = "not set"

            ' Print, then reprint, the same KDS ticket on printer 10, KITCHEN1.
            Assert.True(front.KDS_PrintOrderProcessToPrinter(100, 1, 1, 1, 10, 1, 1, resultText))
            Assert.True(front.KDS_RePrintOrderPrcessToPrinter(100, 1, 1, 1, 10, 1, 1, resultText))

            Assert.Equal("", resultText)
            Dim kitchen = PrintedPdf.Tickets("KITCHEN1")
            Assert.Equal(2, kitchen.Count)
            For Each ticket As String In kitchen
                Assert.Contains("Dine In", ticket)
                Assert.Contains("T5", ticket)
                ' IN is followed by an hh:mm time; OUT is only checked to be present.
                Assert.Matches("IN\s+\d\d:\d\d", ticket)
                Assert.Contains("OUT", ticket)
                Assert.Contains("2 Fried Rice", ticket)
                Assert.Contains("- No Chili", ticket)
                Assert.Contains("Somchai", ticket)
                ' The ticket holds the Fried Rice, its comment and the staff's name, but not the
                ' Green Curry of the same sale.
                Assert.DoesNotContain("Green Curry", ticket)
            Next
            Assert.DoesNotContain("Reprint", kitchen(0))
            ' The mark heads the reprint, above the ticket.
            Assert.Matches("^\s*Reprint Order \d\d:\d\d\s*\n\s*Dine In", kitchen(1))
        End Using
    End Sub

    <Fact>
    Public Sub KDSSummaryAddsUpTheProcessOnItsPrinterAndItsReprintIsMarked()
        ' An extra line of two Green Curry shows the summary adds amounts per product: 1 seeded +
        ' 2 = 3.
        Using conn = OpenKDSShop("0, 0, 1, '20', 0", 1, "INSERT INTO OrderDetailFront (OrderDetailID, TransactionID, ComputerID, ProductID, Amount) VALUES (5, 100, 1, 2, 2);")
            Dim front As New POSPrintJobOrder.POSPrintJobOrder(New CDBUtil, conn)
            AddOrders(front, "")
            PrintedPdf.ClearQueues()
            Dim resultText As String = "not set"

            Assert.True(front.KDS_PrintOrderProcessSummaryToPrinter(100, 1, 1, 1, resultText))
            Assert.True(front.KDS_RePrintOrderPrcessSummaryToPrinter(100, 1, 1, 1, resultText))

            ' Both prints go to BAR, summary printer 20, and none to KITCHEN1.
            Assert.Empty(PrintedPdf.Tickets("KITCHEN1"))
            Dim bar = PrintedPdf.Tickets("BAR")
            Assert.Equal(2, bar.Count)
            For Each summary As String In bar
                Assert.Contains("### Summary ###", summary)
                Assert.Contains("2 Fried Rice", summary)
                Assert.Contains("- No Chili", summary)
                Assert.Contains("3 Green Curry", summary)
                Assert.Contains("3 Iced Tea", summary)
            Next
            Assert.DoesNotContain("Reprint", bar(0))
            Assert.Matches("^\s*Reprint Order \d\d:\d\d\s*\n\s*### Summary ###", bar(1))
        End Using
    End Sub

    <Fact>
    Public Sub CompactKDSTicketPrintsTableAndOrdersAndItsReprintIsMarked()
        ' KDSPrintForm 1 gives the compact ticket: after the reprint mark comes the table on its
        ' own line, and no OUT time.
        Using conn = OpenKDSShop("0, 1, 0, NULL, 1", 1)
            Dim front As New POSPrintJobOrder.POSPrintJobOrder(New CDBUtil, conn)
            AddOrders(front, "")
            PrintedPdf.ClearQueues()

            Assert.True(front.KDS_RePrintOrderPrcessToPrinter(100, 1, 1, 1, 20, 3, 1, ""))

            Dim bar = PrintedPdf.Tickets("BAR")
            Assert.Single(bar)
            Assert.Matches("^\s*Reprint Order \d\d:\d\d\s*\n\s*T5\s*\n", bar(0))
            Assert.Contains("3 Iced Tea", bar(0))
            Assert.DoesNotContain("OUT", bar(0))
        End Using
    End Sub

    <Fact>
    Public Sub SaleModeSettingsDecideWhichKDSPrintsGoOut()
        ' Orders fed on add, summary setting 2 on printer 20, and computer 1 set not to print to
        ' the kitchen.
        Using conn = OpenKDSShop("1, 0, 2, '20', 0", 1, "UPDATE ComputerName SET PrintToKitchen = 0 WHERE ComputerID = 1;")
            Dim front As New POSPrintJobOrder.POSPrintJobOrder(New CDBUtil, conn)
            AddOrders(front, "")
            PrintedPdf.ClearQueues()

            ' IsPrintToPrinter 0 keeps tickets on the KDS, and a summary for the KDS (1) waits for 2.
            Assert.True(front.KDS_PrintOrderProcessToPrinter(100, 1, 1, 1, 10, 1, 1, ""))
            Assert.True(front.KDS_PrintOrderProcessSummaryToPrinter(100, 1, 1, 1, ""))
            Assert.Empty(PrintedPdf.Tickets("KITCHEN1"))
            Assert.Empty(PrintedPdf.Tickets("BAR"))

            ' Holding the bill prints the summary of the process still open and not printed, once.
            Assert.True(front.KDS_PrintOrderProcessSummaryToPrinterWhenHoldTransaction(100, 1, 1, ""))
            ' The hold prints the summary but leaves the process open at AddDetailStatus 1, unlike
            ' a submit, which sets 2.
            Assert.Equal("1", Text(conn, "SELECT AddDetailStatus FROM KDS_OrderProcessFront"))
            Assert.True(front.KDS_PrintOrderProcessSummaryToPrinterWhenHoldTransaction(100, 1, 1, ""))
            Dim bar = PrintedPdf.Tickets("BAR")
            Assert.Single(bar)
            Assert.Contains("### Summary ###", bar(0))
        End Using
    End Sub

    <Fact>
    Public Sub RedirectFinishesTheOpenProcessesOnItsPrinterUntilCleared()
        ' Tickets and summary both print (1, 1) but no summary printer is set; the redirect to
        ' printer 20 carries both.
        Using conn = OpenKDSShop("0, 1, 1, NULL, 0", 1)
            Dim front As New POSPrintJobOrder.POSPrintJobOrder(New CDBUtil, conn)
            AddOrders(front, "")
            PrintedPdf.ClearQueues()
            Dim resultText As String = "not set"

            ' Redirecting to printer 20 for staff 7 finishes the open process at once, printing
            ' there.
            Assert.True(front.KDS_SetKDSRedirectToPrinter(7, 20, resultText))

            Assert.Equal("", resultText)
            Assert.Empty(PrintedPdf.Tickets("KITCHEN1"))
            Dim bar = PrintedPdf.Tickets("BAR")
            ' Four prints on BAR: one ticket each for Fried Rice, Green Curry and Iced Tea, then
            ' the summary.
            Assert.Equal(4, bar.Count)
            Assert.Contains("2 Fried Rice", bar(0))
            Assert.Contains("1 Green Curry", bar(1))
            Assert.Contains("3 Iced Tea", bar(2))
            Assert.Contains("### Summary ###", bar(3))
            Assert.Equal("7", Text(conn, "SELECT ProcessFinishStaffID FROM KDS_OrderProcessFront WHERE ProcessFinishTime IS NOT NULL"))
            ' Every step-1 detail ends at KDSStatus 2 on printer 20, so DISTINCT leaves the single
            ' pair "2:20".
            Assert.Equal("2:20", Text(conn, "SELECT GROUP_CONCAT(DISTINCT CONCAT(KDSStatus, ':', PrinterID)) FROM KDS_OrderProcessDetailFront WHERE KDSStep = 1"))

            Dim redirect As POSTypeClass.Data_RedirectPrinterTo = Nothing
            ' The redirect reads back as printer 20 named Bar, set by staff code S07.
            Assert.True(front.KDS_IsKDSRedirectToPrinter(redirect))
            Assert.Equal(20, redirect.ToPrinterID)
            Assert.Equal("Bar", redirect.ToPrinterName)
            Assert.Equal("S07", redirect.StaffCode)

            Assert.True(front.KDS_ClearKDSRedirectToPrinter(7, resultText))
            ' Once cleared, no redirect is in force, yet the last one's printer, 20, is still
            ' returned.
            Assert.False(front.KDS_IsKDSRedirectToPrinter(redirect))
            Assert.Equal(20, front.KDS_GetLastKDSRedirectToPrinterID())
            ' History keeps both steps in HistoryID order: set (1) to printer 20, then cleared (0)
            ' naming 20.
            Assert.Equal("1:20,0:20", Text(conn, "SELECT GROUP_CONCAT(CONCAT(IsSetRedirect, ':', ToPrinterID) ORDER BY HistoryID) FROM PrinterTemperaryReDirectToHistory"))
        End Using
    End Sub

    <Fact>
    Public Sub SubmitWhileRedirectedFinishesTheNewProcessOnTheRedirectPrinter()
        Using conn = OpenKDSShop("0, 1, 1, NULL, 0", 9)
            Dim submitter = TestDatabase.PrintManager(conn)
            Assert.True(submitter.KDS_SetKDSRedirectToPrinter(7, 20, ""))
            PrintedPdf.ClearQueues()

            Assert.True(submitter.SubmitAndPrintProduct(100, 1, 5, 7, New Date(2026, 12, 15), 1, ""))

            Assert.Empty(PrintedPdf.Tickets("KITCHEN1"))
            ' Counting only tickets naming Dine In keeps the KDS tickets and summary of the new
            ' process, finished at once on BAR.
            Dim kdsTickets = PrintedPdf.Tickets("BAR").Where(Function(ticket) ticket.Contains("Dine In")).ToList()
            Assert.Equal(4, kdsTickets.Count)
            Assert.Contains("2 Fried Rice", kdsTickets(0))
            Assert.Contains("### Summary ###", kdsTickets(3))
            Assert.Equal(1L, TestDatabase.Scalar(conn, "SELECT COUNT(*) FROM KDS_OrderProcessFront WHERE ProcessFinishTime IS NOT NULL"))
        End Using
    End Sub

    <Fact>
    Public Sub FrontKeepsItsKDSSummaryInTheDatabaseForThePrintManager()
        ' Every computer keeps job orders in the database, so the front saves its KDS summary
        ' rather than printing it.
        Using conn = OpenKDSShop("0, 0, 2, '20', 0", 1, "UPDATE ComputerName SET JobOrderToDBFeature = 1;")
            PrintedPdf.ClearQueues()

            Dim messages = SentMessages.MessagesWhile(9301, Sub() Assert.True(TestDatabase.SubmitAsFront(conn)))

            Assert.Contains(messages, Function(message) message.EndsWith("Note=SubmitAndPrintProduct : Print KDS Summary"))
            ' Three rows wait and BAR stays empty until the print manager prints them as one
            ' summary.
            Assert.Equal(3L, TestDatabase.Scalar(conn, "SELECT COUNT(*) FROM KDS_PrintJobOrderDetailFront"))
            Assert.Empty(PrintedPdf.Tickets("BAR"))
            Assert.True(TestDatabase.PrintManager(conn).KDS_PrintJobOrderFromDBToPrinter(100, 1, ""))
            Dim summary = PrintedPdf.Tickets("BAR").Single()
            Assert.Contains("### Summary ###", summary)
            Assert.Contains("2 Fried Rice", summary)
            Assert.Contains("3 Iced Tea", summary)
        End Using
    End Sub

    <Fact>
    Public Sub PrintManagerLogsTheKDSJobsItPrintsWhenProperty87IsOne()
        Using conn = OpenKDSShop("0, 0, 2, '20', 0", 1, "UPDATE ComputerName SET JobOrderToDBFeature = 1; INSERT INTO ProgramProperty (PropertyID, PropertyValue, PropertyTextValue) VALUES (87, 1, '1');")
            Assert.True(TestDatabase.SubmitAsFront(conn))

            Assert.True(TestDatabase.PrintManager(conn).KDS_PrintJobOrderFromDBToPrinter(100, 1, ""))

            ' One log row, print number 1 on computer 9, with IsForKDS 1 setting it apart from the
            ' job-order log DBModeTests checks.
            Assert.Equal("1:9", Text(conn, "SELECT GROUP_CONCAT(PrintNo, ':', PrintComputerID ORDER BY PrintNo) FROM PrintJobOrderRecordLog WHERE TransactionID = 100 AND ComputerID = 1 AND IsForKDS = 1"))
        End Using
    End Sub

End Class
