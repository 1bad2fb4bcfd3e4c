Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

''' <summary>
''' The job-order printer's SQL: printers, orders for print, the temp printer-detail tables,
''' saved print jobs, KDS processes, printer redirects, the order book and staff logins.
''' </summary>
Public Module JobOrderSQL
    Public Sub CheckAndAddUseFontTypeForPrintJobOrderLineDetail(dbUtil As CDBUtil, conn As MySqlConnection)
        Throw New NotImplementedException("P-CORE")
    End Sub

    Public Function GetPrintJobOrderFieldData(dbUtil As CDBUtil, conn As MySqlConnection) As DataTable
        Throw New NotImplementedException("P-CORE")
    End Function

    Public Function GetDeliveryConfigSettingForPrint(dbUtil As CDBUtil, conn As MySqlConnection) As DataTable
        Throw New NotImplementedException("P-FORMS")
    End Function

    Public Function GetPrinterTemperaryReDirectTo(dbUtil As CDBUtil, conn As MySqlConnection, shopID As Integer, isForKDS As Integer, withStaffDetail As Boolean) As DataTable
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Function GetLastTemperaryReDirectToPrinterID(dbUtil As CDBUtil, conn As MySqlConnection, shopID As Integer, isForKDS As Integer) As Integer
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Sub ResetPrinterTemperaryReDirectTo(dbUtil As CDBUtil, conn As MySqlConnection, shopID As Integer, isForKDS As Integer, productLevelID As Integer)
        Throw New NotImplementedException("P-KDS")
    End Sub

    Public Sub SetPrinterTemperaryReDirectTo(dbUtil As CDBUtil, conn As MySqlConnection, shopID As Integer, isForKDS As Integer, productLevelID As Integer, toPrinterID As Integer, staffID As Integer, updateDateTime As String)
        Throw New NotImplementedException("P-KDS")
    End Sub

    Public Sub InsertPrinterTemperaryReDirectToHistory(dbUtil As CDBUtil, conn As MySqlConnection, shopID As Integer, isForKDS As Integer, productLevelID As Integer, toPrinterID As Integer, isSetRedirect As Integer, staffID As Integer, historyDateTime As String)
        Throw New NotImplementedException("P-KDS")
    End Sub

    Public Function GetAllKDSOrderProcessForRedirectToPrint(dbUtil As CDBUtil, conn As MySqlConnection, shopID As Integer, saleDate As String) As DataTable
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Function GetPrinterDeviceName(dbUtil As CDBUtil, conn As MySqlConnection, printerID As Integer) As String
        Throw New NotImplementedException("P-CORE")
    End Function

    Public Function GetComputerPrinterName(dbUtil As CDBUtil, conn As MySqlConnection, computerID As Integer) As String
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetComputerName(dbUtil As CDBUtil, conn As MySqlConnection, computerID As Integer) As String
        Throw New NotImplementedException("P-REPRINT")
    End Function

    Public Function GetCheckerPrinterIDForComputer(dbUtil As CDBUtil, conn As MySqlConnection, computerID As Integer) As String
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function IsComputerMobileOriOrder(dbUtil As CDBUtil, conn As MySqlConnection, computerID As Integer) As Boolean
        Throw New NotImplementedException("P-DBMODE")
    End Function

    Public Function GetPrinterList(dbUtil As CDBUtil, conn As MySqlConnection, printerID As Integer) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetPrinterDetailFronPrinterName(dbUtil As CDBUtil, conn As MySqlConnection, printerName As String()) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetGroupOfPrinterName(dbUtil As CDBUtil, conn As MySqlConnection, printerNameList As String) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function ListGroupOfPrinterDeviceName(dbUtil As CDBUtil, conn As MySqlConnection, printerIDList As String, hasPrinterFromPrintByTableZone As Boolean, tableID As Integer) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function ListPrinterSummaryByComputer(dbUtil As CDBUtil, conn As MySqlConnection, computerID As Integer, summaryType As Integer) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function ListRedictPrinterFromTablePrinter(dbUtil As CDBUtil, conn As MySqlConnection) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetSeatName(dbUtil As CDBUtil, conn As MySqlConnection, seatID As Integer) As DataTable
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Function GetStaffDetail(dbUtil As CDBUtil, conn As MySqlConnection, staffIDList As String) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function IsLoginGrant(dbUtil As CDBUtil, conn As MySqlConnection, staffCode As String, password As String) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function IsStaffCanAccessThisShop(dbUtil As CDBUtil, conn As MySqlConnection, staffRoleID As Integer, shopID As Integer) As Boolean
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Sub UpdateZeroSaleModeInOrderToDineInSaleMode(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer)
        Throw New NotImplementedException("P-SUBMIT")
    End Sub

    Public Function GetTransactionQueueNo(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, isFromTempTable As Boolean) As String
        Throw New NotImplementedException("P-REPRINT")
    End Function

    Public Function GetNameAndNumberOfCustomer(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, isFrontTable As Boolean) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetTransactionNameAndMemberCode(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetTableNoForTransaction(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetTableZoneAndName(dbUtil As CDBUtil, conn As MySqlConnection, tableID As Integer) As DataTable
        Throw New NotImplementedException("P-FORMS")
    End Function

    Public Function GetMemberReligionForHospital(dbUtil As CDBUtil, conn As MySqlConnection, memberDiscountID As Integer) As DataTable
        Throw New NotImplementedException("P-FORMS")
    End Function

    Public Function GetMoveTableFromTransactionDetailFromMoveToTransaction(dbUtil As CDBUtil, conn As MySqlConnection, moveToTransID As Integer, moveToComputerID As Integer, moveOrderIDList As String, isFromTempTable As Boolean) As DataTable
        Throw New NotImplementedException("P-REPRINT")
    End Function

    Public Function GetTransactionTotalPriceAndDiscountDetail(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, orderIDList As String, isFromTempTable As Boolean, dataFromDepositOrder As Boolean) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetNoOfSubmitOrderFromTransaction(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, isFromTempTable As Boolean) As Integer
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Sub UpdateNoOfSubmitOrderFromTransaction(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, isFromTempTable As Boolean)
        Throw New NotImplementedException("P-SUBMIT")
    End Sub

    Public Function GetMaxOrderNumberInOrderBookRecord(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer) As Integer
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Sub InsertNewBookOrder(dbUtil As CDBUtil, conn As MySqlConnection, transaction As MySqlTransaction, orderDetailID As Integer, transID As Integer, computerID As Integer, orderBookNo As String, orderNumber As Integer)
        Throw New NotImplementedException("P-SUBMIT")
    End Sub

    Public Sub DeleteExistBookOrder(dbUtil As CDBUtil, conn As MySqlConnection, orderDetailID As Integer, transID As Integer, computerID As Integer)
        Throw New NotImplementedException("P-SUBMIT")
    End Sub

    Public Function GetListOfOrderDetailID(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, orderDetailIDList As String, statusList As String) As String
        Throw New NotImplementedException("P-REPRINT")
    End Function

    Public Function GetOrderDetailIDFromOrderLink(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, orderDetailIDList As String, isFromFrontTable As Boolean) As DataTable
        Throw New NotImplementedException("P-REPRINT")
    End Function

    Public Function GetProductForUpdateOutOfStockProduct(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, whereProductID As String) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetProductSetFromFlexibleProductForHospital(dbUtil As CDBUtil, conn As MySqlConnection, productID As Integer) As DataTable
        Throw New NotImplementedException("P-FORMS")
    End Function

    Public Function GetSelectComponentForPrint(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, orderDetailID As Integer, productID As Integer, saleMode As Integer, saleDate As Date, flag As Boolean, isFromTempTable As Boolean) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetReprintHeaderText(dbUtil As CDBUtil, conn As MySqlConnection, frontFunctionID As Integer, shopID As Integer) As String
        Throw New NotImplementedException("P-REPRINT")
    End Function

    Public Sub UpdateNoReprintOrder(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, orderDetailIDList As String, noReprint As Integer, isFromTempTable As Boolean, isEditWithPromotionCard As Boolean)
        Throw New NotImplementedException("P-REPRINT")
    End Sub

    Public Sub InsertReprintOrderHistory(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, orderDetailID As Integer, tableID As Integer, productID As Integer, productName As String, amount As Decimal, reprintComputerID As Integer, staffID As Integer, reprintDateTime As String, frontFunctionID As Integer)
        Throw New NotImplementedException("P-REPRINT")
    End Sub

    Public Function ListOfOrderForPrint(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, printToKitchen As Integer, kioskIsExpressKitchen As Boolean, orderFromComID As Integer) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Sub InsertAllTransactionDataIntoPrinterDetailTemp(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, orderDetailIDList As String, printerIDList As String(), isFromTempTable As Boolean, processID As String, kdsStepList As String, kdsID As Integer, isForKDS As Boolean, option2 As Boolean, orderFromComID As Integer, secondIDList As String(), forPrintKDSType As Integer)
        Throw New NotImplementedException("P-SUBMIT")
    End Sub

    Public Sub CheckAndRemoveNotPrintMelnevexDeliveryInPrinterDetailTemp(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, isFromTempTable As Boolean, shopID As Integer)
        Throw New NotImplementedException("P-FORMS")
    End Sub

    Public Sub DeleteDataInPrinterDetailTemp(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, orderDetailIDList As String, printFromComputerID As Integer)
        Throw New NotImplementedException("P-SUBMIT")
    End Sub

    Public Sub DropTablePrintOrderDetailTemp(dbUtil As CDBUtil, conn As MySqlConnection, orderFromComID As Integer)
        Throw New NotImplementedException("P-SUBMIT")
    End Sub

    Public Function GetOrderForPrint(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, orderDetailIDList As String, recordInOrderBook As Integer, hasCheckerSystem As Integer, displayPriceAtProductSetParent As Boolean, assignSeatWhenOrder As Boolean, assignGroupNoWhenOrder As Boolean, orderFromComID As Integer, ByRef dtOrderHeader As DataTable, ByRef dtOrderCommentOrKDS As DataTable, isSplitTransaction As Boolean, hasPrinterFromPrintByTableZone As Boolean, groupNoOrPropertyValue As Integer, isFromTempTable As Boolean, includeSummary As Boolean, printToKitchen As Integer, flag As Boolean, dtOrderDetailField As DataTable) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetOrderForPrintSummaryPrice(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, orderIDList As String, dtCustomerPriceAndDiscount As DataTable, includeComment As Integer, isCombineProduct As Boolean, notIncludeOrderForPrinterID As String, summaryAmountForPrinterID As String, includeOrderComment As Boolean, displayPriceAtProductSetParent As Boolean, assignGroupNoWhenOrder As Boolean, isFromTempTable As Boolean, orderFromComID As Integer, dataFromDepositOrder As Boolean, dtOrderDetailField As DataTable) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetOrderForDisplayInSelectOwnPrinter(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, orderDetailIDList As String) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Function GetOrderForPrintToHospital(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, orderDetailIDList As String, isFrontTable As Boolean, ByRef dtComponent As DataTable, ByRef dtUdOption As DataTable) As DataTable
        Throw New NotImplementedException("P-FORMS")
    End Function

    Public Function GetSummaryPriceHeaderFooter(dbUtil As CDBUtil, conn As MySqlConnection, shopID As Integer, headerFooterType As Integer) As DataTable
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Sub UpdateOrderStaffComIDAndOrderPrintStatusAndSubmitTime(dbUtil As CDBUtil, conn As MySqlConnection, transaction As MySqlTransaction, orderDetailIDs As Integer(), transID As Integer, computerID As Integer, orderStaffID As Integer, orderFromComID As Integer, orderFromTableID As Integer, orderPrintStatus As Integer, submitOrderTime As String, skipPrintOrder As Boolean, calculateAllStepProcess As Boolean, printToKitchen As Integer, updateDataInDepositOrderTable As Boolean)
        Throw New NotImplementedException("P-SUBMIT")
    End Sub

    Public Sub UpdatePrinterIDForPrintOrder(dbUtil As CDBUtil, conn As MySqlConnection, transaction As MySqlTransaction, transID As Integer, computerID As Integer, orderDetailIDList As String, printerIDList As String, printGroup As Integer, updateDataInDepositOrderTable As Boolean)
        Throw New NotImplementedException("P-SUBMIT")
    End Sub

    Public Function GetOrderIDNotAlreadyInKDSOrderProcessDetail(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, orderDetailIDList As String, ByRef newOrderDetailIDs As Integer()) As String
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Function GetAllOrderIDInKDSOrderProcessDetail(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer) As String
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Sub InsertKDSRefreshData(dbUtil As CDBUtil, conn As MySqlConnection, fromComputerID As String, refreshKDSIDList As String, refreshType As Integer, submitDateTime As String)
        Throw New NotImplementedException("P-KDS")
    End Sub

    Public Function GetKDSOrderProcessForAutoPrint(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, orderProcessDetailIDList As String) As DataTable
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Sub UpdatePrinterIDInKDSOrderProcessDetail(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, orderProcessDetailIDList As String, kdsStep As Integer, toPrinterID As Integer)
        Throw New NotImplementedException("P-KDS")
    End Sub

    Public Function GetKDSProcessHeader(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, processIDList As String, isFromTempTable As Boolean) As DataTable
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Function GetKDSOrderForPrint(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, processIDList As String, kdsStepList As String, kdsID As Integer, orderDetailIDList As String, isFromTempTable As Boolean, printFromComputerID As Integer) As DataTable
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Function GetKDSPrintJobOrderDetailForPrint(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, printDateTime As Date, isFrontTable As Boolean) As DataTable
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Sub MovePrintKDSJobOrderDetailToRealTable(dbUtil As CDBUtil, conn As MySqlConnection, transaction As MySqlTransaction, dtKDSPrintJobOrderField As DataTable, transID As Integer, computerID As Integer, printNoList As String, printDateTime As String, serverDateTime As String, printComputerID As Integer, printStatus As Integer)
        Throw New NotImplementedException("P-KDS")
    End Sub

    Public Sub DeleteFinishPrintKDSJobOrderDetail(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, printNoList As String)
        Throw New NotImplementedException("P-KDS")
    End Sub

    Public Function GetPrintJobOrderPrintNo(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, saleDate As Date, isForKDS As Boolean) As Integer
        Throw New NotImplementedException("P-DBMODE")
    End Function

    Public Function GenerateStringForAddPrintJobOrderLineDetail(transID As Integer, computerID As Integer, printNo As Integer, lineNo As Integer, printAtLeft As String, printAtCenter As String, printAtRight As String, extraText As String, lineType As Integer, useFontType As Integer, isPrintRedColor As Integer, isPrintSummary As Integer, printerID As Integer, printerName As String, printerProperty As String, saleDate As String) As String
        Throw New NotImplementedException("P-DBMODE")
    End Function

    Public Function GenerateStringForAddPrintJobOrder(transID As Integer, computerID As Integer, orderDetailID As Integer, printNo As Integer, isPrintSummary As Integer, insertDateTime As String, saleDate As String, orderFromComID As Integer, printStatus As Integer) As String
        Throw New NotImplementedException("P-DBMODE")
    End Function

    Public Function GenerateStringForAddKDSPrintJobOrder(dtKDSPrintJobOrderField As DataTable, transID As Integer, computerID As Integer, orderDetailID As Integer, kdsProcessID As Integer, kdsStep As Integer, kdsID As Integer, printNo As Integer, printKDSType As Integer, saleMode As Integer, saleModeName As String, productHeader As String, productName As String, productComment As String, productSetType As Integer, orderLinkID As Integer, amount As Decimal, kdsDate As String, kdsStartTime As String, kdsFinishTime As String, processStartTime As String, processFinishTime As String, processMinute As Integer, displayTableName As String, seatNo As String, kdsOrderNo As Integer, kdsStatus As Integer, printStaffName As String, insertDateTime As String, printerID As Integer, printerName As String, printerProperty As String, orderFromComID As Integer, printStatus As Integer) As String
        Throw New NotImplementedException("P-KDS")
    End Function

    Public Sub AddDataIntoPrintJobLineDetail(dbUtil As CDBUtil, conn As MySqlConnection, valuesSQL As String)
        Throw New NotImplementedException("P-DBMODE")
    End Sub

    Public Sub AddDataIntoPrintJobDetail(dbUtil As CDBUtil, conn As MySqlConnection, valuesSQL As String)
        Throw New NotImplementedException("P-DBMODE")
    End Sub

    Public Sub AddDataIntoKDSPrintJobDetail(dbUtil As CDBUtil, conn As MySqlConnection, dtKDSPrintJobOrderField As DataTable, valuesSQL As String)
        Throw New NotImplementedException("P-KDS")
    End Sub

    Public Function GetAllTransactionPrintNoInJobOrderDetail(dbUtil As CDBUtil, conn As MySqlConnection, computerIDList As String, saleDate As Date) As DataTable
        Throw New NotImplementedException("P-DBMODE")
    End Function

    Public Function GetAllTransactionPrintJobOrderDetail(dbUtil As CDBUtil, conn As MySqlConnection, computerIDList As String, saleDate As Date) As DataTable
        Throw New NotImplementedException("P-DBMODE")
    End Function

    Public Function GetPrintJobOrderLineDetailForPrint(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, isFrontTable As Boolean, printerID As Integer, printDateTime As Date, flag As Boolean, groupOfPrintNo As String) As DataTable
        Throw New NotImplementedException("P-DBMODE")
    End Function

    Public Function GetPrintJobOrderDetailForPrintHospitalForm(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, isFrontTable As Boolean, printDateTime As Date, flag As Boolean, groupOfPrintNo As String) As DataTable
        Throw New NotImplementedException("P-FORMS")
    End Function

    Public Function GetPrintJobOrderLineDetailForPrintHospitalForm(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, printNo As String, isFrontTable As Boolean) As DataTable
        Throw New NotImplementedException("P-FORMS")
    End Function

    Public Sub UpdatePrinterNameInPrintJobOrderLineDetail(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, isFrontTable As Boolean, groupOfPrintNo As String, printerName As String)
        Throw New NotImplementedException("P-DBMODE")
    End Sub

    Public Sub MovePrintJobOrderDetailToRealTable(dbUtil As CDBUtil, conn As MySqlConnection, transaction As MySqlTransaction, dtPrintJobOrderField As DataTable, transID As Integer, computerID As Integer, printNoList As String, printDateTime As String, serverDateTime As String, printComputerID As Integer, printStatus As Integer)
        Throw New NotImplementedException("P-DBMODE")
    End Sub

    Public Sub UpdatePrintJobOrderStatus(dbUtil As CDBUtil, conn As MySqlConnection, transaction As MySqlTransaction, transID As Integer, computerID As Integer, printNoList As String, printStatus As Integer, isFrontTable As Boolean, isForKDS As Boolean)
        Throw New NotImplementedException("P-DBMODE")
    End Sub

    Public Sub InsertPrintJobOrderRecordLog(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, printNoList As String, printDateTime As String, printComputerID As Integer, isForKDS As Boolean)
        Throw New NotImplementedException("P-DBMODE")
    End Sub

    Public Function ListTransactionInPrintJobOrderLineDetail(dbUtil As CDBUtil, conn As MySqlConnection, shopID As Integer, saleDate As Date, isFrontTable As Boolean) As DataTable
        Throw New NotImplementedException("P-DBMODE")
    End Function

    Public Function GetMaxPrintNoRecord(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer) As Integer
        Throw New NotImplementedException("P-SUBMIT")
    End Function

    Public Sub InsertOrderPrintNoRecord(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, orderDetailID As Integer, printRecordNo As Integer)
        Throw New NotImplementedException("P-SUBMIT")
    End Sub

    Public Function GetPrintNoRecordForPrintOrder(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, orderDetailIDList As String, isTempTable As Boolean) As DataTable
        Throw New NotImplementedException("P-REPRINT")
    End Function

    Public Sub SendMessageToPrintManager(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, fromComputerID As Integer, fromStaffID As Integer, tableID As Integer, noteForPrint As String)
        Throw New NotImplementedException("P-DBMODE")
    End Sub
End Module
