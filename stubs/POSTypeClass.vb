' Stand-in for the vendor's POSTypeClass assembly: shared enums and small data classes.
' It holds only the members that POSPrintJobOrder calls.

Namespace POSTypeClass

    Public Class Data_RedirectPrinterTo
        Public Shared Function NewRedirectPrinter(productLevelID As Integer, isForKDS As Integer, fromPrinterID As Integer, toPrinterID As Integer, toPrinterName As String, updateDate As Date, staffID As Integer, staffCode As String, staffFirstName As String, staffLastName As String) As Data_RedirectPrinterTo
            Throw New NotImplementedException("P-KDS")
        End Function
    End Class

    Public Enum KDSType
        ForDelivery = 0
    End Enum

    Public Enum MainSystemForCompany
        MainForCoffeeShop = 0
        RestaurantOnly = 1
        RestaurantType = 2
        Company_Elvatia = 3
        CalvoTor = 4
        CZ = 5
        BriviDex = 6
        MELBEVEX = 7
    End Enum

    Public Enum OrderStatus
        Cancel = 0
        OrderReturn = 1
    End Enum

    Public Enum OutOfStockProduct
        Check = 0
    End Enum

    Public Enum POSOrderStatus
        WaitPrintToKitchen = 0
        FinishPrintToKitchen = 1
    End Enum

    Public Enum POSTransactionType
        MoveAllTableWithPrice = 0
        MovePartialTableWithPrice = 1
        MoveAllTableNoPrice = 2
        MovePartialTableNoPrice = 3
    End Enum

    Public Class PrintDataListToPrinter_Data
        Public PrintLineType As Integer
        Public Shared Function NewPrintReceiptDataForPrintLeft(text As String, font As Font, isRedColor As Boolean) As PrintDataListToPrinter_Data
            Throw New NotImplementedException("P-DBMODE")
        End Function

        Public Shared Function NewPrintReceiptDataForPrintCenter(text As String, font As Font, isRedColor As Boolean) As PrintDataListToPrinter_Data
            Throw New NotImplementedException("P-DBMODE")
        End Function

        Public Shared Function NewPrintReceiptDataForPrintAcrossPage(text As String, font As Font) As PrintDataListToPrinter_Data
            Throw New NotImplementedException("P-DBMODE")
        End Function

        Public Shared Function NewPrintReceiptDataFor2Column(leftText As String, rightText As String, font As Font) As PrintDataListToPrinter_Data
            Throw New NotImplementedException("P-DBMODE")
        End Function

        Public Shared Function NewPrintReceiptDataFor3Column(leftText As String, centerText As String, rightText As String, font As Font) As PrintDataListToPrinter_Data
            Throw New NotImplementedException("P-DBMODE")
        End Function

        Public Shared Function NewPrintReceiptDataForDotLine(font As Font) As PrintDataListToPrinter_Data
            Throw New NotImplementedException("P-DBMODE")
        End Function

        Public Shared Function NewPrintReceiptDataForBlankLine(font As Font) As PrintDataListToPrinter_Data
            Throw New NotImplementedException("P-DBMODE")
        End Function

        Public Shared Function NewPrintReceiptDataForPrintBarCode(barcodeText As String, font As Font) As PrintDataListToPrinter_Data
            Throw New NotImplementedException("P-DBMODE")
        End Function
    End Class

    Public Enum ProductSetType
        FlexibleProduct = 7
        AdditionalProduct = -2
        SingleProductInSelectProductForFree = 10
    End Enum

    Public Enum RoundTo
        TW_0_01 = 0
    End Enum

    Public Enum SaleMode
        WaitFood = 0
        DepositSaleMode = 1
    End Enum

    Public Enum ShopType
        Restaurant = 0
        FastFood = 1
        FastFoodType = 2
        CounterType = 3
        MainCounter = 4
        Traditional = 5
        BowlingAndBilliard = 6
        Bowling = 7
        BarShop = 8
        KTV = 9
        Table = 10
        TakeAway = 11
        Retail = 12
    End Enum

End Namespace
