Imports System.Windows.Forms
Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

''' <summary>
''' The parts of a submit that settings turn on: its dialogs, summary-price slips, order book,
''' stock, print numbers, deposit details and bill reference.
''' </summary>
Public Class SubmitSettingsTests

    ''' <summary>
    ''' Answers the dialog of type TForm the way a user would, once it is open: a timer of the
    ''' dialog's own message loop finds it and runs answer on it.
    ''' </summary>
    Private Function AnswerDialog(Of TForm As Form)(ByVal answer As Action(Of TForm)) As Timer
        ' A Windows Forms Timer ticks on the message loop of the thread that created it. A modal
        ' ShowDialog pumps that loop, so the tick runs while the submit is blocked inside the
        ' dialog.
        Dim dialogTimer As New Timer With {.Interval = 100}
        AddHandler dialogTimer.Tick, Sub()
                                         Dim dialog As TForm = Application.OpenForms.OfType(Of TForm)().FirstOrDefault()
                                         ' Ticks before the dialog exists or is shown are skipped,
                                         ' so answer never runs on a form that is still loading.
                                         If dialog Is Nothing OrElse Not dialog.Visible Then Exit Sub
                                         ' The timer stops before answering, so a later dialog of
                                         ' the same type, such as one opened by answer, is not
                                         ' answered a second time.
                                         dialogTimer.Stop()
                                         answer(dialog)
                                     End Sub
        dialogTimer.Start()
        Return dialogTimer
    End Function

    <Fact>
    Public Sub StaffAndOrderBookDialogGoesOnTheTicketAndCancelStopsTheSubmit()
        ' Mode 1 of InsertStaffWhenSubmitOrder, plus RecordInOrderBook on computer 1, is expected
        ' to open the submit-detail dialog; staff 8 is the code typed into it.
        Using conn = TestDatabase.OpenShopWithOrders(0, "UPDATE ShopProperty SET InsertStaffWhenSubmitOrder = 1; UPDATE ComputerName SET RecordInOrderBook = 1 WHERE ComputerID = 1;" &
                                                        "INSERT INTO Staffs (StaffID, StaffCode, StaffFirstName) VALUES (8, 'S08', 'Malee');")
            PrintedPdf.ClearQueues()

            ' The answer is armed before the submit because SubmitAsFront does not return until
            ' the dialog closes.
            AnswerDialog(Of POSPrintJobOrder.frmInsertSubmitOrderDetail)(Sub(dialog) dialog.xcmdCancel.PerformClick())
            Assert.False(TestDatabase.SubmitAsFront(conn))
            ' After the cancel, all four orders are still at print status 0, so nothing was sent.
            Assert.Equal(4L, TestDatabase.Scalar(conn, "SELECT COUNT(*) FROM OrderDetailFront WHERE OrderPrintStatus = 0"))

            AnswerDialog(Of POSPrintJobOrder.frmInsertSubmitOrderDetail)(Sub(dialog)
                                                                            dialog.txtStaffCode.Text = "S08"
                                                                            dialog.txtBookNumber.Text = "B1"
                                                                            dialog.txtNumber.Text = "3"
                                                                            dialog.xcmdOk.PerformClick()
                                                                        End Sub)
            Assert.True(TestDatabase.SubmitAsFront(conn))

            Dim kitchen = PrintedPdf.Tickets("KITCHEN1").Single()
            Assert.Contains("S08 Malee", kitchen)
            Assert.Contains("B1 / 3", kitchen)
            ' The staff typed in, ID 8, is expected on the orders instead of the original staff.
            Assert.Equal(8, CInt(TestDatabase.Scalar(conn, "SELECT MIN(OrderStaffID) FROM OrderDetailFront")))
            ' All four orders are recorded under book B1, number 3.
            Assert.Equal(4L, TestDatabase.Scalar(conn, "SELECT COUNT(*) FROM OrderBookRecord WHERE OrderBookNo = 'B1' AND OrderNumber = 3"))
        End Using
    End Sub

    <Fact>
    Public Sub StaffCodeAndPasswordTypedTogetherLetTheStaffOrder()
        ' Mode 2 checks a password. It is stored as uppercase hex SHA1, and role 3 has POS_System
        ' in shop 1, which allows the login.
        Using conn = TestDatabase.OpenShopWithOrders(0, "UPDATE ShopProperty SET InsertStaffWhenSubmitOrder = 2;" &
                                                        "INSERT INTO Staffs (StaffID, StaffCode, StaffFirstName, StaffRoleID, StaffPassword) VALUES (8, 'S08', 'Malee', 3, UPPER(SHA1('1234')));" &
                                                        "INSERT INTO StaffRolePermission (StaffRoleID, PermissionName) VALUES (3, 'POS_System'); INSERT INTO StaffRoleShop (StaffRoleID, ShopID) VALUES (3, 1);")
            PrintedPdf.ClearQueues()

            AnswerDialog(Of POSPrintJobOrder.frmInsertSubmitOrderDetail)(Sub(dialog)
                                                                            ' Were the login refused, its message would be closed and the
                                                                            ' dialog cancelled.
                                                                            Dim refused As New Timer With {.Interval = 3000}
                                                                            ' This fires only if clicking OK is still blocked
                                                                            ' after 3 seconds. It closes the most recently
                                                                            ' opened form and cancels, so the submit returns
                                                                            ' False rather than hanging.
                                                                            AddHandler refused.Tick, Sub()
                                                                                                         refused.Stop()
                                                                                                         Application.OpenForms.OfType(Of Form)().Last().Close()
                                                                                                         dialog.xcmdCancel.PerformClick()
                                                                                                     End Sub
                                                                            refused.Start()
                                                                            ' Staff code and password are typed into one box,
                                                                            ' separated by "^".
                                                                            dialog.txtStaffCode.Text = "S08^1234"
                                                                            dialog.xcmdOk.PerformClick()
                                                                            ' Reached once clicking OK returns, so the refusal
                                                                            ' timer cannot close an unrelated form later.
                                                                            refused.Stop()
                                                                        End Sub)
            Assert.True(TestDatabase.SubmitAsFront(conn))

            Assert.Contains("S08 Malee", PrintedPdf.Tickets("KITCHEN1").Single())
        End Using
    End Sub

    <Fact>
    Public Sub ChosenPrinterAndStaffOfTheWorkingSessionAreWhereAndWhoTheOrdersPrint()
        ' Mode 3 picks staff from the day's working session. Product 1 gets printer ID -99, and
        ' the test expects the submit to ask for a printer for it.
        Using conn = TestDatabase.OpenShopWithOrders(0, "UPDATE ShopProperty SET InsertStaffWhenSubmitOrder = 3; UPDATE ProductPrinter SET PrinterID = -99 WHERE ProductID = 1;" &
                                                        "INSERT INTO Staffs (StaffID, StaffCode, StaffFirstName) VALUES (8, 'S08', 'Malee');" &
                                                        "INSERT INTO StaffWorkingSession (ShopID, SaleDate, StaffID) VALUES (1, '2026-12-15', 8);")
            PrintedPdf.ClearQueues()

            AnswerDialog(Of POSPrintJobOrder.frmSelectStaffFromWorkingSession)(Sub(dialog)
                                                                                  dialog.lvwStaff.Items(0).Selected = True
                                                                                  dialog.cmdOK.PerformClick()
                                                                                  ' The printer dialog is answered from inside the
                                                                                  ' staff answer, because that dialog only appears
                                                                                  ' after the staff choice.
                                                                                  AnswerDialog(Of POSPrintJobOrder.frmSelectPrinter)(Sub(printerDialog) printerDialog.cmdPrinterName2.PerformClick())
                                                                              End Sub)
            Assert.True(TestDatabase.SubmitAsFront(conn))

            Dim bar = PrintedPdf.Tickets("BAR").Single()
            Assert.Contains("2 Fried Rice", bar)
            Assert.Contains("3 Iced Tea", bar)
            Assert.Contains("S08 Malee", bar)
            ' The kitchen still prints one ticket for its other products, but Fried Rice has moved
            ' to the bar.
            Assert.DoesNotContain("Fried Rice", PrintedPdf.Tickets("KITCHEN1").Single())
        End Using
    End Sub

    <Fact>
    Public Sub CheckerAndCustomerSummarySlipsListTheItemsAndTotals()
        ' Order 2 gets a discount of 10, so the customer slip should show 275.00 before the
        ' discount and 265.00 after it; footer type 7 adds the closing line.
        Using conn = TestDatabase.OpenShopWithOrders(0, "INSERT INTO ProgramProperty (PropertyID, PropertyValue, PropertyTextValue) VALUES (44, 2, 'CHECKER'), (59, 1, 'KITCHEN2');" &
                                                        "UPDATE OrderDetailFront SET Discount = 10 WHERE OrderDetailID = 2;" &
                                                        "INSERT INTO ReceiptHeaderFooter (ShopID, HeaderFooterType, LineNo, TextInLine) VALUES (1, 7, 1, 'Thank you');")
            PrintedPdf.ClearQueues()

            Assert.True(TestDatabase.SubmitAsFront(conn))

            Dim checker = PrintedPdf.Tickets("CHECKER").Single()
            Assert.Contains("Fried Rice", checker)
            Assert.Contains("Iced Tea", checker)
            Assert.Contains("Order No. 1", checker)
            Assert.DoesNotContain("80.00", checker)
            Dim customer = PrintedPdf.Tickets("KITCHEN2").Single()
            Assert.Contains("Fried Rice", customer)
            Assert.Contains("120.00", customer)
            Assert.Contains("275.00", customer)
            Assert.Contains("265.00", customer)
            Assert.Contains("Thank you", customer)
            ' The first submit sets NoOfSubmitOrder to 1, which matches "Order No. 1" on the
            ' checker slip.
            Assert.Equal(1, CInt(TestDatabase.Scalar(conn, "SELECT NoOfSubmitOrder FROM OrderTransactionFront")))
        End Using
    End Sub

    <Fact>
    Public Sub CheckerSlipsOfEachPrinterHeadTheChosenItemsWithTheirSet()
        ' Property 44 at 3 lists the orders by set on the checker; the second printer leaves out the
        ' bar's orders, so it makes a second slip.
        Using conn = TestDatabase.OpenShopWithOrders(0, "INSERT INTO ProgramProperty (PropertyID, PropertyValue, PropertyTextValue) VALUES (44, 3, 'CHECKER||,KITCHEN2|20|');" &
                                                        "INSERT INTO Products (ProductID, ProductName, ProductSetType) VALUES (70, 'Rice Set', 7), (71, 'Basil Pork', -6), (72, 'Fried Egg', -6);" &
                                                        "INSERT INTO ProductPrinter (ProductID, PrinterID) VALUES (70, 10), (71, 10), (72, 10);" &
                                                        "INSERT INTO OrderDetailFront (OrderDetailID, TransactionID, ComputerID, ProductID, Amount, OrderLinkID) VALUES (5, 100, 1, 70, 1, 0), (6, 100, 1, 71, 1, 5), (7, 100, 1, 72, 1, 5);")
            PrintedPdf.ClearQueues()

            Assert.True(TestDatabase.SubmitAsFront(conn))

            ' The slips from both queues are pooled and then expected to total two, one for each
            ' printer entry in property 44.
            Dim slips = PrintedPdf.Tickets("CHECKER").Concat(PrintedPdf.Tickets("KITCHEN2")).ToList()
            Assert.Equal(2, slips.Count)
            For Each slip As String In slips
                ' The set head (type 7) is followed by its two type -6 items, linked through
                ' OrderLinkID 5, each with amount 1.
                Assert.Matches("Rice Set \*\*\s+1 Basil Pork\s+1 Fried Egg", slip)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ComponentsPrintOnlyUnderTheProductTheyMakeUp()
        ' A lunch box package with its paper box, and a product of the package after it.
        Using conn = TestDatabase.OpenShopWithOrders(0, "UPDATE ShopProperty SET PrintProductComponentAmountToKitchen = 2;" &
                                                        "INSERT INTO Products (ProductID, ProductName, ProductSetType) VALUES (70, 'Lunch Box', 8), (71, 'Fried Chicken', 9);" &
                                                        "INSERT INTO ProductPrinter (ProductID, PrinterID) VALUES (70, 10), (71, 10); INSERT INTO ProductComponent (ProductID, MaterialName, UnitSmallName) VALUES (70, 'Paper box', 'pc');" &
                                                        "INSERT INTO OrderDetailFront (OrderDetailID, TransactionID, ComputerID, ProductID, Amount, OrderLinkID) VALUES (5, 100, 1, 70, 1, 0), (6, 100, 1, 71, 1, 5);")
            PrintedPdf.ClearQueues()

            Assert.True(TestDatabase.SubmitAsFront(conn))

            Dim kitchen = PrintedPdf.Tickets("KITCHEN1").Single()
            ' The component line, with its amount and unit, follows the package.
            Assert.Matches("Lunch Box\s+-Paper box\s+1 pc", kitchen)
            ' Exactly one match shows the component is not printed again under Fried Chicken, the
            ' type 9 product linked to the package.
            Assert.Single(Text.RegularExpressions.Regex.Matches(kitchen, "Paper box"))
        End Using
    End Sub

    <Fact>
    Public Sub StockPrintNumbersDepositAndBillReferenceAreRecordedAndPrinted()
        ' Stock for products 1 and 3 is to be deducted, and property 22 records print numbers. The
        ' transaction is a deposit sale (mode 4) with pick-up details, and an extra Fried Rice
        ' order 5 in sale mode 2 is added.
        Using conn = TestDatabase.OpenShopWithOrders(0, "UPDATE ShopProperty SET OutOfStockType = 1; UPDATE OrderTransactionFront SET SaleMode = 4, TransactionName = 'Khun Nid';" &
                                                        "INSERT INTO ProductStock (ShopID, ProductID, CurrentStock) VALUES (1, 1, 5), (1, 3, 2);" &
                                                        "INSERT INTO ProgramProperty (PropertyID, PropertyValue) VALUES (22, 1), (82, 2);" &
                                                        "INSERT INTO DepositSaleModeConfig (ShopID, PrinterIDForJobOrder, PrintDepositDetailInJobOrder) VALUES (1, '20', 2);" &
                                                        "INSERT INTO DepositTransaction (TransactionID, ComputerID, PickupDate, PickupTime) VALUES (100, 1, '2026-12-20', '2026-12-20 17:30:00');" &
                                                        "INSERT INTO OrderDetailFront (OrderDetailID, TransactionID, ComputerID, ProductID, Amount, SaleMode) VALUES (5, 100, 1, 1, 1, 2);")
            PrintedPdf.ClearQueues()

            ' Another terminal sells a fried rice at the same time, and commits once this submit
            ' has begun.
            Using otherTerminal As New MySqlConnection(TestDatabase.ConnectionString)
                otherTerminal.Open()
                Dim otherSale As MySqlTransaction = otherTerminal.BeginTransaction()
                ' The uncommitted UPDATE holds product 1's stock row. A submit that changes the
                ' same row has to wait for the commit, and the 2-second sleep lets the submit
                ' begin first.
                Call New MySqlCommand("UPDATE ProductStock SET CurrentStock = CurrentStock - 1 WHERE ProductID = 1", otherTerminal, otherSale).ExecuteNonQuery()
                Dim submit = Threading.Tasks.Task.Run(Function() TestDatabase.SubmitAsFront(conn))
                Threading.Thread.Sleep(2000)
                otherSale.Commit()
                ' Result blocks until the submit task ends and rethrows any exception it raised,
                ' wrapped in an AggregateException.
                Assert.True(submit.Result)
            End Using

            ' 5 less the other terminal's 1, and 2 dine-in and 1 take-away here.
            Assert.Equal(1D, CDec(TestDatabase.Scalar(conn, "SELECT CurrentStock FROM ProductStock WHERE ProductID = 1")))
            Assert.Equal(0D, CDec(TestDatabase.Scalar(conn, "SELECT CurrentStock FROM ProductStock WHERE ProductID = 3")))
            ' Four orders are expected to be recorded with print number 1.
            Assert.Equal(4L, TestDatabase.Scalar(conn, "SELECT COUNT(*) FROM OrderPrintNoRecord WHERE PrintNo = 1"))
            ' Deposit orders all go to the deposit printer, headed by the pick-up details.
            Assert.Empty(PrintedPdf.Tickets("KITCHEN1"))
            Dim bar = PrintedPdf.Tickets("BAR").Single()
            ' The pick-up date is expected in day/month/year form, followed by the pick-up time.
            Assert.Contains("20/12/2026", bar)
            Assert.Contains("17:30", bar)
            Assert.Contains("Khun Nid", bar)
            Assert.Contains("P# 1", bar)
            ' The bill reference prints as a number padded to five digits.
            Assert.Contains("Ref. #00001", bar)
            Assert.Contains("Fried Rice", bar)
        End Using
    End Sub

End Class
