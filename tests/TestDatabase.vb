Imports System.IO
Imports MySql.Data.MySqlClient

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The MariaDB database of the tests: its connection comes from POSPRINTJOBORDER_DB, and each
''' test starts from db/schema.sql with the rows it inserts itself.
''' </summary>
Friend Module TestDatabase

    Friend ReadOnly Property RepositoryFolder As String
        Get
            Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
            Do Until File.Exists(Path.Combine(folder, "db", "schema.sql"))
                folder = Path.GetDirectoryName(folder.TrimEnd(Path.DirectorySeparatorChar))
            Loop
            Return folder
        End Get
    End Property

    Friend ReadOnly Property ConnectionString As String
        Get
            Dim setting As String = Environment.GetEnvironmentVariable("POSPRINTJOBORDER_DB")
            If String.IsNullOrEmpty(setting) Then setting = "Server=127.0.0.1;Port=3306;Database=posjoborder;Uid=pos;Pwd=pos;CharSet=utf8mb4"
            Return setting
        End Get
    End Property

    Friend Function OpenEmptyDatabase() As MySqlConnection
        Dim conn As New MySqlConnection(ConnectionString)
        conn.Open()
        Dim dropTables As New List(Of String)
        Using reader As MySqlDataReader = New MySqlCommand("SHOW TABLES", conn).ExecuteReader()
            While reader.Read()
                dropTables.Add("DROP TABLE `" & reader.GetString(0) & "`;")
            End While
        End Using
        Dim script As New MySqlScript(conn, String.Join("", dropTables) & File.ReadAllText(Path.Combine(RepositoryFolder, "db", "schema.sql")))
        script.Execute()
        FrontUtil.clsUtilData.POSShopID = 0
        FrontUtil.clsUtilData.POSComputerID = 0
        FrontUtil.clsUtilData.POSReceiptPrinter = Nothing
        Return conn
    End Function

    Friend Sub Run(conn As MySqlConnection, sql As String)
        Call New MySqlScript(conn, sql).Execute()
    End Sub

    ''' <summary>
    ''' A copy of the example's config file and language folder in a new folder, so the logs the
    ''' tests write stay out of the repository.
    ''' </summary>
    Friend Function CopyOfExampleConfig() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "POSPrintJobOrderTest_" & Guid.NewGuid().ToString("N"))
        Dim languageFolder As String = Path.Combine(folder, "Resources", "Lang")
        Directory.CreateDirectory(languageFolder)
        Dim exampleFolder As String = Path.Combine(RepositoryFolder, "example")
        For Each languageFile As String In Directory.GetFiles(Path.Combine(exampleFolder, "Resources", "Lang"))
            File.Copy(languageFile, Path.Combine(languageFolder, Path.GetFileName(languageFile)))
        Next
        File.Copy(Path.Combine(exampleFolder, "POSConfig.xml"), Path.Combine(folder, "POSConfig.xml"))
        Return Path.Combine(folder, "POSConfig.xml")
    End Function

    ''' <summary>
    ''' What a front does when its user sends transaction 100's orders to the kitchen: staff 7 on
    ''' table 5, from computer 1.
    ''' </summary>
    Friend Function SubmitAsFront(ByVal conn As MySqlConnection, Optional ByRef resultText As String = "") As Boolean
        Dim front As New POSPrintJobOrder.POSPrintJobOrder(New POSMySQL.POSControl.CDBUtil, conn)
        Return front.SubmitAndPrintProduct(100, 1, 5, 7, "S07", "Somchai", "Jaidee", New Date(2026, 12, 15), 1, False, resultText)
    End Function

    ''' <summary>
    ''' The print manager of the shop, on computer 9, with that computer's settings loaded.
    ''' </summary>
    Friend Function PrintManager(ByVal conn As MySqlConnection) As POSPrintJobOrder.POSPrintJobOrder
        LoadFrontSettings(conn, 9)
        Return New POSPrintJobOrder.POSPrintJobOrder(New POSMySQL.POSControl.CDBUtil, conn, CopyOfExampleConfig(), 9, 1)
    End Function

    Friend Function Scalar(ByVal conn As MySqlConnection, ByVal sql As String) As Object
        Return New MySqlCommand(sql, conn).ExecuteScalar()
    End Function

    ''' <summary>
    ''' A shop as a front sees it: shop 1 with front computer 1 (its printer KITCHEN1) and the
    ''' print manager computer 9, kitchen printers 10 (KITCHEN1) and 20 (BAR), a table, staff,
    ''' products and sale transaction 100 of computer 1 on table 5 with its waiting orders, then
    ''' extraSql. The front's settings are then loaded into clsUtilData.
    ''' </summary>
    Friend Function OpenShopWithOrders(ByVal hasCheckerSystem As Integer, Optional ByVal extraSql As String = "") As MySqlConnection
        Dim conn As MySqlConnection = OpenEmptyDatabase()
        Run(conn, "INSERT INTO ShopProperty (ShopID, ShopName, ShopType, HasCheckerSystem) VALUES (1, 'Main', 1, " & hasCheckerSystem & ");" &
                  "INSERT INTO ComputerName (ComputerID, ComputerName, ShopID, PrinterName) VALUES (1, 'FRONT-1', 1, 'KITCHEN1'), (9, 'PRINT-MANAGER', 1, NULL);" &
                  "INSERT INTO SaleDateOfShop (ShopID, SaleDate) VALUES (1, '2026-12-15');" &
                  "INSERT INTO Printers (PrinterID, PrinterName, PrinterDeviceName, PrinterStatus) VALUES (10, 'Kitchen', 'KITCHEN1', 1), (20, 'Bar', 'BAR', 1);" &
                  "INSERT INTO SaleMode (SaleModeID, SaleModeName, PrefixTextPrinting) VALUES (1, 'Dine In', ''), (2, 'Take Away', 'TA ');" &
                  "INSERT INTO TableNo (TableID, TableName) VALUES (5, 'T5');" &
                  "INSERT INTO Staffs (StaffID, StaffCode, StaffFirstName, StaffLastName) VALUES (7, 'S07', 'Somchai', 'Jaidee');" &
                  "INSERT INTO Products (ProductID, ProductName, ProductSetType) VALUES (1, 'Fried Rice', 0), (2, 'Green Curry', 0), (3, 'Iced Tea', 0), (50, 'No Chili', 14);" &
                  "INSERT INTO ProductPrinter (ProductID, PrinterID) VALUES (1, 10), (2, 10), (3, 20);" &
                  "INSERT INTO OrderTransactionFront (TransactionID, ComputerID, ShopID, SaleDate, SaleMode, TableID, NoCustomer) VALUES (100, 1, 1, '2026-12-15', 1, 5, 2);" &
                  "INSERT INTO OrderDetailFront (OrderDetailID, TransactionID, ComputerID, ProductID, Amount, Price, OrderLinkID) VALUES" &
                  " (1, 100, 1, 1, 2, 60, 0), (2, 100, 1, 2, 1, 80, 0), (3, 100, 1, 3, 3, 25, 0), (4, 100, 1, 50, 1, 0, 1);" & extraSql)
        LoadFrontSettings(conn, 1)
        Return conn
    End Function

    ''' <summary>
    ''' What a front program does at its start: read its config file and its computer's and
    ''' shop's settings into clsUtilData.
    ''' </summary>
    Friend Sub LoadFrontSettings(ByVal conn As MySqlConnection, ByVal computerID As Integer)
        Dim dbUtil As New POSMySQL.POSControl.CDBUtil
        FrontUtil.clsUtilData.InitailProgramFrontVariable(CopyOfExampleConfig(), True, True, True, True, True)
        FrontUtil.clsUtilData.SetPOSMainProperty(dbUtil, conn)
        FrontUtil.clsUtilData.SetPOSComputerPropertyAndPaymentAvailable(dbUtil, conn, computerID, 0, 0)
        FrontUtil.clsUtilData.SetShopPropertyAndOperateTimeVAT(dbUtil, conn, 1, computerID)
        FrontUtil.clsUtilData.POSCurrentDate = New Date(2026, 12, 15)
    End Sub

End Module
