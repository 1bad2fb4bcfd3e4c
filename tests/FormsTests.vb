Imports POSMySQL.POSControl

''' <summary>
''' The job-order forms program property 140 chooses: 1 the hospital meal form, 2 the delivery slip.
''' </summary>
Public Class FormsTests

    ' A hospital's meal: a patient on bed T5 of Ward A with a lunch of two menu items.
    Private Function OpenHospitalWithMealOrders() As MySql.Data.MySqlClient.MySqlConnection
        ' Only product 61 is ordered as a line of its own; 62 and 63 hang from it by OrderLinkID
        ' 11, and Lunch (60) reaches the meal only through ProductSetItem. Every table is put in
        ' Ward A, member 500 is the patient, and all three print on printer 10.
        Dim conn = TestDatabase.OpenShopWithOrders(0, "INSERT INTO ProgramProperty (PropertyID, PropertyValue, PropertyTextValue) VALUES (140, 1, '1|0');" &
                                                      "INSERT INTO Zone (ZoneID, ZoneName) VALUES (3, 'Ward A'); UPDATE TableNo SET ZoneID = 3;" &
                                                      "INSERT INTO Members (MemberID, MemberCode, MemberFirstName, MemberLastName, MemberBirthDay, Religion) VALUES (500, 'HN0001', 'Somsri', 'Dee', '1980-05-01', 'Buddhist');" &
                                                      "UPDATE OrderTransactionFront SET MemberDiscountID = 500;" &
                                                      "INSERT INTO Products (ProductID, ProductName, ProductSetType, ProductDesp, ProductDeptName, Calorie) VALUES" &
                                                      " (60, 'Lunch', 1, NULL, '', 0), (61, 'Diet Menu A', 7, 'Soft diet', 'Nutrition', 0), (62, 'Rice Porridge', -6, NULL, '', 250), (63, 'Steamed Fish', -6, NULL, '', 180);" &
                                                      "INSERT INTO ProductSetItem (SetProductID, ProductID) VALUES (60, 61); INSERT INTO ProductPrinter (ProductID, PrinterID) VALUES (61, 10), (62, 10), (63, 10);" &
                                                      "DELETE FROM OrderDetailFront; INSERT INTO OrderDetailFront (OrderDetailID, TransactionID, ComputerID, ProductID, Amount, OrderLinkID) VALUES" &
                                                      " (11, 100, 1, 61, 1, 0), (12, 100, 1, 62, 1, 11), (13, 100, 1, 63, 2, 11);")
        PrintedPdf.ClearQueues()
        Return conn
    End Function

    ''' <summary>
    ''' The form gathers the ward (zone), the bed (table), the patient's code, name and religion,
    ''' the set and its items, and the calorie total.
    ''' </summary>
    Private Sub AssertMealForm(ByVal form As String)
        Assert.Contains("Ward A", form)
        Assert.Contains("T5", form)
        Assert.Contains("HN0001", form)
        Assert.Contains("Somsri", form)
        Assert.Contains("Buddhist", form)
        Assert.Contains("Lunch", form)
        Assert.Contains("Rice Porridge", form)
        Assert.Contains("Steamed Fish", form)
        ' 610 is the calorie total: Rice Porridge 250 × 1 + Steamed Fish 180 × 2 = 250 + 360.
        Assert.Contains("610", form)
    End Sub

    <Fact>
    Public Sub SubmitUnderTheHospitalFormPrintsTheMealForm()
        Using conn = OpenHospitalWithMealOrders()
            Assert.True(TestDatabase.SubmitAsFront(conn))

            ' Single: the whole meal is one form on KITCHEN1, not a ticket an item.
            AssertMealForm(PrintedPdf.Tickets("KITCHEN1").Single())
        End Using
    End Sub

    <Fact>
    Public Sub PrintManagerPrintsTheMealFormAFrontKeptInTheDatabase()
        Using conn = OpenHospitalWithMealOrders()
            ' Only computer 1 keeps job orders in the database here; the change comes after the
            ' shop is opened, so its settings are loaded again.
            TestDatabase.Run(conn, "UPDATE ComputerName SET JobOrderToDBFeature = 1 WHERE ComputerID = 1;")
            TestDatabase.LoadFrontSettings(conn, 1)
            Assert.True(TestDatabase.SubmitAsFront(conn))
            Assert.Empty(PrintedPdf.Tickets("KITCHEN1"))

            Dim printManager = TestDatabase.PrintManager(conn)
            ' The print manager must build the same form from the saved rows as the front prints
            ' directly above.
            Assert.True(printManager.PrintJobOrderFromDBToPrinter(100, 1, ""))

            AssertMealForm(PrintedPdf.Tickets("KITCHEN1").Single())
            Assert.Equal(0L, TestDatabase.Scalar(conn, "SELECT COUNT(*) FROM PrintJobOrderDetail"))
        End Using
    End Sub

    ' The seeded shop under the delivery form, printing slips of take-away sales (sale mode 2) on
    ' printer 30, with a take-away sale 100 whose orders extraSql changes, as its front loads it.
    Private Function OpenDeliveryShop(ByVal extraSql As String) As MySql.Data.MySqlClient.MySqlConnection
        ' DeliveryConfig names its printer as the text '30', breaks lines with '|', prints prices,
        ' and takes sale mode 2 but not 3; the sale itself is set to mode 2.
        Dim conn = TestDatabase.OpenShopWithOrders(0, "INSERT INTO ProgramProperty (PropertyID, PropertyValue) VALUES (140, 2);" &
                                                      "INSERT INTO Printers (PrinterID, PrinterName, PrinterDeviceName, PrinterStatus) VALUES (30, 'Delivery', 'DELIVERY', 1);" &
                                                      "INSERT INTO DeliveryConfig (PrinterIDForJobOrder, NewLineChar, PrintIncludePrice, PrintSaleMode2, PrintSaleMode3) VALUES ('30', '|', 1, 1, 0);" &
                                                      "UPDATE OrderTransactionFront SET SaleMode = 2;" & extraSql)
        PrintedPdf.ClearQueues()
        Return conn
    End Function

    <Fact>
    Public Sub SubmitUnderTheDeliveryFormSendsOnlyDeliverySaleModeOrdersToTheDeliveryPrinter()
        Using conn = OpenDeliveryShop("UPDATE OrderDetailFront SET SaleMode = 2 WHERE OrderDetailID <> 3;")
            Assert.True(TestDatabase.SubmitAsFront(conn))

            ' A slip a unit: two fried rice and a green curry.
            Dim slips = PrintedPdf.Tickets("DELIVERY")
            ' One slip a unit: Fried Rice's amount 2 gives two slips and Green Curry one, 2 + 1 =
            ' 3, the Green Curry's last.
            Assert.Equal(3, slips.Count)
            Assert.Equal(2, slips.Where(Function(slip) slip.Contains("Fried Rice")).Count())
            Assert.Contains("Green Curry", slips(2))
            Assert.DoesNotContain(slips, Function(slip) slip.Contains("Iced Tea"))
            Assert.Contains("Iced Tea", PrintedPdf.Tickets("BAR").Single())
        End Using
    End Sub

    <Fact>
    Public Sub DeliverySlipsPrintCommentsWithoutPrefixAndAGroupedSetOnce()
        ' Fried rice with its comment, and a set printed as a group whose two items are chosen
        ' (flexible).
        Using conn = OpenDeliveryShop("INSERT INTO Products (ProductID, ProductName, ProductSetType, PrintGroup) VALUES (70, 'Rice Set', 1, 1), (71, 'Basil Pork', 7, 1), (72, 'Fried Egg', 7, 1);" &
                                      "INSERT INTO ProductPrinter (ProductID, PrinterID) VALUES (70, 10), (71, 10), (72, 10); DELETE FROM OrderDetailFront WHERE OrderDetailID IN (2, 3);" &
                                      "INSERT INTO OrderDetailFront (OrderDetailID, TransactionID, ComputerID, ProductID, OrderLinkID) VALUES (5, 100, 1, 70, 0), (6, 100, 1, 71, 5), (7, 100, 1, 72, 5);" &
                                      "UPDATE OrderDetailFront SET SaleMode = 2, Amount = 1;")
            Assert.True(TestDatabase.SubmitAsFront(conn))

            ' The set's own slip, and one slip under its name for both items.
            Dim slips = PrintedPdf.Tickets("DELIVERY")
            ' Three slips: Fried Rice with its comment, the set's own, and one for both items
            ' under the set's name, so Rice Set is on two slips and Basil Pork on none.
            Assert.Equal(3, slips.Count)
            Assert.Contains("Fried Rice", slips(0))
            Assert.Contains("No Chili", slips(0))
            ' The slip prints the comment bare, while the kitchen ticket shows it once with the TA
            ' prefix and names the set's items.
            Assert.DoesNotContain("TA ", slips(0))
            Assert.Equal(2, slips.Where(Function(slip) slip.Contains("Rice Set")).Count())
            Assert.DoesNotContain(slips, Function(slip) slip.Contains("Basil Pork"))
            Dim kitchen = PrintedPdf.Tickets("KITCHEN1").Single()
            Assert.Single(Text.RegularExpressions.Regex.Matches(kitchen, "TA No Chili"))
            Assert.Contains("Basil Pork", kitchen)
        End Using
    End Sub

End Class
