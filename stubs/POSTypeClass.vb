' Stand-in for the vendor's POSTypeClass assembly: shared enums and small data classes.
' It holds only the members that POSPrintJobOrder calls.

Namespace POSTypeClass

    ''' <summary>
    ''' A printer redirect: the orders of one printer (or of the KDS) go to another printer.
    ''' </summary>
    Public Class Data_RedirectPrinterTo
        Public ProductLevelID As Integer
        Public IsForKDS As Integer
        Public FromPrinterID As Integer
        Public ToPrinterID As Integer
        Public ToPrinterName As String
        Public UpdateDate As Date
        Public StaffID As Integer
        Public StaffCode As String
        Public StaffFirstName As String
        Public StaffLastName As String

        Public Shared Function NewRedirectPrinter(ByVal productLevelID As Integer, ByVal isForKDS As Integer, ByVal fromPrinterID As Integer, ByVal toPrinterID As Integer, ByVal toPrinterName As String, ByVal updateDate As Date, ByVal staffID As Integer, ByVal staffCode As String, ByVal staffFirstName As String, ByVal staffLastName As String) As Data_RedirectPrinterTo
            Dim redirect As New Data_RedirectPrinterTo
            redirect.ProductLevelID = productLevelID
            redirect.IsForKDS = isForKDS
            redirect.FromPrinterID = fromPrinterID
            redirect.ToPrinterID = toPrinterID
            redirect.ToPrinterName = toPrinterName
            redirect.UpdateDate = updateDate
            redirect.StaffID = staffID
            redirect.StaffCode = staffCode
            redirect.StaffFirstName = staffFirstName
            redirect.StaffLastName = staffLastName
            Return redirect
        End Function
    End Class

    Public Enum KDSType
        ForDelivery = 2
    End Enum

    Public Enum MainSystemForCompany
        MainForCoffeeShop = 1
        RestaurantOnly = 0
        RestaurantType = 0
        Company_Elvatia = 2
        CalvoTor = 3
        CZ = 4
        BriviDex = 5
        MELBEVEX = 6
    End Enum

    Public Enum OrderStatus
        Cancel = 3
        OrderReturn = 4
    End Enum

    Public Enum OutOfStockProduct
        Check = 1
    End Enum

    ' An order's print status (OrderDetailFront.OrderPrintStatus).
    Public Enum POSOrderStatus
        WaitPrintToKitchen = 0
        FinishPrintToKitchen = 1
    End Enum

    ' Move-table slips, as the front function IDs the reprint compares: 10 and 13 (the move of
    ' orders and of a table, EnumFrontEndBackEndFunctionID) print the moved orders and their
    ' price summaries, 8 and 11 only a heading for each printer.
    Public Enum POSTransactionType
        MoveAllTableWithPrice = 13
        MovePartialTableWithPrice = 10
        MoveAllTableNoPrice = 11
        MovePartialTableNoPrice = 8
    End Enum

    ''' <summary>
    ''' One line of a slip handed to a client that prints it itself: its kind (PrintLineType),
    ''' its texts, font and colour. A value: the library reuses one variable for every line and
    ''' marks it not to be added, which must leave the lines already added as they are.
    ''' </summary>
    Public Structure PrintDataListToPrinter_Data
        Public Const LINETYPE_LEFT As Integer = 1
        Public Const LINETYPE_CENTER As Integer = 2
        Public Const LINETYPE_ACROSSPAGE As Integer = 3
        Public Const LINETYPE_2COLUMN As Integer = 4
        Public Const LINETYPE_3COLUMN As Integer = 5
        Public Const LINETYPE_DOTLINE As Integer = 6
        Public Const LINETYPE_BLANKLINE As Integer = 7
        Public Const LINETYPE_BARCODE As Integer = 8

        Public PrintLineType As Integer
        Public LeftText As String
        Public CenterText As String
        Public RightText As String
        Public PrintFont As Font
        Public IsRedColor As Boolean

        Private Shared Function NewLine(ByVal lineType As Integer, ByVal leftText As String, ByVal centerText As String, ByVal rightText As String, ByVal font As Font, ByVal isRedColor As Boolean) As PrintDataListToPrinter_Data
            Dim line As New PrintDataListToPrinter_Data
            line.PrintLineType = lineType
            line.LeftText = leftText
            line.CenterText = centerText
            line.RightText = rightText
            line.PrintFont = font
            line.IsRedColor = isRedColor
            Return line
        End Function

        Public Shared Function NewPrintReceiptDataForPrintLeft(ByVal text As String, ByVal font As Font, ByVal isRedColor As Boolean) As PrintDataListToPrinter_Data
            Return NewLine(LINETYPE_LEFT, text, "", "", font, isRedColor)
        End Function

        Public Shared Function NewPrintReceiptDataForPrintCenter(ByVal text As String, ByVal font As Font, ByVal isRedColor As Boolean) As PrintDataListToPrinter_Data
            Return NewLine(LINETYPE_CENTER, "", text, "", font, isRedColor)
        End Function

        Public Shared Function NewPrintReceiptDataForPrintAcrossPage(ByVal text As String, ByVal font As Font) As PrintDataListToPrinter_Data
            Return NewLine(LINETYPE_ACROSSPAGE, text, "", "", font, False)
        End Function

        Public Shared Function NewPrintReceiptDataFor2Column(ByVal leftText As String, ByVal rightText As String, ByVal font As Font) As PrintDataListToPrinter_Data
            Return NewLine(LINETYPE_2COLUMN, leftText, "", rightText, font, False)
        End Function

        Public Shared Function NewPrintReceiptDataFor3Column(ByVal leftText As String, ByVal centerText As String, ByVal rightText As String, ByVal font As Font) As PrintDataListToPrinter_Data
            Return NewLine(LINETYPE_3COLUMN, leftText, centerText, rightText, font, False)
        End Function

        Public Shared Function NewPrintReceiptDataForDotLine(ByVal font As Font) As PrintDataListToPrinter_Data
            Return NewLine(LINETYPE_DOTLINE, "", "", "", font, False)
        End Function

        Public Shared Function NewPrintReceiptDataForBlankLine(ByVal font As Font) As PrintDataListToPrinter_Data
            Return NewLine(LINETYPE_BLANKLINE, "", "", "", font, False)
        End Function

        Public Shared Function NewPrintReceiptDataForPrintBarCode(ByVal barcodeText As String, ByVal font As Font) As PrintDataListToPrinter_Data
            Return NewLine(LINETYPE_BARCODE, barcodeText, "", "", font, False)
        End Function
    End Structure

    Public Enum ProductSetType
        FlexibleProduct = 7
        AdditionalProduct = -2
        SingleProductInSelectProductForFree = 10
    End Enum

    Public Enum RoundTo
        TW_0_01 = 1
    End Enum

    Public Enum SaleMode
        WaitFood = 2
        DepositSaleMode = 4
    End Enum

    Public Enum ShopType
        Restaurant = 1
        FastFood = 2
        FastFoodType = 2
        CounterType = 2
        MainCounter = 1
        Traditional = 4
        BowlingAndBilliard = 5
        Bowling = 5
        BarShop = 6
        KTV = 7
        Table = 1
        TakeAway = 2
        Retail = 3
    End Enum

End Namespace
