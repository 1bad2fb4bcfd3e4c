' Prints kitchen job orders and feeds orders into the kitchen display (KDS) process. Each
' constructor wraps the database utility and connection in a ClassGlobalVariable and then runs
' InitialJobOrderVariable, which reads printer names, flags, paper width and format from the
' shared clsUtilData settings into fields. The print-manager constructor first reloads those
' shared settings whenever its shop or computer differs from the loaded ones.
' SubmitOrderToKDSProcessAfterAddNewOrder writes orders into the KDS process tables and triggers a
' display refresh. The SubmitAndPrintProduct overloads collect staff and sale-mode details and
' hand them to the thirteen-argument overload.
Option Strict Off
Option Explicit On

Imports FrontUtil
Imports POSDBSQLFront.POSMemberStaff
Imports POSDBSQLFront.POSManageTransaction
Imports POSDBSQLFront.POSUtilSQL
Imports POSMySQL.POSControl
Imports POSOrderProcessSQL.POSOrderProcessSQL
Imports pRoMiSeProgramProperty.ProgramPropertyFunction
Imports pRoMiSeUtil.pRoMiSeUtil
Imports PrintUtilNET

Partial Public Class POSPrintJobOrder

    ''' <summary>
    ''' Document name is set in InitialJobOrderVariable, and its PrinterSettings are used to look up
    ''' the default printer name.
    ''' </summary>
    Dim WithEvents pdocJobOrder As New Drawing.Printing.PrintDocument

    ''' <summary>
    ''' Both lists are replaced with new empty lists each time InitialJobOrderVariable runs.
    ''' </summary>
    Dim arrayPOSOrderToPrint As List(Of PrintJobOrder_Data)
    Dim arrayPOSKDSToPrint As List(Of KDSDetailForPrint_Data)
    ''' <summary>
    ''' Resolved by GetCopyPrinterName from the shop's copy-printer setting. It is an empty string
    ''' when that setting is -1.
    ''' </summary>
    Dim jobOrderPrintCopyPrinterName As String
    ''' <summary>
    ''' Empty string when the computer's PrinterName column is DBNull.
    ''' </summary>
    Dim jobOrderComputerPrinterName As String
    Dim jobOrderFormat As JobOrderFormat_Data
    Dim jobOrderProperty As JobOrderProperty_Data
    ''' <summary>
    ''' Falls back to 76 when no receipt printer is configured.
    ''' </summary>
    Dim defaultJobOrderPaperWidth As Integer

    ''' <summary>
    ''' Holds the database utility and connection, the caller-source flags and the log-file suffix
    ''' used by every method here.
    ''' </summary>
    Friend clsVariable As ClassGlobalVariable
    ''' <summary>
    ''' Set from program property 10, which must equal 1 to turn it on.
    ''' </summary>
    Dim bolHasPrinterFromPrintByTableZone As Boolean
    Dim bolPrintRedCommentToKitchen As Boolean
    ''' <summary>
    ''' Both flags come from program property 63; see the Select Case in InitialJobOrderVariable.
    ''' </summary>
    Dim bolNotPrintFlexibleHeader As Boolean
    Dim bolNotPrintFlexibleHeaderForSummary As Boolean
    Dim bolIsForPrintKDS As Boolean

    ''' <summary>
    ''' Front-end use: same as the three-argument constructor with isFromWebService set to False.
    ''' </summary>
    Public Sub New(ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection)
        Me.New(dbUtil, conn, False)
    End Sub

    ''' <summary>
    ''' clsVariable must exist before InitialJobOrderVariable runs, because that method reads
    ''' FromWebService and GetCopyPrinterName may query through clsVariable's connection.
    ''' </summary>
    Public Sub New(ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection, ByVal isFromWebService As Boolean)
        clsVariable = New ClassGlobalVariable(dbUtil, conn)
        clsVariable.FromPrintManager = False
        clsVariable.FromWebService = isFromWebService
        InitialJobOrderVariable()
    End Sub

    ''' <summary>
    ''' Print-manager entry point: the shared clsUtilData settings are brought in line with the
    ''' target shop and computer before clsVariable is built.
    ''' </summary>
    Public Sub New(ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection, ByVal xmlConfigFilePath As String, ByVal printFromComID As Integer, ByVal shopID As Integer)
        Dim LanguageFilePath As String
        POSLanguageFunction.POSLangID = 1
        ' When the shop differs, the sale date and front-end program settings are reloaded for
        ' that shop.
        If clsUtilData.POSShopID <> shopID Then
            'SHopid <> print shopid
            clsUtilData.POSCurrentDate = POSDBSQLFront.POSUtilSQL.GetCurrentSaleDate(dbUtil, conn, shopID)
            clsUtilData.InitailProgramFrontVariable(xmlConfigFilePath, True, True, False, False, True)
            clsUtilData.SetPOSMainProperty(dbUtil, conn)
        End If

        ' A mismatch in either the shop or the computer reloads both the computer and the shop
        ' properties, using printFromComID as the computer.
        If clsUtilData.POSShopID <> shopID Or clsUtilData.POSComputerID <> printFromComID Then
            clsUtilData.WriteDataToLogFile("Init Computer/ Shop From PrintManager", "")
            clsUtilData.SetPOSComputerPropertyAndPaymentAvailable(dbUtil, conn, printFromComID, 2, clsUtilData.ProgramFor.PrintManager)
            clsUtilData.SetShopPropertyAndOperateTimeVAT(dbUtil, conn, shopID, printFromComID, clsUtilData.ProgramFor.PrintManager)
        End If
        ' The language table is loaded only once, from a Resources/Lang folder beside the config
        ' file. For example, C:\POS\config.xml gives C:\POS\Resources\Lang.
        If POSLanguageFunction.dtPOSLanguage Is Nothing Then
            LanguageFilePath = IO.Path.GetDirectoryName(xmlConfigFilePath) & IO.Path.DirectorySeparatorChar & "Resources" & IO.Path.DirectorySeparatorChar & "Lang"
            POSLanguageFunction.SetLanguageXMLFile(LanguageFilePath)
            POSLanguageFunction.POSLangID = 1
        End If

        clsVariable = New ClassGlobalVariable(dbUtil, conn)
        clsVariable.FromPrintManager = True
        clsVariable.FromWebService = False
        InitialJobOrderVariable()
    End Sub

    ''' <summary>
    ''' Order matters: jobOrderComputerPrinterName must be set before GetCopyPrinterName is called,
    ''' because case 0 of that function reads it.
    ''' </summary>
    Private Sub InitialJobOrderVariable()
        If IsDBNull(clsUtilData.POSComputerProperty("PrinterName")) Then
            jobOrderComputerPrinterName = ""
        Else
            jobOrderComputerPrinterName = clsUtilData.POSComputerProperty("PrinterName")
        End If
        ' The shop property is passed to an Integer parameter; Option Strict Off allows the
        ' implicit conversion.
        jobOrderPrintCopyPrinterName = GetCopyPrinterName(clsUtilData.POSShopProperty("PrinterForPrintToKitchenCopy"))

        arrayPOSOrderToPrint = New List(Of PrintJobOrder_Data)
        arrayPOSKDSToPrint = New List(Of KDSDetailForPrint_Data)

        If GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 10, 0) = 1 Then
            bolHasPrinterFromPrintByTableZone = True
        Else
            bolHasPrinterFromPrintByTableZone = False
        End If

        If GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 15, 0) = 1 Then
            bolPrintRedCommentToKitchen = True
        Else
            bolPrintRedCommentToKitchen = False
        End If

        ' Property 63 maps as follows: 1 suppresses both headers, 2 only the detail header, 3 only
        ' the summary header, and any other value suppresses neither.
        Select Case GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 63, 0)
            Case 1
                bolNotPrintFlexibleHeader = True
                bolNotPrintFlexibleHeaderForSummary = True
            Case 2
                bolNotPrintFlexibleHeader = True
                bolNotPrintFlexibleHeaderForSummary = False
            Case 3
                bolNotPrintFlexibleHeader = False
                bolNotPrintFlexibleHeaderForSummary = True
            Case Else
                bolNotPrintFlexibleHeader = False
                bolNotPrintFlexibleHeaderForSummary = False
        End Select
        If clsUtilData.POSReceiptPrinter Is Nothing Then
            defaultJobOrderPaperWidth = 76
        Else
            defaultJobOrderPaperWidth = CInt(clsUtilData.POSReceiptPrinter.PaperWidth)
        End If
        ' The job-order layout is parsed from text program property 2, defaulting to an empty
        ' string.
        jobOrderFormat = JobOrderFormat_Data.SetJobOrderFormatPropertyForPrint(GetProgramPropertyTextValue(clsUtilData.POSProgramPropertyList, 2, ""))

        pdocJobOrder.DocumentName = JOBORDER_DOCUMENTNAME
        jobOrderProperty = New JobOrderProperty_Data(defaultJobOrderPaperWidth)
        ' Web-service callers force the shared POSJobOrderToDBFeature to 1, so their log saving
        ' depends only on text property 87 being exactly "1".
        If clsVariable.FromWebService Then
            clsUtilData.POSJobOrderToDBFeature = 1
        End If
        Dim jobOrderToDBFeature As String
        If clsUtilData.POSJobOrderToDBFeature = 1 Then
            jobOrderToDBFeature = GetProgramPropertyTextValue(clsUtilData.POSProgramPropertyList, 87, "")
            If jobOrderToDBFeature = "1" Then
                clsVariable.SavePrintJobOrderLog = True
            Else
                clsVariable.SavePrintJobOrderLog = False
            End If
        Else
            clsVariable.SavePrintJobOrderLog = False
        End If

        Dim msg As String = "Default Printer = " & PritUtilNET.PrintDocumentDefaultPrinter(pdocJobOrder.PrinterSettings)

        ' The suffix assigned later wins, so a web-service caller gets "_FromWebService" even if
        ' FromPrintManager is also set. "_Front" is used only when neither flag is set.
        clsVariable.LogFileExtName = ""
        If clsVariable.FromPrintManager Then
            clsVariable.LogFileExtName = "_FromPrintManager"
        End If
        If clsVariable.FromWebService Then
            clsVariable.LogFileExtName = "_FromWebService"
        End If
        If clsVariable.LogFileExtName = "" Then
            clsVariable.LogFileExtName = "_Front"
        End If


    End Sub

    ''' <summary>
    ''' Changing FromPrintManager here does not recompute LogFileExtName, which was fixed during
    ''' initialisation.
    ''' </summary>
    Public Property SetPrintFromPrintManager() As Boolean
        Get
            Return clsVariable.FromPrintManager
        End Get
        Set(ByVal fromPrintManager As Boolean)
            clsVariable.FromPrintManager = fromPrintManager
        End Set
    End Property

    ''' <summary>
    ''' 0 means the computer's own printer, or the default printer if it has none; 1 means the
    ''' default printer; -1 means no copy (empty name). Any other value is treated as a printer ID
    ''' and looked up in the database.
    ''' </summary>
    Private Function GetCopyPrinterName(ByVal copyPrinterID As Integer) As String
        Select Case copyPrinterID
            Case 0
                If jobOrderComputerPrinterName = "" Then
                    Return PritUtilNET.PrintDocumentDefaultPrinter(pdocJobOrder.PrinterSettings)
                Else
                    Return jobOrderComputerPrinterName
                End If

            Case 1
                Return PritUtilNET.PrintDocumentDefaultPrinter(pdocJobOrder.PrinterSettings)

            Case -1
                Return ""

            Case Else
                Return JobOrderSQL.GetPrinterDeviceName(clsVariable.POSDBUtil, clsVariable.POSConn, copyPrinterID)
        End Select
    End Function

    ''' <summary>
    ''' Always returns True and leaves resultText unchanged. Program property 26 supplies the update
    ''' command type passed to the KDS insert.
    ''' </summary>
    Public Function SubmitOrderToKDSProcessAfterAddNewOrder(ByVal transID As Integer, ByVal comID As Integer, _
                                            ByVal orderIDForKDS As String, _
                                            ByVal transactionSaleMode As Integer, ByVal tableID As Integer, _
                                            ByVal orderStaffID As Integer, ByVal orderStaffCode As String, _
                                            ByVal orderStaffFirstName As String, ByVal orderStaffLastName As String, _
                                            ByVal saleDate As Date, ByVal orderFromComID As Integer, _
                                            ByVal isSplitTransaction As Boolean, ByRef resultText As String) As Boolean

        Dim updateCommandType As Short = GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 26, 0)
        Dim refreshKDSID As String
        ' Starts empty and is passed ByRef so the order-ID lookup and the KDS insert can fill it
        ' with KDS header IDs.
        Dim arrayKDSHeaderID() As Integer = {}
        Dim kdsOrderIDList As String
        Dim kdsHeaderSaleMode As Integer

        refreshKDSID = ""

        kdsHeaderSaleMode = 0
        kdsOrderIDList = ""
        ' With no order IDs supplied, only orders of the transaction not yet in the KDS process
        ' detail are selected.
        If orderIDForKDS = "" Then
            orderIDForKDS = JobOrderSQL.GetOrderIDNotAlreadyInKDSOrderProcessDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, "", arrayKDSHeaderID)
        End If

        ' The timestamp comes from the database server, so the KDS rows and the refresh record
        ' share the server's clock.
        Dim orderStaffDateTime As DateTime = GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)

        If clsUtilData.POSSaveToLogFile Then
            clsUtilData.WriteJobOrderToLogFile("Create Order KDS Process.", "", clsVariable.LogFileExtName)
        End If
        ' refreshKDSID, kdsOrderIDList and kdsHeaderSaleMode are outputs filled by this call.
        Call KDS_InsertPrintOrderIntoOrderKDSProcessDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                       transID, comID, orderIDForKDS, _
                                       clsUtilData.POSAssignSeatWhenOrder, orderStaffID, orderStaffDateTime, tableID, saleDate, _
                                       clsUtilData.POSShopID, orderFromComID, CInt(updateCommandType), True, _
                                       arrayKDSHeaderID, refreshKDSID, kdsOrderIDList, kdsHeaderSaleMode)

        If clsUtilData.POSSaveToLogFile Then
            clsUtilData.WriteJobOrderToLogFile("Send Message To Print Manager For Refresh KDS.", "", clsVariable.LogFileExtName)
        End If
        ' A refresh is recorded only when the insert reported at least one KDS to refresh.
        If refreshKDSID <> "" Then
            ' Add KDS Refresh Command into KDS Process and send command to KDS to Refresh Screen
            InsertRefreshKDSForDisplayData(orderFromComID, refreshKDSID, FormatDateTimeForMySQL(orderStaffDateTime))
        End If

        Return True

    End Function

    ''' <summary>
    ''' Writes a refresh record (with 0 as its fourth argument), then notifies over the port for the
    ''' ordering computer. Callers passing an Integer computer ID rely on implicit conversion to
    ''' String.
    ''' </summary>
    Public Sub InsertRefreshKDSForDisplayData(ByVal orderFromComputerID As String, ByVal refreshKDSID As String, ByVal submitDateTime As String)
        ' Add KDS Refresh Command into KDS Process and send command to KDS to Refresh Screen
        JobOrderSQL.InsertKDSRefreshData(clsVariable.POSDBUtil, clsVariable.POSConn, orderFromComputerID, refreshKDSID, 0, submitDateTime)
        SendKDSDataToWebServiceViaPort(orderFromComputerID)
    End Sub

    ''' <summary>
    ''' Returns False when the transaction row is not found, because the function result is then
    ''' never assigned.
    ''' </summary>
    Public Function SubmitAndPrintProduct(ByVal transID As Integer, ByVal comID As Integer, ByVal tableID As Integer, ByVal orderStaffID As Integer, ByVal saleDate As Date, ByVal orderFromComID As Integer, ByRef resultText As String) As Boolean
        Dim dtTransaction As DataTable
        Dim isSplitTransaction As Boolean
        Dim orderStaffCode, orderStaffFirstName, orderStaffLastName As String
        Dim transactionSaleMode As Integer
        Dim msg As String

        msg = "Print Job Order From Print Manager : TransactionID = " & transID & ", ComputerID = " & comID & ", TableID = " & tableID & ", OrderStaffID = " & orderStaffID & ", OrderFromComputerID = " & orderFromComID
        clsUtilData.WriteJobOrderToLogFile(msg, "", clsVariable.LogFileExtName)

        dtTransaction = GetStaffDetail(clsVariable.POSDBUtil, clsVariable.POSConn, orderStaffID)
        ' An unknown staff ID yields empty code and name strings instead of stopping the print.
        If dtTransaction.Rows.Count <> 0 Then
            orderStaffCode = dtTransaction.Rows(0)("StaffCode")
            orderStaffFirstName = dtTransaction.Rows(0)("StaffFirstName")
            orderStaffLastName = dtTransaction.Rows(0)("StaffLastName")
        Else
            orderStaffCode = ""
            orderStaffFirstName = ""
            orderStaffLastName = ""
        End If

        dtTransaction = POSDBSQLFront.POSManageTransaction.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, True)

        If dtTransaction.Rows.Count > 0 Then

            ' Shop properties are reloaded when the transaction belongs to a different shop than
            ' the loaded one.
            If clsUtilData.POSShopID <> dtTransaction.Rows(0)("ShopID") Then
                clsUtilData.SetShopPropertyAndOperateTimeVAT(clsVariable.POSDBUtil, clsVariable.POSConn, dtTransaction.Rows(0)("ShopID"), clsUtilData.POSComputerID)
            End If

            ' Only 0 means not split; any other value counts as a split transaction.
            If dtTransaction.Rows(0)("IsSplitTransaction") = 0 Then
                isSplitTransaction = False
            Else
                isSplitTransaction = True
            End If

            transactionSaleMode = dtTransaction.Rows(0)("SaleMode")

            ' Order rows whose sale mode is zero are changed to dine-in before the print runs.
            JobOrderSQL.UpdateZeroSaleModeInOrderToDineInSaleMode(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID)

            ' Assigning to the function name calls the thirteen-argument overload, chosen by
            ' argument count, with False as its twelfth argument.
            SubmitAndPrintProduct = SubmitAndPrintProduct(transID, comID, transactionSaleMode, tableID, orderStaffID, orderStaffCode, orderStaffFirstName, orderStaffLastName, saleDate, orderFromComID, isSplitTransaction, False, resultText)
        End If
    End Function
    ''' <summary>
    ''' For callers that already have staff details: sale mode is read directly, and unlike the
    ''' overload above there is no shop reload or zero-sale-mode update.
    ''' </summary>
    Public Function SubmitAndPrintProduct(ByVal transID As Integer, ByVal comID As Integer, ByVal tableID As Integer, ByVal orderStaffID As Integer, ByVal orderStaffCode As String, ByVal orderStaffFirstName As String, ByVal orderStaffLastName As String, ByVal saleDate As Date, ByVal orderFromComID As Integer, ByVal isSplitTransaction As Boolean, ByRef resultText As String) As Boolean
        Dim transactionSaleMode As Integer

        transactionSaleMode = GetTransactionSaleMode(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID, True)

        SubmitAndPrintProduct = SubmitAndPrintProduct(transID, comID, transactionSaleMode, tableID, orderStaffID, orderStaffCode, orderStaffFirstName, orderStaffLastName, saleDate, orderFromComID, isSplitTransaction, False, resultText)

    End Function
End Class
