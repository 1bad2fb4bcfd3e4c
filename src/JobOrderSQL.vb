Imports MySql.Data.MySqlClient
Imports POSDBSQLFront
Imports POSMySQL.POSControl

''' <summary>
''' The job-order printer's SQL: printers, orders for print, the temp printer-detail tables,
''' saved print jobs, KDS processes, printer redirects, the order book and staff logins.
''' </summary>
Public Module JobOrderSQL
    Public Sub CheckAndAddUseFontTypeForPrintJobOrderLineDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection)
        ' Databases made before fonts could be chosen per line lack the UseFontType column.
        If POSUtilSQL.IsTableExist(dbUtil, conn, "PrintJobOrderLineDetail") = False Then Exit Sub
        If POSUtilSQL.GetTableInfo(dbUtil, conn, "PrintJobOrderLineDetail").Select("Field = 'UseFontType'").Length > 0 Then Exit Sub
        dbUtil.Execute("ALTER TABLE PrintJobOrderLineDetail ADD UseFontType INT NOT NULL DEFAULT 0", conn)
    End Sub

    Public Function GetPrintJobOrderFieldData(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection) As DataTable
        Return POSUtilSQL.GetTableInfo(dbUtil, conn, "PrintJobOrderDetail")
    End Function

    Public Function GetDeliveryConfigSettingForPrint(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection) As DataTable
        Throw New NotImplementedException("P-FORMS")
    End Function

    Public Function GetPrinterTemperaryReDirectTo(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal isForKDS As Integer, ByVal withStaffDetail As Boolean) As DataTable
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Function GetLastTemperaryReDirectToPrinterID(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal isForKDS As Integer) As Integer
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Sub ResetPrinterTemperaryReDirectTo(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal isForKDS As Integer, ByVal productLevelID As Integer)
        Throw New NotImplementedException("P-KDS")
    End Sub

    Public Sub SetPrinterTemperaryReDirectTo(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal isForKDS As Integer, ByVal productLevelID As Integer, ByVal toPrinterID As Integer, ByVal staffID As Integer, ByVal updateDateTime As String)
        Throw New NotImplementedException("P-KDS")
    End Sub

    Public Sub InsertPrinterTemperaryReDirectToHistory(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal isForKDS As Integer, ByVal productLevelID As Integer, ByVal toPrinterID As Integer, ByVal isSetRedirect As Integer, ByVal staffID As Integer, ByVal historyDateTime As String)
        Throw New NotImplementedException("P-KDS")
    End Sub

    Public Function GetAllKDSOrderProcessForRedirectToPrint(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal saleDate As String) As DataTable
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Function GetPrinterDeviceName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal printerID As Integer) As String
        Dim dtPrinter As DataTable = dbUtil.List("SELECT PrinterDeviceName FROM Printers WHERE PrinterID = @p0", conn, printerID)
        If dtPrinter.Rows.Count = 0 Then Return ""
        Return CStr(dtPrinter.Rows(0)("PrinterDeviceName"))
    End Function

    Public Function GetComputerPrinterName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal computerID As Integer) As String
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetComputerName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal computerID As Integer) As String
        Throw New NotImplementedException("P-REPRINT")
    End Function

    Public Function GetCheckerPrinterIDForComputer(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal computerID As Integer) As String
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function IsComputerMobileOriOrder(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal computerID As Integer) As Boolean
        Throw New NotImplementedException("P-DBMODE")
    End Function

    Public Function GetPrinterList(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal printerID As Integer) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetPrinterDetailFronPrinterName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal printerName As String()) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetGroupOfPrinterName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal printerNameList As String) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function ListGroupOfPrinterDeviceName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal printerIDList As String, ByVal hasPrinterFromPrintByTableZone As Boolean, ByVal tableID As Integer) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function ListPrinterSummaryByComputer(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal computerID As Integer, ByVal summaryType As Integer) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function ListRedictPrinterFromTablePrinter(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetSeatName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal seatID As Integer) As DataTable
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Function GetStaffDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal staffIDList As String) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function IsLoginGrant(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal staffCode As String, ByVal password As String) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function IsStaffCanAccessThisShop(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal staffRoleID As Integer, ByVal shopID As Integer) As Boolean
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Sub UpdateZeroSaleModeInOrderToDineInSaleMode(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer)
        Throw New NotImplementedException("P-SUBMIT")
    End Sub

    Public Function GetTransactionQueueNo(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal isFromTempTable As Boolean) As String
        Throw New NotImplementedException("P-REPRINT")
    End Function

    Public Function GetNameAndNumberOfCustomer(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal isFrontTable As Boolean) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetTransactionNameAndMemberCode(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetTableNoForTransaction(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetTableZoneAndName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal tableID As Integer) As DataTable
        Throw New NotImplementedException("P-FORMS")
    End Function

    Public Function GetMemberReligionForHospital(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal memberDiscountID As Integer) As DataTable
        Throw New NotImplementedException("P-FORMS")
    End Function

    Public Function GetMoveTableFromTransactionDetailFromMoveToTransaction(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal moveToTransID As Integer, ByVal moveToComputerID As Integer, ByVal moveOrderIDList As String, ByVal isFromTempTable As Boolean) As DataTable
        Throw New NotImplementedException("P-REPRINT")
    End Function

    Public Function GetTransactionTotalPriceAndDiscountDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderIDList As String, ByVal isFromTempTable As Boolean, ByVal dataFromDepositOrder As Boolean) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetNoOfSubmitOrderFromTransaction(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal isFromTempTable As Boolean) As Integer
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Sub UpdateNoOfSubmitOrderFromTransaction(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal isFromTempTable As Boolean)
        Throw New NotImplementedException("P-SUBMIT")
    End Sub

    Public Function GetMaxOrderNumberInOrderBookRecord(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer) As Integer
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Sub InsertNewBookOrder(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transaction As MySqlTransaction, ByVal orderDetailID As Integer, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderBookNo As String, ByVal orderNumber As Integer)
        Throw New NotImplementedException("P-SUBMIT")
    End Sub

    Public Sub DeleteExistBookOrder(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal orderDetailID As Integer, ByVal transID As Integer, ByVal computerID As Integer)
        Throw New NotImplementedException("P-SUBMIT")
    End Sub

    Public Function GetListOfOrderDetailID(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal statusList As String) As String
        Throw New NotImplementedException("P-REPRINT")
    End Function

    Public Function GetOrderDetailIDFromOrderLink(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal isFromFrontTable As Boolean) As DataTable
        Throw New NotImplementedException("P-REPRINT")
    End Function

    Public Function GetProductForUpdateOutOfStockProduct(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal whereProductID As String) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetProductSetFromFlexibleProductForHospital(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal productID As Integer) As DataTable
        Throw New NotImplementedException("P-FORMS")
    End Function

    Public Function GetSelectComponentForPrint(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailID As Integer, ByVal productID As Integer, ByVal saleMode As Integer, ByVal saleDate As Date, ByVal flag As Boolean, ByVal isFromTempTable As Boolean) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetReprintHeaderText(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal frontFunctionID As Integer, ByVal shopID As Integer) As String
        Throw New NotImplementedException("P-REPRINT")
    End Function

    Public Sub UpdateNoReprintOrder(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal noReprint As Integer, ByVal isFromTempTable As Boolean, ByVal isEditWithPromotionCard As Boolean)
        Throw New NotImplementedException("P-REPRINT")
    End Sub

    Public Sub InsertReprintOrderHistory(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailID As Integer, ByVal tableID As Integer, ByVal productID As Integer, ByVal productName As String, ByVal amount As Decimal, ByVal reprintComputerID As Integer, ByVal staffID As Integer, ByVal reprintDateTime As String, ByVal frontFunctionID As Integer)
        Throw New NotImplementedException("P-REPRINT")
    End Sub

    Public Function ListOfOrderForPrint(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal printToKitchen As Integer, ByVal kioskIsExpressKitchen As Boolean, ByVal orderFromComID As Integer) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Sub InsertAllTransactionDataIntoPrinterDetailTemp(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal printerIDList As String(), isFromTempTable As Boolean, processID As String, kdsStepList As String, kdsID As Integer, isForKDS As Boolean, option2 As Boolean, orderFromComID As Integer, secondIDList As String(), forPrintKDSType As Integer)
        Throw New NotImplementedException("P-SUBMIT")
    End Sub

    Public Sub CheckAndRemoveNotPrintMelnevexDeliveryInPrinterDetailTemp(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal isFromTempTable As Boolean, ByVal shopID As Integer)
        Throw New NotImplementedException("P-FORMS")
    End Sub

    Public Sub DeleteDataInPrinterDetailTemp(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal printFromComputerID As Integer)
        Throw New NotImplementedException("P-SUBMIT")
    End Sub

    Public Sub DropTablePrintOrderDetailTemp(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal orderFromComID As Integer)
        Throw New NotImplementedException("P-SUBMIT")
    End Sub

    Public Function GetOrderForPrint(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal recordInOrderBook As Integer, ByVal hasCheckerSystem As Integer, ByVal displayPriceAtProductSetParent As Boolean, ByVal assignSeatWhenOrder As Boolean, ByVal assignGroupNoWhenOrder As Boolean, ByVal orderFromComID As Integer, ByRef dtOrderHeader As DataTable, ByRef dtOrderCommentOrKDS As DataTable, ByVal isSplitTransaction As Boolean, ByVal hasPrinterFromPrintByTableZone As Boolean, ByVal groupNoOrPropertyValue As Integer, ByVal isFromTempTable As Boolean, ByVal includeSummary As Boolean, ByVal printToKitchen As Integer, ByVal flag As Boolean, ByVal dtOrderDetailField As DataTable) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetOrderForPrintSummaryPrice(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderIDList As String, ByVal dtCustomerPriceAndDiscount As DataTable, ByVal includeComment As Integer, ByVal isCombineProduct As Boolean, ByVal notIncludeOrderForPrinterID As String, ByVal summaryAmountForPrinterID As String, ByVal includeOrderComment As Boolean, ByVal displayPriceAtProductSetParent As Boolean, ByVal assignGroupNoWhenOrder As Boolean, ByVal isFromTempTable As Boolean, ByVal orderFromComID As Integer, ByVal dataFromDepositOrder As Boolean, ByVal dtOrderDetailField As DataTable) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetOrderForDisplayInSelectOwnPrinter(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetOrderForPrintToHospital(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal isFrontTable As Boolean, ByRef dtComponent As DataTable, ByRef dtUdOption As DataTable) As DataTable
        Throw New NotImplementedException("P-FORMS")
    End Function

    Public Function GetSummaryPriceHeaderFooter(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal headerFooterType As Integer) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Sub UpdateOrderStaffComIDAndOrderPrintStatusAndSubmitTime(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transaction As MySqlTransaction, ByVal orderDetailIDs As Integer(), transID As Integer, computerID As Integer, orderStaffID As Integer, orderFromComID As Integer, orderFromTableID As Integer, orderPrintStatus As Integer, submitOrderTime As String, skipPrintOrder As Boolean, calculateAllStepProcess As Boolean, printToKitchen As Integer, updateDataInDepositOrderTable As Boolean)
        Throw New NotImplementedException("P-SUBMIT")
    End Sub

    Public Sub UpdatePrinterIDForPrintOrder(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transaction As MySqlTransaction, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal printerIDList As String, ByVal printGroup As Integer, ByVal updateDataInDepositOrderTable As Boolean)
        Throw New NotImplementedException("P-SUBMIT")
    End Sub

    Public Function GetOrderIDNotAlreadyInKDSOrderProcessDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByRef newOrderDetailIDs As Integer()) As String
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Function GetAllOrderIDInKDSOrderProcessDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer) As String
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Sub InsertKDSRefreshData(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal fromComputerID As String, ByVal refreshKDSIDList As String, ByVal refreshType As Integer, ByVal submitDateTime As String)
        Throw New NotImplementedException("P-KDS")
    End Sub

    Public Function GetKDSOrderProcessForAutoPrint(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderProcessDetailIDList As String) As DataTable
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Sub UpdatePrinterIDInKDSOrderProcessDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderProcessDetailIDList As String, ByVal kdsStep As Integer, ByVal toPrinterID As Integer)
        Throw New NotImplementedException("P-KDS")
    End Sub

    Public Function GetKDSProcessHeader(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal processIDList As String, ByVal isFromTempTable As Boolean) As DataTable
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Function GetKDSOrderForPrint(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal processIDList As String, ByVal kdsStepList As String, ByVal kdsID As Integer, ByVal orderDetailIDList As String, ByVal isFromTempTable As Boolean, ByVal printFromComputerID As Integer) As DataTable
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Function GetKDSPrintJobOrderDetailForPrint(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal printDateTime As Date, ByVal isFrontTable As Boolean) As DataTable
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Sub MovePrintKDSJobOrderDetailToRealTable(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transaction As MySqlTransaction, ByVal dtKDSPrintJobOrderField As DataTable, ByVal transID As Integer, ByVal computerID As Integer, ByVal printNoList As String, ByVal printDateTime As String, ByVal serverDateTime As String, ByVal printComputerID As Integer, ByVal printStatus As Integer)
        Throw New NotImplementedException("P-KDS")
    End Sub

    Public Sub DeleteFinishPrintKDSJobOrderDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal printNoList As String)
        Throw New NotImplementedException("P-KDS")
    End Sub

    Public Function GetPrintJobOrderPrintNo(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal saleDate As Date, ByVal isForKDS As Boolean) As Integer
        Throw New NotImplementedException("P-DBMODE")
    End Function

    Public Function GenerateStringForAddPrintJobOrderLineDetail(ByVal transID As Integer, ByVal computerID As Integer, ByVal printNo As Integer, ByVal lineNo As Integer, ByVal printAtLeft As String, ByVal printAtCenter As String, ByVal printAtRight As String, ByVal extraText As String, ByVal lineType As Integer, ByVal useFontType As Integer, ByVal isPrintRedColor As Integer, ByVal isPrintSummary As Integer, ByVal printerID As Integer, ByVal printerName As String, ByVal printerProperty As String, ByVal saleDate As String) As String
        Throw New NotImplementedException("P-DBMODE")
    End Function

    Public Function GenerateStringForAddPrintJobOrder(ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailID As Integer, ByVal printNo As Integer, ByVal isPrintSummary As Integer, ByVal insertDateTime As String, ByVal saleDate As String, ByVal orderFromComID As Integer, ByVal printStatus As Integer) As String
        Throw New NotImplementedException("P-DBMODE")
    End Function

    Public Function GenerateStringForAddKDSPrintJobOrder(ByVal dtKDSPrintJobOrderField As DataTable, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailID As Integer, ByVal kdsProcessID As Integer, ByVal kdsStep As Integer, ByVal kdsID As Integer, ByVal printNo As Integer, ByVal printKDSType As Integer, ByVal saleMode As Integer, ByVal saleModeName As String, ByVal productHeader As String, ByVal productName As String, ByVal productComment As String, ByVal productSetType As Integer, ByVal orderLinkID As Integer, ByVal amount As Decimal, ByVal kdsDate As String, ByVal kdsStartTime As String, ByVal kdsFinishTime As String, ByVal processStartTime As String, ByVal processFinishTime As String, ByVal processMinute As Integer, ByVal displayTableName As String, ByVal seatNo As String, ByVal kdsOrderNo As Integer, ByVal kdsStatus As Integer, ByVal printStaffName As String, ByVal insertDateTime As String, ByVal printerID As Integer, ByVal printerName As String, ByVal printerProperty As String, ByVal orderFromComID As Integer, ByVal printStatus As Integer) As String
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Sub AddDataIntoPrintJobLineDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal valuesSQL As String)
        Throw New NotImplementedException("P-DBMODE")
    End Sub

    Public Sub AddDataIntoPrintJobDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal valuesSQL As String)
        Throw New NotImplementedException("P-DBMODE")
    End Sub

    Public Sub AddDataIntoKDSPrintJobDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal dtKDSPrintJobOrderField As DataTable, ByVal valuesSQL As String)
        Throw New NotImplementedException("P-KDS")
    End Sub

    Public Function GetAllTransactionPrintNoInJobOrderDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal computerIDList As String, ByVal saleDate As Date) As DataTable
        Throw New NotImplementedException("P-DBMODE")
    End Function

    Public Function GetAllTransactionPrintJobOrderDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal computerIDList As String, ByVal saleDate As Date) As DataTable
        Throw New NotImplementedException("P-DBMODE")
    End Function

    Public Function GetPrintJobOrderLineDetailForPrint(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal isFrontTable As Boolean, ByVal printerID As Integer, ByVal printDateTime As Date, ByVal flag As Boolean, ByVal groupOfPrintNo As String) As DataTable
        Throw New NotImplementedException("P-DBMODE")
    End Function

    Public Function GetPrintJobOrderDetailForPrintHospitalForm(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal isFrontTable As Boolean, ByVal printDateTime As Date, ByVal flag As Boolean, ByVal groupOfPrintNo As String) As DataTable
        Throw New NotImplementedException("P-FORMS")
    End Function

    Public Function GetPrintJobOrderLineDetailForPrintHospitalForm(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal printNo As String, ByVal isFrontTable As Boolean) As DataTable
        Throw New NotImplementedException("P-FORMS")
    End Function

    Public Sub UpdatePrinterNameInPrintJobOrderLineDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal isFrontTable As Boolean, ByVal groupOfPrintNo As String, ByVal printerName As String)
        Throw New NotImplementedException("P-DBMODE")
    End Sub

    Public Sub MovePrintJobOrderDetailToRealTable(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transaction As MySqlTransaction, ByVal dtPrintJobOrderField As DataTable, ByVal transID As Integer, ByVal computerID As Integer, ByVal printNoList As String, ByVal printDateTime As String, ByVal serverDateTime As String, ByVal printComputerID As Integer, ByVal printStatus As Integer)
        Throw New NotImplementedException("P-DBMODE")
    End Sub

    Public Sub UpdatePrintJobOrderStatus(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transaction As MySqlTransaction, ByVal transID As Integer, ByVal computerID As Integer, ByVal printNoList As String, ByVal printStatus As Integer, ByVal isFrontTable As Boolean, ByVal isForKDS As Boolean)
        Throw New NotImplementedException("P-DBMODE")
    End Sub

    Public Sub InsertPrintJobOrderRecordLog(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal printNoList As String, ByVal printDateTime As String, ByVal printComputerID As Integer, ByVal isForKDS As Boolean)
        Throw New NotImplementedException("P-DBMODE")
    End Sub

    Public Function ListTransactionInPrintJobOrderLineDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer, ByVal saleDate As Date, ByVal isFrontTable As Boolean) As DataTable
        Throw New NotImplementedException("P-DBMODE")
    End Function

    Public Function GetMaxPrintNoRecord(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer) As Integer
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Sub InsertOrderPrintNoRecord(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailID As Integer, ByVal printRecordNo As Integer)
        Throw New NotImplementedException("P-SUBMIT")
    End Sub

    Public Function GetPrintNoRecordForPrintOrder(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal orderDetailIDList As String, ByVal isTempTable As Boolean) As DataTable
        Throw New NotImplementedException("P-REPRINT")
    End Function

    Public Sub SendMessageToPrintManager(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal computerID As Integer, ByVal fromComputerID As Integer, ByVal fromStaffID As Integer, ByVal tableID As Integer, ByVal noteForPrint As String)
        Throw New NotImplementedException("P-DBMODE")
    End Sub
End Module
