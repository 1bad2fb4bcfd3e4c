Imports System.IO
Imports FrontUtil
Imports POSMySQL.POSControl

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class ConstructorTests

    <Fact>
    Public Sub PrintManagerLoadsShopComputerAndJobOrderSettings()
        Using conn = TestDatabase.OpenEmptyDatabase()
            TestDatabase.Run(conn, "INSERT INTO ShopProperty (ShopID, ShopName, HasCheckerSystem, PrinterForPrintToKitchenCopy) VALUES (1, 'Main', 0, 5), (2, 'Branch', 2, 0);" &
                                   "INSERT INTO ComputerName (ComputerID, ComputerName, ShopID, PrinterName, ReceiptPaperWidth, ReceiptMarginLeft) VALUES (3, 'PM', 2, 'BAR', 80, 4);" &
                                   "INSERT INTO Printers (PrinterID, PrinterName, PrinterDeviceName) VALUES (5, 'Copy', 'COPY');" &
                                   "INSERT INTO ProgramProperty (PropertyID, PropertyValue, PropertyTextValue) VALUES (140, 1, NULL);" &
                                   "INSERT INTO SaleDateOfShop (ShopID, SaleDate, IsEndDay) VALUES (2, '2026-12-01', 1), (2, '2026-12-14', 0);")
            Dim configPath As String = TestDatabase.CopyOfExampleConfig()

            Dim printManager As New POSPrintJobOrder.POSPrintJobOrder(New CDBUtil, conn, configPath, 3, 2)

            Assert.Equal(2, clsUtilData.POSShopID)
            Assert.Equal(3, clsUtilData.POSComputerID)
            Assert.Equal(New Date(2026, 12, 14), clsUtilData.POSCurrentDate)
            Assert.Equal(2, CInt(clsUtilData.POSShopProperty("HasCheckerSystem")))
            Assert.Equal(80.0!, clsUtilData.POSReceiptPrinter.PaperWidth)
            Assert.Equal(POSPrintJobOrder.POSPrintJobGlobal.JOBORDERFORM_HOSPITAL, printManager.clsVariable.JobOrderPrintForm)
            Assert.Equal("_FromPrintManager", printManager.clsVariable.LogFileExtName)
            Assert.True(printManager.SetPrintFromPrintManager)
            ' Copy setting 0 prints the copy on this computer's own printer.
            Assert.Equal("BAR", GetType(POSPrintJobOrder.POSPrintJobOrder).GetField("jobOrderPrintCopyPrinterName", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(printManager))
            Assert.Equal("Customer :", POSLanguageFunction.GetLanguageText(25, 14, "ลูกค้า :"))
            Assert.Contains("Init Computer/ Shop From PrintManager", File.ReadAllText(Directory.GetFiles(Path.Combine(Path.GetDirectoryName(configPath), "Log"), "POS_*.log").Single()))
        End Using
    End Sub

End Class
