Imports System.IO
Imports MySql.Data.MySqlClient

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

    Friend Function OpenEmptyDatabase() As MySqlConnection
        Dim connectionString As String = Environment.GetEnvironmentVariable("POSPRINTJOBORDER_DB")
        If String.IsNullOrEmpty(connectionString) Then connectionString = "Server=127.0.0.1;Port=3306;Database=posjoborder;Uid=pos;Pwd=pos;CharSet=utf8mb4"
        Dim conn As New MySqlConnection(connectionString)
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

End Module
