' Stand-in for the vendor's FrontUtil assembly: the front's shared settings (clsUtilData), language texts and log files.
' It holds only the members that POSPrintJobOrder calls.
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

    Public Class POSLanguageFunction
        Public Shared POSLangID As Integer
        Public Shared dtPOSLanguage As DataTable
        Public Shared Sub SetLanguageXMLFile(languageFolderPath As String)
            Throw New NotImplementedException("P-CORE")
        End Sub

        Public Shared Function GetLanguageText(formID As Integer, textIndex As Integer, defaultText As String) As String
            Throw New NotImplementedException("P-CORE")
        End Function
    End Class

    Public Class ReceiptPrinterData
        Public PaperWidth As Single
        Public MarginLeft As Integer
    End Class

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
        Public Shared POSJobOrderDetailFont As Font
        Public Shared POSJobOrderHeaderFont As Font
        Public Shared POSJobOrderTransactionNameFont As Font
        Public Shared POSJobOrderCommentFont As Font
        Public Shared POSJobOrderComponentFont As Font
        Public Shared POSJobOrderCustomerSummaryFont As Font
        Public Shared POSJobOrderPriceSummaryFont As Font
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
        Public Shared CurrentCultureString As String
        Public Shared StringFormat_Amount As String
        Public Shared StringFormat_Price As String
        Public Shared StringFormat_Percent As String
        Public Shared StringFormat_Date As String
        Public Shared StringFormat_Time As String
        Public Shared StringFormat_PrintReceiptDate As String
        Public Shared StringFormat_PrintReceiptTime As String
        Public Shared StringFormat_PrintReceiptDateTime As String
        Public Shared Sub InitailProgramFrontVariable(xmlConfigFilePath As String, flag1 As Boolean, flag2 As Boolean, flag3 As Boolean, flag4 As Boolean, flag5 As Boolean)
            Throw New NotImplementedException("P-CORE")
        End Sub

        Public Shared Sub SetPOSMainProperty(dbUtil As CDBUtil, conn As MySqlConnection)
            Throw New NotImplementedException("P-CORE")
        End Sub

        Public Shared Sub SetPOSComputerPropertyAndPaymentAvailable(dbUtil As CDBUtil, conn As MySqlConnection, computerID As Integer, mode As Integer, programFor As clsUtilData.ProgramFor)
            Throw New NotImplementedException("P-CORE")
        End Sub

        Public Shared Sub SetShopPropertyAndOperateTimeVAT(dbUtil As CDBUtil, conn As MySqlConnection, shopID As Integer, computerID As Integer)
            Throw New NotImplementedException("P-CORE")
        End Sub

        Public Shared Sub SetShopPropertyAndOperateTimeVAT(dbUtil As CDBUtil, conn As MySqlConnection, shopID As Integer, computerID As Integer, programFor As clsUtilData.ProgramFor)
            Throw New NotImplementedException("P-CORE")
        End Sub

        Public Shared Function RetrieveReceiptHeaderOrFooterString(dbUtil As CDBUtil, conn As MySqlConnection, textInLine As String, computerProperty As DataRow) As String
            Throw New NotImplementedException("P-SUBMIT")
        End Function

        Public Shared Sub WriteJobOrderToLogFile(message As String, extraText As String, logFileExtName As String)
            Throw New NotImplementedException("P-CORE")
        End Sub

        Public Shared Sub WriteDataToLogFile(message As String, extraText As String)
            Throw New NotImplementedException("P-CORE")
        End Sub


        Public Enum AddAmountOrderType
            AddNewRecord = 1
        End Enum

        Public Class DepositSaleMode_ConfigSettingData
            Public PrintDepositDetailInJobOrder As Integer
            Public PrinterIDForJobOrder As String()
        End Class

        Public Enum ProgramFor
            PrintManager = 2
        End Enum
    End Class

End Namespace
