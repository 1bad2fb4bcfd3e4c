' Stand-in for the vendor's FrontUtil assembly: the front's shared settings (clsUtilData), language texts and log files.
' It holds only the members that POSPrintJobOrder calls.
Imports System.Xml.Linq
Imports POSTypeClass

Namespace FrontUtil

    Public Enum EnumLanguageForm
        TableAndMainForm = 0
    End Enum

    Public Enum EnumMainFormLanguageTextIndex
        PrintJobOrder_Summary_TotalForCancel = 0
        PrintJobOrder_Summary_TotalForMove = 1
        PrintJobOrder_Summary_TotalForOrder = 2
        PrintJobOrder_Summary_TotalPrice = 3
        PrintJobOrder_Summary_SubTotalPrice = 4
        PrintJobOrder_Summary_Discount = 5
        PrintJobOrder_Summary_ServiceCharge = 6
        PrintJobOrder_Summary_VAT = 7
    End Enum

    Public Enum POSLanguageForm
        jobOrder = 0
    End Enum

    ''' <summary>
    ''' Texts of the program in several languages, read from the XML files of a folder. A file
    ''' holds &lt;Text LangID="1" FormID="25" TextIndex="4"&gt;text&lt;/Text&gt; elements.
    ''' </summary>
    Public Class POSLanguageFunction
        Public Shared POSLangID As Integer
        Public Shared dtPOSLanguage As DataTable

        Public Shared Sub SetLanguageXMLFile(ByVal languageFolderPath As String)
            Dim dtLanguage As New DataTable
            dtLanguage.Columns.Add("LangID", GetType(Integer))
            dtLanguage.Columns.Add("FormID", GetType(Integer))
            dtLanguage.Columns.Add("TextIndex", GetType(Integer))
            dtLanguage.Columns.Add("LangText", GetType(String))
            If IO.Directory.Exists(languageFolderPath) Then
                For Each languageFile As String In IO.Directory.GetFiles(languageFolderPath, "*.xml")
                    For Each textElement As XElement In XDocument.Load(languageFile).Descendants("Text")
                        dtLanguage.Rows.Add(CInt(textElement.@LangID), CInt(textElement.@FormID), CInt(textElement.@TextIndex), textElement.Value)
                    Next
                Next
            End If
            dtPOSLanguage = dtLanguage
        End Sub

        Public Shared Function GetLanguageText(ByVal formID As Integer, ByVal textIndex As Integer, ByVal defaultText As String) As String
            If dtPOSLanguage Is Nothing Then Return defaultText
            Dim foundRows() As DataRow = dtPOSLanguage.Select("LangID = " & POSLangID & " AND FormID = " & formID & " AND TextIndex = " & textIndex)
            If foundRows.Length = 0 Then Return defaultText
            Return CStr(foundRows(0)("LangText"))
        End Function
    End Class

    Public Class ReceiptPrinterData
        Public PaperWidth As Single
        Public MarginLeft As Integer
    End Class

    ''' <summary>
    ''' The settings the front and the print manager share: read from the program's XML config
    ''' file and from the shop's database.
    ''' </summary>
    Public Class clsUtilData
        Public Shared DepositSaleMode_ConfigSetting As clsUtilData.DepositSaleMode_ConfigSettingData
        Public Shared Property POSShopID As Integer
        Public Shared POSComputerID As Integer
        Public Shared POSCurrentDate As Date
        Public Shared POSShopProperty As DataRow
        Public Shared POSComputerProperty As DataRow
        Public Shared POSKDSSaleModeProperty As DataTable
        Public Shared POSProgramPropertyList As Object
        Public Shared POSCurrentInterface As ShopType
        Public Shared POSMainSystemCompany As MainSystemForCompany
        Public Shared POSReceiptPrinter As ReceiptPrinterData
        Public Shared POSSaveToLogFile As Boolean
        Public Shared POSJobOrderToDBFeature As Integer
        Public Shared POSJobOrderDetailFont As Font = New Font("Tahoma", 10)
        Public Shared POSJobOrderHeaderFont As Font = New Font("Tahoma", 10)
        Public Shared POSJobOrderTransactionNameFont As Font = New Font("Tahoma", 14, FontStyle.Bold)
        Public Shared POSJobOrderCommentFont As Font = New Font("Tahoma", 10, FontStyle.Italic)
        Public Shared POSJobOrderComponentFont As Font = New Font("Tahoma", 9)
        Public Shared POSJobOrderCustomerSummaryFont As Font = New Font("Tahoma", 10)
        Public Shared POSJobOrderPriceSummaryFont As Font = New Font("Tahoma", 10)
        Public Shared POSAssignSeatWhenOrder As Boolean
        Public Shared POSAssignGroupNoWhenOrder As Boolean
        Public Shared POSDisplayPriceAtProductSetParent As Boolean
        Public Shared POSAddProductInProductSetInOrder As Boolean
        Public Shared POSCalculateAllStepProcessTime As Boolean
        Public Shared POSAmountWhenAddOrderType As clsUtilData.AddAmountOrderType
        Public Shared POSOutOfStockType As OutOfStockProduct
        Public Shared POSServiceCharge As Decimal
        Public Shared POSTotalTransactionRoundType As Integer
        Public Shared POSNoDigitForRoundingDecimal As Integer
        Public Shared dtOrderDetailField As DataTable
        Public Shared CurrentCultureString As String = "en-US"
        Public Shared StringFormat_Amount As String = "#,##0.##"
        Public Shared StringFormat_Price As String = "#,##0.00"
        Public Shared StringFormat_Percent As String = "0.##"
        Public Shared StringFormat_Date As String = "dd/MM/yyyy"
        Public Shared StringFormat_Time As String = "HH:mm"
        Public Shared StringFormat_PrintReceiptDate As String = "dd/MM/yyyy"
        Public Shared StringFormat_PrintReceiptTime As String = "HH:mm"
        Public Shared StringFormat_PrintReceiptDateTime As String = "dd/MM/yyyy HH:mm"

        ' Where the other programs listen: the print manager (print jobs kept in the database,
        ' KDS refreshes) and the queue display. The config file's PrintManager and QueueDisplay
        ' elements name them; unset, nothing is sent.
        Public Shared POSPrintManagerAddress As String = ""
        Public Shared POSPrintManagerPort As Integer
        Public Shared POSQueueDisplayAddress As String = ""
        Public Shared POSQueueDisplayPort As Integer

        ' Folder of the log files; the config file's LogFile element names it.
        Private Shared logFolder As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Log")

        ''' <summary>
        ''' Reads the parts of the program's XML config file that the flags ask for.
        ''' </summary>
        Public Shared Sub InitailProgramFrontVariable(ByVal xmlConfigFilePath As String, ByVal loadLogSetting As Boolean, ByVal loadStringFormat As Boolean, ByVal loadReceiptPrinter As Boolean, ByVal loadLanguage As Boolean, ByVal loadJobOrderFont As Boolean)
            Dim config As XElement = XDocument.Load(xmlConfigFilePath).Root
            Dim configElement As XElement

            configElement = config.Element("PrintManager")
            If configElement IsNot Nothing Then
                POSPrintManagerAddress = configElement.@Address
                POSPrintManagerPort = CInt(configElement.@Port)
            End If
            configElement = config.Element("QueueDisplay")
            If configElement IsNot Nothing Then
                POSQueueDisplayAddress = configElement.@Address
                POSQueueDisplayPort = CInt(configElement.@Port)
            End If

            configElement = config.Element("LogFile")
            If loadLogSetting AndAlso configElement IsNot Nothing Then
                POSSaveToLogFile = (configElement.@Save = "1")
                logFolder = IO.Path.Combine(IO.Path.GetDirectoryName(IO.Path.GetFullPath(xmlConfigFilePath)), configElement.@Folder)
            End If

            configElement = config.Element("Format")
            If loadStringFormat AndAlso configElement IsNot Nothing Then
                CurrentCultureString = If(configElement.@Culture, CurrentCultureString)
                StringFormat_Amount = If(configElement.@Amount, StringFormat_Amount)
                StringFormat_Price = If(configElement.@Price, StringFormat_Price)
                StringFormat_Percent = If(configElement.@Percent, StringFormat_Percent)
                StringFormat_Date = If(configElement.@Date, StringFormat_Date)
                StringFormat_Time = If(configElement.@Time, StringFormat_Time)
                StringFormat_PrintReceiptDate = If(configElement.@PrintReceiptDate, StringFormat_PrintReceiptDate)
                StringFormat_PrintReceiptTime = If(configElement.@PrintReceiptTime, StringFormat_PrintReceiptTime)
                StringFormat_PrintReceiptDateTime = If(configElement.@PrintReceiptDateTime, StringFormat_PrintReceiptDateTime)
            End If

            configElement = config.Element("ReceiptPrinter")
            If loadReceiptPrinter AndAlso configElement IsNot Nothing Then
                POSReceiptPrinter = New ReceiptPrinterData
                POSReceiptPrinter.PaperWidth = CSng(configElement.@PaperWidth)
                POSReceiptPrinter.MarginLeft = CInt(configElement.@MarginLeft)
            End If

            configElement = config.Element("Language")
            If loadLanguage AndAlso configElement IsNot Nothing Then
                POSLanguageFunction.POSLangID = CInt(configElement.@ID)
            End If

            configElement = config.Element("JobOrderFont")
            If loadJobOrderFont AndAlso configElement IsNot Nothing Then
                POSJobOrderDetailFont = ReadFont(configElement.Element("Detail"), POSJobOrderDetailFont)
                POSJobOrderHeaderFont = ReadFont(configElement.Element("Header"), POSJobOrderHeaderFont)
                POSJobOrderTransactionNameFont = ReadFont(configElement.Element("TransactionName"), POSJobOrderTransactionNameFont)
                POSJobOrderCommentFont = ReadFont(configElement.Element("Comment"), POSJobOrderCommentFont)
                POSJobOrderComponentFont = ReadFont(configElement.Element("Component"), POSJobOrderComponentFont)
                POSJobOrderCustomerSummaryFont = ReadFont(configElement.Element("CustomerSummary"), POSJobOrderCustomerSummaryFont)
                POSJobOrderPriceSummaryFont = ReadFont(configElement.Element("PriceSummary"), POSJobOrderPriceSummaryFont)
            End If
        End Sub

        ' <Detail Name="Tahoma" Size="10" Bold="1" />; the current font when the element is absent.
        Private Shared Function ReadFont(ByVal fontElement As XElement, ByVal currentFont As Font) As Font
            If fontElement Is Nothing Then Return currentFont
            Return New Font(fontElement.@Name, CSng(fontElement.@Size), If(fontElement.@Bold = "1", FontStyle.Bold, FontStyle.Regular))
        End Function

        ''' <summary>
        ''' Program properties, the company the program is set up for and the columns of the orders.
        ''' </summary>
        Public Shared Sub SetPOSMainProperty(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection)
            POSProgramPropertyList = dbUtil.List("SELECT PropertyID, PropertyValue, PropertyTextValue FROM ProgramProperty", conn)
            Dim dtMainProperty As DataTable = dbUtil.List("SELECT MainSystemCompany FROM POSMainProperty", conn)
            If dtMainProperty.Rows.Count > 0 Then POSMainSystemCompany = CType(dtMainProperty.Rows(0)("MainSystemCompany"), MainSystemForCompany)
            dtOrderDetailField = POSDBSQLFront.POSUtilSQL.GetTableInfo(dbUtil, conn, "OrderDetailFront")
        End Sub

        ''' <summary>
        ''' This computer's row, its receipt printer (unless the config file named one) and its
        ''' job-order-to-database setting. The payment type and programFor do not change what is
        ''' read for printing.
        ''' </summary>
        Public Shared Sub SetPOSComputerPropertyAndPaymentAvailable(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal computerID As Integer, ByVal paymentType As Integer, ByVal programFor As clsUtilData.ProgramFor)
            Dim dtComputer As DataTable = dbUtil.List("SELECT * FROM ComputerName WHERE ComputerID = @p0", conn, computerID)
            If dtComputer.Rows.Count = 0 Then Throw New ArgumentException("Computer " & computerID & " is not in table ComputerName.")
            POSComputerID = computerID
            POSComputerProperty = dtComputer.Rows(0)
            If POSReceiptPrinter Is Nothing Then
                POSReceiptPrinter = New ReceiptPrinterData
                POSReceiptPrinter.PaperWidth = CSng(POSComputerProperty("ReceiptPaperWidth"))
                POSReceiptPrinter.MarginLeft = CInt(POSComputerProperty("ReceiptMarginLeft"))
            End If
            POSJobOrderToDBFeature = CInt(POSComputerProperty("JobOrderToDBFeature"))
        End Sub

        Public Shared Sub SetShopPropertyAndOperateTimeVAT(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal computerID As Integer)
            Dim dtShop As DataTable = dbUtil.List("SELECT * FROM ShopProperty WHERE ShopID = @p0", conn, shopID)
            If dtShop.Rows.Count = 0 Then Throw New ArgumentException("Shop " & shopID & " is not in table ShopProperty.")
            POSShopID = shopID
            POSShopProperty = dtShop.Rows(0)
            POSCurrentInterface = CType(POSShopProperty("ShopType"), ShopType)
            POSAssignSeatWhenOrder = CBool(POSShopProperty("AssignSeatWhenOrder"))
            POSAssignGroupNoWhenOrder = CBool(POSShopProperty("AssignGroupNoWhenOrder"))
            POSDisplayPriceAtProductSetParent = CBool(POSShopProperty("DisplayPriceAtProductSetParent"))
            POSAddProductInProductSetInOrder = CBool(POSShopProperty("AddProductInProductSetInOrder"))
            POSCalculateAllStepProcessTime = CBool(POSShopProperty("CalculateAllStepProcessTime"))
            DepositSaleMode_ConfigSetting = New DepositSaleMode_ConfigSettingData
            Dim dtDeposit As DataTable = dbUtil.List("SELECT PrinterIDForJobOrder, PrintDepositDetailInJobOrder FROM DepositSaleModeConfig WHERE ShopID = @p0", conn, shopID)
            If dtDeposit.Rows.Count > 0 Then
                DepositSaleMode_ConfigSetting.PrinterIDForJobOrder = CStr(dtDeposit.Rows(0)("PrinterIDForJobOrder")).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                DepositSaleMode_ConfigSetting.PrintDepositDetailInJobOrder = CInt(dtDeposit.Rows(0)("PrintDepositDetailInJobOrder"))
            End If
        End Sub

        Public Shared Sub SetShopPropertyAndOperateTimeVAT(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal computerID As Integer, ByVal programFor As clsUtilData.ProgramFor)
            SetShopPropertyAndOperateTimeVAT(dbUtil, conn, shopID, computerID)
        End Sub

        Public Shared Function RetrieveReceiptHeaderOrFooterString(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal textInLine As String, ByVal computerProperty As DataRow) As String
            ' A header or footer line prints as it is stored.
            Return textInLine
        End Function

        ''' <summary>
        ''' Appends a line to the job-order log of the day, one file per suffix
        ''' (JobOrder_yyyyMMdd_Front.log, ..._FromPrintManager.log).
        ''' </summary>
        Public Shared Sub WriteJobOrderToLogFile(ByVal message As String, ByVal extraText As String, ByVal logFileExtName As String)
            AppendLog("JobOrder_" & Date.Now.ToString("yyyyMMdd") & logFileExtName & ".log", message, extraText)
        End Sub

        Public Shared Sub WriteDataToLogFile(ByVal message As String, ByVal extraText As String)
            AppendLog("POS_" & Date.Now.ToString("yyyyMMdd") & ".log", message, extraText)
        End Sub

        Private Shared Sub AppendLog(ByVal fileName As String, ByVal message As String, ByVal extraText As String)
            IO.Directory.CreateDirectory(logFolder)
            IO.File.AppendAllText(IO.Path.Combine(logFolder, fileName), Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message & extraText & Environment.NewLine)
        End Sub

        Public Enum AddAmountOrderType
            AddNewRecord = 1
        End Enum

        Public Class DepositSaleMode_ConfigSettingData
            Public PrintDepositDetailInJobOrder As Integer
            Public PrinterIDForJobOrder As String() = {}
        End Class

        Public Enum ProgramFor
            PrintManager = 2
        End Enum
    End Class

End Namespace
