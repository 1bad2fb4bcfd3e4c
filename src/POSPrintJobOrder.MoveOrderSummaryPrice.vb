' Prints a price-summary slip for orders that were moved onto another transaction, then sends it
' to each configured printer group. GenerateAndPrintSummaryPriceForMoveOrderFrom joins the moved
' order ids into one list and loads the move row for them. It reads the service charge, VAT and
' price totals from that row and from its transaction. Then, for each printer group, it fills the
' shared arrayPOSOrderToPrint with heading, table, date, customer, product/price and footer lines,
' and either prints them or saves them to the database. CheckAndSetPrinterNameForPrintSummaryPrice
' turns numeric printer ids into device names before any printing. SetFontForPrintJobOrder picks a
' font from a font-type code.
Imports POSTypeClass
Imports POSDBSQLFront.POSMenuProduct
Imports POSOrderProcessSQL
Imports POSDBSQLFront.POSStock
Imports POSDBSQLFront.POSMymessageAuthorize
Imports FrontUtil.FrontUtilFunction
Imports FrontUtil.POSLanguageFunction
Imports FrontUtil.clsUtilData
Imports Microsoft.Win32
Imports POSDBSQLFront.POSPrintJobOrder.JobOrderSQL
Imports POSDBSQLFront.POSPrintJobOrder.JobOrderFunction
Imports pRoMiSeProductFunction.ProductFunction
Imports System.Web
Imports System.Security.Permissions
Imports pRoMiSeStockFunction
Imports POSDBSQLFront.POSManageAccount
Imports pRoMiSeUtil
Imports pRoMiSeUtil.pRoMiSeUtil
Imports pRoMiSeProgramProperty
Imports pRoMiSeProgramProperty.ProgramPropertyFunction
Imports POSPrintCheckOrder.FormPrintCheckOrder
Imports MySql.Data.MySqlClient
Imports PrintUtilNET

Partial Public Class POSPrintJobOrder

    ''' <summary>
    ''' Nothing is printed when there are no order rows or no move row. Every printer group receives
    ''' the same slip content, and only the printer target changes between passes.
    ''' </summary>
    Private Sub GenerateAndPrintSummaryPriceForMoveOrderFrom(ByVal useFontType As Integer, ByVal summaryProperty As JobOrderSummaryPrintProperty_Data, ByVal printerSummaryList As List(Of JobOrderSummaryPrinterListProperty_Data), ByVal printerProperty As String, ByVal isGroupSameProduct As Boolean, ByVal isDisplayAmountFirst As Boolean, ByVal moveToTransID As Integer, ByVal moveToTransComID As Integer, ByVal moveToOrderID() As Integer, ByVal dtPrintOrderForSummary As DataTable, ByVal dtCommentForSummary As DataTable, ByVal memberCode As String, ByVal orderStaffName As String, ByVal frontFunctionID As Integer, ByVal isFromTempTable As Boolean, ByVal printDateTime As Date, ByVal orderFromComID As Integer, ByVal dtJobOrderHeader As DataTable, ByVal dtJobOrderFooter As DataTable, ByVal saleDate As Date, ByVal isForPrintCheckerSummary As Boolean, ByVal dataFromDepositOrder As Boolean)

        ' An empty order table ends the method before any database lookup is made.
        If dtPrintOrderForSummary.Rows.Count = 0 Then
            Exit Sub
        End If

        Dim discountAmount As Decimal = 0
        Dim serviceCharge As Decimal = 0
        Dim serviceChargeVAT As Decimal = 0
        Dim totalPrice As Decimal = 0
        Dim excludeVATAmount As Decimal = 0
        Dim transactionName As String = ""
        Dim dtMoveTableFromTransaction As DataTable
        Dim dtPriceDetail As DataTable
        Dim printCopyCount As Integer = 1
        Dim numOfPrinter As Integer
        Dim copyIndex As Integer
        Dim objectCounter As Integer

        Dim moveOrderID As String = ""
        Dim oLoop As Integer
        ' Builds a comma list for the query. Example: ids {12, 15} give "12, 15, ", and the
        ' trailing ", " is then cut to leave "12, 15".
        For oLoop = 0 To moveToOrderID.Length - 1
            moveOrderID &= moveToOrderID(oLoop) & ", "
        Next
        If moveOrderID <> "" Then
            moveOrderID = Mid(moveOrderID, 1, Len(moveOrderID) - 2)
        Else
            ' An empty id array leaves the string empty, so "-1" is used to keep the list passed
            ' to the query non-empty.
            moveOrderID = "-1"
        End If
        ' Only the first returned row is read. With zero rows the method ends without printing.
        dtMoveTableFromTransaction = GetMoveTableFromTransactionDetailFromMoveToTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, moveToTransID, moveToTransComID, moveOrderID, isFromTempTable)
        If dtMoveTableFromTransaction.Rows.Count = 0 Then
            Exit Sub
        Else
            ' These three values are passed unchanged to the price section for every printer
            ' group.
            serviceCharge = dtMoveTableFromTransaction.Rows(0).Item("ServiceCharge")
            serviceChargeVAT = dtMoveTableFromTransaction.Rows(0).Item("ServiceChargeVAT")
            excludeVATAmount = dtMoveTableFromTransaction.Rows(0).Item("TransactionExcludeVAT")

            Dim tableName As String
            Dim numOfCustomer As Integer

            tableName = POSDBSQLFront.POSManageTransaction.GetTableName(clsVariable.POSDBUtil, clsVariable.POSConn, dtMoveTableFromTransaction.Rows(0).Item("TableID"))
            numOfCustomer = dtMoveTableFromTransaction.Rows(0).Item("NoCustomer")
            ' A null name is replaced inside the DataTable itself, so the assignment to the String
            ' below cannot fail on DBNull.
            If IsDBNull(dtMoveTableFromTransaction.Rows(0).Item("TransactionName")) Then
                dtMoveTableFromTransaction.Rows(0).Item("TransactionName") = ""
            End If
            transactionName = dtMoveTableFromTransaction.Rows(0).Item("TransactionName")
            ' The price lookup uses the TransactionID and ComputerID from the move row, not
            ' moveToTransID and moveToTransComID.
            dtPriceDetail = GetTransactionTotalPriceAndDiscountDetail(clsVariable.POSDBUtil, clsVariable.POSConn, dtMoveTableFromTransaction.Rows(0).Item("TransactionID"), dtMoveTableFromTransaction.Rows(0).Item("ComputerID"), "", isFromTempTable, dataFromDepositOrder)
            If dtPriceDetail.Rows.Count <> 0 Then
                ' Nulls are set to 0 so the subtraction below cannot fail. Example: TotalPrice 500
                ' and SalePrice 80 give discountAmount 420.
                If IsDBNull(dtPriceDetail.Rows(0).Item("SalePrice")) Then
                    dtPriceDetail.Rows(0).Item("SalePrice") = 0
                End If
                If IsDBNull(dtPriceDetail.Rows(0).Item("TotalPrice")) Then
                    dtPriceDetail.Rows(0).Item("TotalPrice") = 0
                End If
                totalPrice = dtPriceDetail.Rows(0).Item("TotalPrice")
                discountAmount = dtPriceDetail.Rows(0).Item("TotalPrice") - dtPriceDetail.Rows(0).Item("SalePrice")
            Else
                ' With no price row, the totals stay zero and the price section still prints.
                totalPrice = 0
                discountAmount = 0
            End If

            Dim moveFromText As String
            moveFromText = GetLanguageText(25, 38, "ย้ายรายการจาก")

            ' arrayPOSOrderToPrint is class-level state shared with the print and save calls. It
            ' is cleared at the start and end of each pass, so lines from one printer group never
            ' carry into the next.
            For Each singlePrinterData As JobOrderSummaryPrinterListProperty_Data In printerSummaryList
                arrayPOSOrderToPrint.Clear()

                Dim printOrderData As PrintJobOrder_Data
                Dim printText, staffText As String

                ' The printer-name header is added here, at the top, only for the company system
                ' tested in this branch. Other systems get it further down, after the customer
                ' line, so at most one of the two additions fires.
                If jobOrderProperty.PrinterNameAtHeader <> "" Then
                    If POSMainSystemCompany = MainSystemForCompany.BriviDex Then
                        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData("", jobOrderProperty.PrinterNameAtHeader, "", 18, False, 0))
                    End If
                End If

                arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(moveFromText, "", 7, False))

                ' Custom header rows, when any are configured, go right after the move heading and
                ' before the table line.
                If dtJobOrderHeader.Rows.Count <> 0 Then
                    GenerateJobOrderForHeaderOrFooter(clsVariable, dtJobOrderHeader, True, 0)
                End If

                Select Case POSMainSystemCompany
                    Case MainSystemForCompany.BriviDex
                        printText = GetLanguageText(25, 25, "โต๊ะ") & " " & tableName
                        printOrderData = PrintJobOrder_Data.NewPrintOrderData(printText, "", 6, False)
                        arrayPOSOrderToPrint.Add(printOrderData)
                    Case Else
                        ' Outside that company branch, only the Retail interface gets a table
                        ' line. A program property decides whether the table label comes before
                        ' the name. Other interfaces print no table line.
                        Select Case POSCurrentInterface
                            Case ShopType.Retail
                                If GetProgramPropertyValue(POSProgramPropertyList, 2, 0) = 1 Then
                                    printText = GetLanguageText(25, 25, "โต๊ะ") & " " & tableName
                                Else
                                    printText = tableName
                                End If

                                printOrderData = PrintJobOrder_Data.NewPrintOrderData(printText, "", 6, False)
                                arrayPOSOrderToPrint.Add(printOrderData)
                        End Select
                End Select

                If dtPrintOrderForSummary.Rows.Count > 0 Then
                    If Not IsDBNull(dtPrintOrderForSummary.Rows(0).Item("SubmitOrderDateTime")) Then
                        Dim submitOrderDateTime As Date = dtPrintOrderForSummary.Rows(0).Item("SubmitOrderDateTime")
                    End If
                End If
                Select Case POSMainSystemCompany
                    Case MainSystemForCompany.BriviDex
                        ' The staff name goes on the customer line below when that line prints.
                        If jobOrderFormat.NotPrintNoCustomer = True Then
                            printText = FormatDateTimeForDisplay(printDateTime, StringFormat_PrintReceiptDateTime, CurrentCultureString) & " " & orderStaffName
                        Else
                            printText = FormatDateTimeForDisplay(printDateTime, StringFormat_PrintReceiptDateTime, CurrentCultureString)
                        End If

                    Case Else
                        ' For these systems the staff name always follows the print date and time
                        ' on this line.
                        printText = FormatDateTimeForDisplay(printDateTime, StringFormat_PrintReceiptDateTime, CurrentCultureString) & " " & orderStaffName
                End Select
                printOrderData = PrintJobOrder_Data.NewPrintOrderData(printText, "", 0, False)
                arrayPOSOrderToPrint.Add(printOrderData)

                Select Case POSMainSystemCompany
                    Case MainSystemForCompany.BriviDex
                        ' Here the staff name goes in the second column of the customer line,
                        ' which is why the date line above leaves it out in this case.
                        If jobOrderFormat.NotPrintNoCustomer = False Then
                            printText = GetLanguageText(25, 14, "ลูกค้า :") & " " & numOfCustomer
                            staffText = orderStaffName
                            printOrderData = PrintJobOrder_Data.NewPrintOrderData(printText, staffText, 0, False)
                            arrayPOSOrderToPrint.Add(printOrderData)
                        End If

                    Case Else
                        Select Case POSCurrentInterface
                            Case ShopType.Retail
                                If jobOrderFormat.NotPrintNoCustomer = False Then
                                    printOrderData = PrintJobOrder_Data.NewPrintOrderData(GetLanguageText(25, 14, "ลูกค้า :") & " " & numOfCustomer, "", 0, False)
                                    arrayPOSOrderToPrint.Add(printOrderData)
                                End If
                            Case ShopType.Restaurant, ShopType.KTV
                                ' Restaurant and KTV shops print the customer count only when
                                ' ReleaseReserveTime is greater than 1 and at most 10. For
                                ' example, 5 prints the line, while 1 or 11 does not.
                                If POSShopProperty("ReleaseReserveTime") > 1 And POSShopProperty("ReleaseReserveTime") <= 10 Then
                                    If jobOrderFormat.NotPrintNoCustomer = False Then
                                        printOrderData = PrintJobOrder_Data.NewPrintOrderData(GetLanguageText(25, 14, "ลูกค้า :") & " " & numOfCustomer, "", 0, False)
                                        arrayPOSOrderToPrint.Add(printOrderData)
                                    End If
                                End If
                        End Select
                End Select

                If jobOrderProperty.PrinterNameAtHeader <> "" Then
                    If POSMainSystemCompany <> MainSystemForCompany.BriviDex Then
                        Dim printJobOrderHead As PrintJobOrder_Data
                        printJobOrderHead = PrintJobOrder_Data.NewPrintOrderData("", jobOrderProperty.PrinterNameAtHeader, "", 13, False, 0)
                        arrayPOSOrderToPrint.Add(printJobOrderHead)
                    End If
                End If

                ' Appends the product and price lines after the header, using the discount,
                ' service charge, service-charge VAT, excluded VAT and total worked out above.
                GenerateProductAndPriceDetailForPrintSummaryPrice(frontFunctionID, summaryProperty, useFontType, isGroupSameProduct, True, isDisplayAmountFirst, True, dtPrintOrderForSummary, dtCommentForSummary, discountAmount, serviceCharge, serviceChargeVAT, excludeVATAmount, totalPrice)
                ' A configured footer table takes priority. Otherwise the shop's summary footer
                ' lines are fetched, reusing dtPriceDetail because its price data has already been
                ' read. Null lines print as blank lines.
                If dtJobOrderFooter.Rows.Count <> 0 Then
                    GenerateJobOrderForHeaderOrFooter(clsVariable, dtJobOrderFooter, False, useFontType)
                Else
                    dtPriceDetail = GetSummaryPriceHeaderFooter(clsVariable.POSDBUtil, clsVariable.POSConn, POSShopID, 7)
                    For objectCounter = 0 To dtPriceDetail.Rows.Count - 1
                        If Not IsDBNull(dtPriceDetail.Rows(objectCounter).Item("TextInLine")) Then
                            printText = dtPriceDetail.Rows(objectCounter).Item("TextInLine")
                        Else
                            printText = ""
                        End If
                        printOrderData = PrintJobOrder_Data.NewPrintOrderData(printText, "", "", 1, False, useFontType)
                        arrayPOSOrderToPrint.Add(printOrderData)
                    Next
                End If

                ' Passed ByRef, so the PrinterName array read by the loop below is the one
                ' rewritten into device names or replaced by the default printer.
                CheckAndSetPrinterNameForPrintSummaryPrice(dtMoveTableFromTransaction.Rows(0).Item("TableID"), singlePrinterData)
                For numOfPrinter = 0 To singlePrinterData.PrinterName.Length - 1
                    ' Blank entries are skipped, such as ids that matched no device.
                    If singlePrinterData.PrinterName(numOfPrinter) <> "" Then

                        ' The printer settings are touched only when printing directly. An invalid
                        ' name falls back to the system default printer rather than failing.
                        If POSJobOrderToDBFeature = JobOrderToDBFeature_Data.NoneFeature Then
                            pdocJobOrder.PrinterSettings.PrinterName = Trim(singlePrinterData.PrinterName(numOfPrinter))
                            If pdocJobOrder.PrinterSettings.IsValid = False Then
                                pdocJobOrder.PrinterSettings.PrinterName = PritUtilNET.PrintDocumentDefaultPrinter(pdocJobOrder.PrinterSettings)
                            End If
                        End If

                        If POSSaveToLogFile = True Then
                            WriteJobOrderToLogFile("Print Summary Checker For MoveOrderFrom To Printer : " & singlePrinterData.PrinterName(numOfPrinter), "", clsVariable.LogFileExtName)
                        End If

                        ' printCopyCount is always 1 here, so each printer gets one
                        ' copy.
                        For copyIndex = 0 To printCopyCount - 1
                            ' In database mode the job is stored with the printer name and
                            ' printerProperty instead of being sent to the printer.
                            If POSJobOrderToDBFeature <> JobOrderToDBFeature_Data.NoneFeature Then
                                SavePrintJobOrderIntoDB(moveToTransID, moveToTransComID, moveToOrderID, orderFromComID, 1, 0, singlePrinterData.PrinterName(numOfPrinter), printerProperty, saleDate, False)
                            Else
                                PrintJobOrderToPrinter(True, False)
                            End If
                        Next
                    End If
                Next

                arrayPOSOrderToPrint.Clear()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rewrites the printer list in place. Numeric entries are treated as printer ids and looked
    ''' up. Non-numeric entries are left as they are and taken to be device names already.
    ''' </summary>
    Private Sub CheckAndSetPrinterNameForPrintSummaryPrice(ByVal tableID As Integer, ByRef printerSummaryData As JobOrderSummaryPrinterListProperty_Data)

        Dim countPrintName As Integer
        Dim strPrinterOrder As String
        strPrinterOrder = ""
        ' Collects the numeric entries into one list, such as "3, 7", so a single query returns
        ' every device name needed.
        For countPrintName = 0 To printerSummaryData.PrinterName.Length - 1
            If IsNumeric(printerSummaryData.PrinterName(countPrintName)) Then
                strPrinterOrder = strPrinterOrder & CInt(printerSummaryData.PrinterName(countPrintName)) & ", "
            End If
        Next
        If strPrinterOrder <> "" Then
            ' The program property sets the class field bolHasPrinterFromPrintByTableZone. That
            ' field is passed with tableID to the lookup, so the result can depend on the table.
            If GetProgramPropertyValue(POSProgramPropertyList, 10, 0) = 1 Then
                bolHasPrinterFromPrintByTableZone = True
            Else
                bolHasPrinterFromPrintByTableZone = False
            End If
            ' Cuts the trailing ", " from the list, the same way the order-id list is trimmed.
            strPrinterOrder = Mid(strPrinterOrder, 1, Len(strPrinterOrder) - 2)
            Dim dtPrinterIPPortList As DataTable
            dtPrinterIPPortList = ListGroupOfPrinterDeviceName(clsVariable.POSDBUtil, clsVariable.POSConn, strPrinterOrder, bolHasPrinterFromPrintByTableZone, tableID)
            Dim dtrowSelected() As DataRow
            For countPrintName = 0 To printerSummaryData.PrinterName.Length - 1
                If IsNumeric(printerSummaryData.PrinterName(countPrintName)) Then
                    ' Each id is replaced by the first matching device name. If the query returned
                    ' no row for it, the entry becomes blank.
                    dtrowSelected = dtPrinterIPPortList.Select("PrinterID = " & printerSummaryData.PrinterName(countPrintName))
                    If dtrowSelected.Length = 0 Then
                        printerSummaryData.PrinterName(countPrintName) = ""
                    Else
                        printerSummaryData.PrinterName(countPrintName) = dtrowSelected(0).Item("PrinterDeviceName")
                    End If
                End If
            Next
        End If
        ' An empty array, or one whose first entry is blank, is replaced by a one-element array
        ' holding the default printer. For example, {"", "Kitchen"} becomes {default}, so the
        ' later "Kitchen" entry is dropped.
        If printerSummaryData.PrinterName.Length = 0 Then
            ReDim printerSummaryData.PrinterName(0)
            printerSummaryData.PrinterName(0) = PritUtilNET.PrintDocumentDefaultPrinter(pdocJobOrder.PrinterSettings)
        ElseIf printerSummaryData.PrinterName(0) = "" Then
            ReDim printerSummaryData.PrinterName(0)
            printerSummaryData.PrinterName(0) = PritUtilNET.PrintDocumentDefaultPrinter(pdocJobOrder.PrinterSettings)
        Else
            ' When the first entry is non-blank, the whole array goes through
            ' CheckAndRemoveNotAvailablePrinterFromPrinterNameArray, which may change it in place.
            CheckAndRemoveNotAvailablePrinterFromPrinterNameArray(printerSummaryData.PrinterName, True)
        End If
    End Sub

    ''' <summary>
    ''' The price-summary and customer-summary font-type codes map to their configured fonts. Any
    ''' other code returns the caller's defaultFont unchanged.
    ''' </summary>
    Private Function SetFontForPrintJobOrder(ByVal fontType As Integer, ByVal defaultFont As Font) As Font

        Select Case fontType
            Case PrintJobOrder_Data.FONTTYPE_PRICESUMMARY
                SetFontForPrintJobOrder = POSJobOrderPriceSummaryFont
            Case PrintJobOrder_Data.FONTTYPE_CUSTOMERSUMMARY
                SetFontForPrintJobOrder = POSJobOrderCustomerSummaryFont
            Case Else
                SetFontForPrintJobOrder = defaultFont
        End Select

    End Function

End Class
