Imports FrontUtil
Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

''' <summary>
''' A POS front's part of a submit: SubmitExample.exe config.xml computerID transactionID staffID
''' sends the transaction's waiting orders to the kitchen printers and prints resultText.
''' </summary>
Module Program

    ''' <summary>
    ''' Takes four arguments by position: config path, computer, transaction and staff IDs. Fewer
    ''' than four, or a non-numeric ID, throws before any connection opens. The return value is the
    ''' exit code: 0 when the orders were submitted and 1 when not.
    ''' </summary>
    Function Main(ByVal args() As String) As Integer
        Dim configPath As String = args(0)
        Dim computerID As Integer = CInt(args(1))
        Dim transID As Integer = CInt(args(2))
        Dim staffID As Integer = CInt(args(3))

        ' The connection string comes from the Server, Port, Name, User and Password attributes of
        ' the config's Database element. A missing attribute gives Nothing, which the &
        ' concatenation turns into an empty value.
        Dim database As XElement = XDocument.Load(configPath).Root.Element("Database")
        Using conn As New MySqlConnection("Server=" & database.@Server & ";Port=" & database.@Port & ";Database=" & database.@Name &
                                          ";Uid=" & database.@User & ";Pwd=" & database.@Password & ";CharSet=utf8mb4")
            conn.Open()
            Dim dbUtil As New CDBUtil

            ' The order of these calls matters. ShopID is read from POSComputerProperty, which
            ' only the computer-property call fills, and the shop call and the sale date both need
            ' that ShopID. The language files are looked for in Resources\Lang next to the config
            ' file.
            clsUtilData.InitailProgramFrontVariable(configPath, True, True, True, True, True)
            POSLanguageFunction.SetLanguageXMLFile(IO.Path.Combine(IO.Path.GetDirectoryName(IO.Path.GetFullPath(configPath)), "Resources", "Lang"))
            clsUtilData.SetPOSMainProperty(dbUtil, conn)
            clsUtilData.SetPOSComputerPropertyAndPaymentAvailable(dbUtil, conn, computerID, 0, 0)
            Dim shopID As Integer = CInt(clsUtilData.POSComputerProperty("ShopID"))
            clsUtilData.SetShopPropertyAndOperateTimeVAT(dbUtil, conn, shopID, computerID)
            clsUtilData.POSCurrentDate = POSDBSQLFront.POSUtilSQL.GetCurrentSaleDate(dbUtil, conn, shopID)

            ' Rows(0) throws when the transaction, or the staff below, is not found.
            Dim transaction As DataRow = POSDBSQLFront.POSManageTransaction.GetTransactionDetail(dbUtil, conn, transID, computerID, True).Rows(0)
            Dim staff As DataRow = POSDBSQLFront.POSMemberStaff.GetStaffDetail(dbUtil, conn, staffID).Rows(0)

            Dim jobOrder As New POSPrintJobOrder.POSPrintJobOrder(dbUtil, conn)
            Dim resultText As String = ""
            ' Any nonzero IsSplitTransaction counts as split. The call fills resultText, and it is
            ' printed whether or not the orders were submitted.
            Dim submitted As Boolean = jobOrder.SubmitAndPrintProduct(transID, computerID, CInt(transaction("TableID")), staffID, CStr(staff("StaffCode")),
                                                                      CStr(staff("StaffFirstName")), CStr(staff("StaffLastName")), clsUtilData.POSCurrentDate,
                                                                      computerID, CInt(transaction("IsSplitTransaction")) <> 0, resultText)
            Console.WriteLine(If(submitted, "Submitted", "Not submitted") & ": " & resultText)
            Return If(submitted, 0, 1)
        End Using
    End Function

End Module
