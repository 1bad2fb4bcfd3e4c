Imports FrontUtil
Imports POSTypeClass
Imports pRoMiSeProgramProperty

Partial Public Class POSPrintJobOrder

#Region "Print Summary Price Function And Procedure"

    ''' <summary>
    ''' print summary price for print checker summary or print customer summary
    ''' Modify Date:  29/04/2554
    ''' Modify Detail:  - add parameter isForPrintCheckerSummary for check each condition that is different between print checker summary and print customer summary
    ''' Modify Date:  20/10/2556
    ''' Modify Detail:  - (Task ID:11272) - send parameter dataFromDepositOrder to GetOrderForPrintSummaryPrice function
    ''' </summary>
    Private Sub GenerateAndPrintReceiptForPrintSummaryPrice(ByVal transSaleMode As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal dtPrintOrderForSummary As DataTable, ByVal dtCommentForSummary As DataTable, ByVal tableID As Integer, _
                                                            ByVal tableNo As String, ByVal allMergeTableNo As String, ByVal memberCode As String, ByVal orderStaffName As String, ByVal noCustomer As Integer, ByVal customerName As String, ByVal queueNo As String, ByVal billDetailRefNo As String, _
                                                            ByVal listOfPrinterName As String, ByVal reprintHeader As String, ByVal reprintReason As String, ByVal noSubmitOrder As Integer, ByVal frontFunctionID As Integer, _
                                                            ByVal isFromTempTable As Boolean, ByVal printDateTime As Date, ByVal orderFromComID As Integer, ByVal dtJobOrderHeader As DataTable, ByVal dtJobOrderFooter As DataTable, _
                                                            ByVal saleDate As Date, ByVal isForPrintCheckerSummary As Boolean, ByVal dataFromDepositOrder As Boolean)
        Dim isDisplayAmountFirst As Boolean
        Dim orderDetailID As Integer
        Dim printerID As Integer
        Dim isNotSamePrinterAndIsInThatCondition As Boolean
        Dim pdtSaleDate As Date
        Dim totalAmount, serviceCharge, serviceChargeVAT, excludeVATAmount, discountAmount As Decimal
        Dim dtGetOrderForPrint, dtTransactionDetail, dtGetOrder, dtGetCustomerPriceAndDiscount As DataTable
        Dim dtForMoveOrderFrom As DataTable
        Dim rowIndex, colIndex, isIncludeComment, printCopyCount As Integer
        Dim listOfSaveOrderID() As Integer
        Dim isDisplayPrice As Boolean
        Dim orderIDText As String
        Dim printText As String
        Dim printSubText As String
        Dim IsCombineProduct As Boolean
        Dim isValid As Boolean
        Dim isPrintSpaceBetweenOrder As Boolean
        Dim isPrintOrderNoAndDateFooter As Boolean
        Dim printerListAndProperty() As String
        Dim printerProperty As String
        Dim listOfPrintJobOrderSummaryProperty As List(Of JobOrderSummaryPrinterListProperty_Data)
        Dim oneOrderSummaryPrinterListProperty As JobOrderSummaryPrinterListProperty_Data
        Dim jobOrderSummaryPrintProperty As JobOrderSummaryPrintProperty_Data
        Dim programPropertyValue As Integer
        Dim useFontType As Integer
        Dim currentOrderGroupID As Integer
        Dim oldFlexibleProductID As Integer

        'initial program property value
        If isForPrintCheckerSummary = True Then
            ' Property 44 controls the checker slip and property 59 controls the customer slip. A
            ' value of 0 skips the whole slip, including the submit count update at the end.
            programPropertyValue = ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, ProgramPropertyFunction.ProgramProperty.PrintInquiryOrder, 0)
            ' The font type is passed to the footer and detail generators, so the checker slip and
            ' customer slip each print in their own font.
            useFontType = PrintJobOrder_Data.FONTTYPE_PRICESUMMARY
        Else
            programPropertyValue = ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, ProgramPropertyFunction.ProgramProperty.PrintProductPriceForCustomer, 0)
            useFontType = PrintJobOrder_Data.FONTTYPE_CUSTOMERSUMMARY
        End If

        If programPropertyValue = 0 Then
            Exit Sub
        End If

        'initial data
        dtForMoveOrderFrom = New DataTable
        totalAmount = 0
        serviceCharge = 0
        serviceChargeVAT = 0
        excludeVATAmount = 0
        discountAmount = 0

        'get all information about print job order summary that will print to each printer that user assign
        jobOrderSummaryPrintProperty = JobOrderSummaryPrintProperty_Data.SetJobOrderSummaryPropertyForPrint(listOfPrinterName)

        ' The part before the first colon is the printer list and the part after it is the printer
        ' property. For example, "A:B" gives list "A" and property "B", and anything after a
        ' second colon is dropped. The summary print property above was built from the unsplit
        ' string.
        printerListAndProperty = Split(listOfPrinterName, ":")
        'user can add AutorunNo to printAtPrinter to specify which paper width will be used for printing
        'The following structure will be used in this convention, i.e.,
        'PrintAtPrinter = name of the printer + AutorunNo
        If printerListAndProperty.Length > 1 Then
            'if user add autorun no, we also get printerProperty
            printerProperty = printerListAndProperty(1)

            ' jobOrderProperty sets the paper width, header printer name and spacing used by every
            ' printer in this call.
            jobOrderProperty = JobOrderProperty_Data.SetJobOrderPrinterPropertyForPrint(defaultJobOrderPaperWidth, printerProperty)
            listOfPrinterName = printerListAndProperty(0)
        Else
            'use default paper width
            printerProperty = ""
            jobOrderProperty = New JobOrderProperty_Data(defaultJobOrderPaperWidth)
        End If
        'convert listOfPrinterName list to list of summary property
        listOfPrintJobOrderSummaryProperty = JobOrderSummaryPrinterListProperty_Data.CreateListOfJobOrderSummaryProperty(listOfPrinterName)
        'convert list of printerName that will use for generate data to print at printer list (base on print for checker summary or summary price is different)
        SetPrinterForPrintSummaryPrice(orderFromComID, isForPrintCheckerSummary, listOfPrintJobOrderSummaryProperty)

        'set the number of print time of void order
        Select Case frontFunctionID
            Case 17
                ' For example, NoCopyForVoidOrder = 2 gives 3 prints per printer.
                printCopyCount = 1 + jobOrderSummaryPrintProperty.NoCopyForVoidOrder
            Case Else
                printCopyCount = 1
        End Select

        For Each oneOrderSummaryPrinterListProperty In listOfPrintJobOrderSummaryProperty

            'initial about print order for each printer
            dtGetOrder = dtPrintOrderForSummary.Copy
            dtGetCustomerPriceAndDiscount = dtCommentForSummary.Copy
            serviceCharge = 0
            ' The print buffer is shared across printers, so lines from the previous printer must
            ' not carry over.
            arrayPOSOrderToPrint.Clear()

            orderIDText = ""
            ' Resets the saved ID array to empty for each printer.
            ReDim listOfSaveOrderID(-1)

            For rowIndex = 0 To dtGetOrder.Rows.Count - 1
                ' Builds a comma list of IDs for the SQL calls. For example, orders 12 and 15 give
                ' "12, 15" once the trailing ", " is cut below.
                orderIDText &= dtGetOrder.Rows(rowIndex)("OrderDetailID") & ", "
                InsertOrderIDToSaveOrderID(CInt(dtGetOrder.Rows(rowIndex)("OrderDetailID")), listOfSaveOrderID)
            Next
            For rowIndex = 0 To dtGetCustomerPriceAndDiscount.Rows.Count - 1
                Select Case dtGetCustomerPriceAndDiscount.Rows(rowIndex)("ProductSetType")
                    ' From the comment table, only rows with ProductSetType 15 join the ID list
                    ' and the saved IDs.
                    Case 15
                        orderIDText &= dtGetCustomerPriceAndDiscount.Rows(rowIndex)("OrderDetailID") & ", "
                        InsertOrderIDToSaveOrderID(CInt(dtGetCustomerPriceAndDiscount.Rows(rowIndex)("OrderDetailID")), listOfSaveOrderID)
                End Select
            Next
            ' Guard against an empty list, because Mid with a length of -2 would throw.
            If orderIDText <> "" Then
                orderIDText = Mid(orderIDText, 1, Len(orderIDText) - 2)
            End If

            isDisplayPrice = False
            Select Case programPropertyValue
                Case PRINTSUMMARYPRICE_DISPLAYASPRINTTOKITCHEN
                    Dim assignPrinterIDInfo As String

                    ' The returned IDs are pasted into a DataTable filter expression. They must
                    ' therefore be a comma-separated list that is valid inside IN (...).
                    assignPrinterIDInfo = JobOrderSQL.GetCheckerPrinterIDForComputer(clsVariable.POSDBUtil, clsVariable.POSConn, orderFromComID)
                    If assignPrinterIDInfo <> "" Or oneOrderSummaryPrinterListProperty.NotIncludeOrderForPrinterID <> "" Then

                        If assignPrinterIDInfo <> "" Then
                            Dim dr() As DataRow

                            'delete order that not set checker printer
                            dr = dtGetOrder.Select("PrinterID NOT IN (" & assignPrinterIDInfo & ")")
                            ' Removal matches on OrderDetailID, and only the first row with that
                            ' ID is removed for each selected row.
                            For rowIndex = 0 To dr.Length - 1
                                For colIndex = 0 To dtGetOrder.Rows.Count - 1
                                    If dr(rowIndex)("OrderDetailID") = dtGetOrder.Rows(colIndex)("OrderDetailID") Then
                                        dtGetOrder.Rows.RemoveAt(colIndex)
                                        Exit For
                                    End If
                                Next
                            Next
                        End If

                        'check whether we set not include order for print summary of checker or customer summary
                        If oneOrderSummaryPrinterListProperty.NotIncludeOrderForPrinterID <> "" Then
                            Dim dr() As DataRow

                            'delete order that not set include in this list printer
                            dr = dtGetOrder.Select("PrinterID IN (" & oneOrderSummaryPrinterListProperty.NotIncludeOrderForPrinterID & ")")
                            For rowIndex = 0 To dr.Length - 1
                                For colIndex = 0 To dtGetOrder.Rows.Count - 1
                                    If dr(rowIndex)("OrderDetailID") = dtGetOrder.Rows(colIndex)("OrderDetailID") Then
                                        dtGetOrder.Rows.RemoveAt(colIndex)
                                        Exit For
                                    End If
                                Next
                            Next
                        End If
                    Else
                        'if not set not include order for print summary of checker or customer summary, we will print only that order which has printer id (not -1)
                        For colIndex = 0 To dtGetOrder.Rows.Count - 1
                            If colIndex = dtGetOrder.Rows.Count Then
                                Exit For
                            End If
                            If dtGetOrder.Rows(colIndex)("PrinterID") = -1 Then
                                dtGetOrder.Rows.RemoveAt(colIndex)
                                ' Step back so the row shifted into this index is not skipped.
                                colIndex = colIndex - 1
                            End If
                        Next
                    End If

                    For rowIndex = 0 To dtGetOrder.Rows.Count - 1
                        ' The For bound is fixed when the loop starts, but RemoveAt below shrinks
                        ' the table. This guard stops the index from running past the remaining
                        ' rows. The same applies to the other guards of this kind.
                        If rowIndex >= dtGetOrder.Rows.Count Then
                            Exit For
                        End If
                        orderDetailID = dtGetOrder.Rows(rowIndex)("OrderDetailID")
                        printerID = dtGetOrder.Rows(rowIndex)("PrinterID")
                        isNotSamePrinterAndIsInThatCondition = False
                        ' When one OrderDetailID appears on several rows, only the rows whose
                        ' PrinterID matches the first surviving row are kept. For example, order
                        ' 12 on printers 3 and 5 keeps only the printer 3 row if that row comes
                        ' first.
                        For colIndex = 0 To dtGetOrder.Rows.Count - 1
                            If colIndex >= dtGetOrder.Rows.Count Then
                                Exit For
                            End If
                            If orderDetailID = dtGetOrder.Rows(colIndex)("OrderDetailID") And _
                                    printerID <> dtGetOrder.Rows(colIndex)("PrinterID") Then
                                dtGetOrder.Rows.RemoveAt(colIndex)
                                ' Step back one so the row that slid into this index after
                                ' RemoveAt is also checked.
                                colIndex = colIndex - 1
                            End If
                        Next
                    Next

                Case Else

                    ' Modes 2 and 5 show amounts only, without prices or the transaction totals.
                    ' Modes 4 and 5 put the amount first.
                    Select Case programPropertyValue
                        Case PRINTSUMMARYPRICE_DISPLAYONLYAMOUNT, PRINTSUMMARYPRICE_DISPLAYONLYAMOUNT_AMOUNTFIRST
                            isDisplayPrice = False
                        Case Else
                            isDisplayPrice = True
                    End Select

                    Select Case programPropertyValue
                        Case PRINTSUMMARYPRICE_DISPLAYPRICE_AMOUNTFIRST, PRINTSUMMARYPRICE_DISPLAYONLYAMOUNT_AMOUNTFIRST
                            isDisplayAmountFirst = True
                        Case Else
                            isDisplayAmountFirst = False
                    End Select

                    If isDisplayPrice = True Then
                        dtTransactionDetail = POSDBSQLFront.POSManageTransaction.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, isFromTempTable)
                        If dtTransactionDetail.Rows.Count <> 0 Then
                            serviceCharge = dtTransactionDetail.Rows(0)("ServiceCharge")
                            serviceChargeVAT = dtTransactionDetail.Rows(0)("ServiceChargeVAT")
                            excludeVATAmount = dtTransactionDetail.Rows(0)("TransactionExcludeVAT")
                        End If

                        ' For function 17 the totals cover only the orders in orderIDText. For
                        ' every other function they cover the whole transaction.
                        Select Case frontFunctionID
                            Case 17
                                dtGetOrderForPrint = JobOrderSQL.GetTransactionTotalPriceAndDiscountDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, orderIDText, isFromTempTable, dataFromDepositOrder)
                            Case Else
                                dtGetOrderForPrint = JobOrderSQL.GetTransactionTotalPriceAndDiscountDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, "", isFromTempTable, dataFromDepositOrder)
                        End Select
                        If dtGetOrderForPrint.Rows.Count <> 0 Then
                            ' A DBNull total is turned into 0 so the Decimal assignments below do
                            ' not fail.
                            If IsDBNull(dtGetOrderForPrint.Rows(0)("SalePrice")) Then
                                dtGetOrderForPrint.Rows(0)("SalePrice") = 0
                            End If
                            If IsDBNull(dtGetOrderForPrint.Rows(0)("TotalPrice")) Then
                                dtGetOrderForPrint.Rows(0)("TotalPrice") = 0
                            End If
                            totalAmount = dtGetOrderForPrint.Rows(0)("TotalPrice")
                            ' The discount is the gross minus the sale price. For example,
                            ' TotalPrice 500 and SalePrice 450 give a discount of 50.
                            discountAmount = dtGetOrderForPrint.Rows(0)("TotalPrice") - dtGetOrderForPrint.Rows(0)("SalePrice")
                        End If

                    End If

                    ' Function 0 reads the current submit count from the database, and 14 and 15
                    ' keep the value passed in. Function 17 sets -1, which suppresses the "Order
                    ' No." line below and the count suffix on the queue header.
                    Select Case frontFunctionID
                        Case 0
                            noSubmitOrder = JobOrderSQL.GetNoOfSubmitOrderFromTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, isFromTempTable)
                        Case 14, 15
                        Case 17
                            noSubmitOrder = -1
                    End Select
            End Select

            ' With no order IDs, an empty table is used. In modes other than 3 this makes the slip
            ' invalid below, so nothing is printed.
            If orderIDText = "" Then
                'for handle customer name text that print in summary price
                dtGetOrderForPrint = New DataTable
            Else
                'initial setting for print order (display that paper width)

                If IsPropertyForCheckerOrCustomerSummaryPrice(isForPrintCheckerSummary, 49) = True Then
                    ' Properties 48 and 49 are read only when they apply to this kind of slip.
                    ' Otherwise comments and product combining stay off.
                    isIncludeComment = ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 49, 0)
                Else
                    isIncludeComment = 0
                End If
                If IsPropertyForCheckerOrCustomerSummaryPrice(isForPrintCheckerSummary, 48) = True Then
                    If ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 48, 0) = 1 Then
                        IsCombineProduct = True
                    Else
                        IsCombineProduct = False
                    End If
                Else
                    IsCombineProduct = False
                End If


                'load data that will show in receipt for summary price
                dtGetOrderForPrint = JobOrderSQL.GetOrderForPrintSummaryPrice(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, orderIDText, dtGetCustomerPriceAndDiscount, isIncludeComment, IsCombineProduct, _
                                           oneOrderSummaryPrinterListProperty.NotIncludeOrderForPrinterID, oneOrderSummaryPrinterListProperty.SummaryAmountForPrinterID, jobOrderSummaryPrintProperty.IncludeOrderComment, clsUtilData.POSDisplayPriceAtProductSetParent, _
                                           clsUtilData.POSAssignGroupNoWhenOrder, isFromTempTable, orderFromComID, dataFromDepositOrder, clsUtilData.dtOrderDetailField)

                'keep order for print summary price of move order from
                Select Case frontFunctionID
                    Case EnumFrontEndBackEndFunctionID.FunctionID_MoveOrder, EnumFrontEndBackEndFunctionID.FunctionID_MoveOrderTable
                        ' The copy is taken before header rows are removed and names are prefixed,
                        ' so the move-order-from summary below works on the full result.
                        dtForMoveOrderFrom = dtGetOrderForPrint.Copy
                End Select

                'remove order header and customer header out of list order
                If jobOrderSummaryPrintProperty.IncludeOrderComment = True Then
                    For rowIndex = 0 To dtGetOrderForPrint.Rows.Count - 1
                        If rowIndex >= dtGetOrderForPrint.Rows.Count Then
                            Exit For
                        End If
                        ' Rows of ProductSetType 14 and 15 are dropped only when order comments
                        ' are included.
                        Select Case dtGetOrderForPrint.Rows(rowIndex)("ProductSetType")
                            Case 14, 15
                                ' Step back after RemoveAt so the shifted row is still examined.
                                dtGetOrderForPrint.Rows.RemoveAt(rowIndex)
                                rowIndex = rowIndex - 1
                        End Select
                    Next
                End If
                pRoMiSeUtil.pRoMiSeUtil.SetProductNameBySaleMode(dtGetOrderForPrint, "ProductName", "PrefixTextPrinting")

                Select Case programPropertyValue
                    Case PRINTSUMMARYPRICE_DISPLAYASPRINTTOKITCHEN
                        ' Combining is done only in mode 3 and only when each added amount creates
                        ' a new record.
                        If IsCombineProduct And clsUtilData.POSAmountWhenAddOrderType = clsUtilData.AddAmountOrderType.AddNewRecord Then
                            CombinePrintOrderByAmount(dtGetOrder, dtGetCustomerPriceAndDiscount)
                        End If
                End Select
            End If


            '@1 => there is nothing to display or print
            Select Case programPropertyValue
                ' Mode 3 prints from dtGetOrder, so its row count decides validity. The other
                ' modes print from dtGetOrderForPrint.
                Case PRINTSUMMARYPRICE_DISPLAYASPRINTTOKITCHEN
                    If dtGetOrder.Rows.Count = 0 Then
                        isValid = False
                    Else
                        isValid = True
                    End If
                Case Else
                    'no any order for print summary price
                    If dtGetOrderForPrint.Rows.Count = 0 Then
                        isValid = False
                    Else
                        isValid = True
                    End If
            End Select

            If isValid = True Then

                '@2 => prepare printer name at header
                If jobOrderProperty.PrinterNameAtHeader <> "" Then
                    ' For CZ the printer name goes at the top of the slip. For other companies it
                    ' is added after the customer lines at 556.
                    Select Case clsUtilData.POSMainSystemCompany
                        Case MainSystemForCompany.CZ
                            arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData("", jobOrderProperty.PrinterNameAtHeader, "", 18, False, 0))
                    End Select
                End If

                '@3 => prepare reprint header
                If reprintHeader <> "" Then
                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(reprintHeader, "", 7, False))
                End If

                '@4 => prepare print header order
                If dtJobOrderHeader.Rows.Count <> 0 Then
                    GenerateJobOrderForHeaderOrFooter(clsVariable, dtJobOrderHeader, True, 0)
                End If

                Select Case clsUtilData.POSMainSystemCompany
                    Case MainSystemForCompany.CZ

                        '@5 => select queue no or table no or customer name is for specify at kitchen folder
                        If Trim(queueNo) <> "" Then
                            printText = queueNo
                        ElseIf Trim(tableNo) <> "" Then
                            printText = POSLanguageFunction.GetLanguageText(25, 25, "โต๊ะ") & " " & tableNo
                        Else
                            printText = (POSLanguageFunction.GetLanguageText(25, 27, "ชื่อ : ") + customerName)
                        End If
                        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(printText, "", 6, False))

                        If allMergeTableNo <> "" Then
                            'for each merge print must print seperate list of tableno that merge
                            printText = POSLanguageFunction.GetLanguageText(25, 36, "จากโต๊ะ") & " " & allMergeTableNo
                            arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(printText, "", 6, False))
                        End If
                    Case Else

                        '@5 => prepare queue header in job order print (not print for CZ company)
                        Select Case clsUtilData.POSCurrentInterface
                            Case ShopType.FastFood
                                ' Setting 2 gives customer, queue, table, or blank. Setting 1
                                ' gives queue, table, customer. Any other value gives table,
                                ' queue, customer. Property 2 = 1 adds the table label in front of
                                ' the table number.
                                Select Case jobOrderFormat.PrintQueueNoOrTableNoOrder
                                    Case 2 'for show customer name on queue no  header in job order print
                                        If Trim(customerName) <> "" Then
                                            printText = customerName
                                        ElseIf Trim(queueNo) <> "" Then
                                            printText = queueNo
                                        ElseIf Trim(tableNo) <> "" Then
                                            If ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 2, 0) = 1 Then
                                                printText = POSLanguageFunction.GetLanguageText(25, 25, "โต๊ะ") & " " & tableNo
                                            Else
                                                printText = tableNo
                                            End If
                                        Else
                                            printText = ""
                                        End If
                                    Case 1
                                        If Trim(queueNo) <> "" Then
                                            printText = queueNo
                                        ElseIf Trim(tableNo) <> "" Then
                                            If ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 2, 0) = 1 Then
                                                printText = POSLanguageFunction.GetLanguageText(25, 25, "โต๊ะ") & " " & tableNo
                                            Else
                                                printText = tableNo
                                            End If
                                        Else
                                            printText = customerName
                                        End If
                                    Case Else
                                        If Trim(tableNo) <> "" Then
                                            If ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 2, 0) = 1 Then
                                                printText = POSLanguageFunction.GetLanguageText(25, 25, "โต๊ะ") & " " & tableNo
                                            Else
                                                printText = tableNo
                                            End If
                                        ElseIf Trim(queueNo) <> "" Then
                                            printText = queueNo
                                        Else
                                            printText = customerName
                                        End If
                                End Select
                                ' For example, queue "A12" with a submit count of 3 prints "A12 -
                                ' 3". A count of 1 or less, including -1, adds nothing.
                                If jobOrderSummaryPrintProperty.PrintNoSubmitOrderAtQueueHeader = True And noSubmitOrder > 1 Then
                                    printText = printText & " - " & noSubmitOrder
                                End If
                                arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(printText, "", 6, False))

                            Case ShopType.Bowling, ShopType.Restaurant
                                'print queue number or customer name on checker job order and receipt
                                If clsUtilData.POSShopProperty("FastFoodAddCustomerDetailForNewTransaction") = 0 Then
                                    If memberCode <> "" Then
                                        printText = POSLanguageFunction.GetLanguageText(25, 11, "Code :") & " " & memberCode
                                        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(printText, "", 5, False))
                                    End If
                                    If customerName <> "" Then
                                        printText = POSLanguageFunction.GetLanguageText(25, 12, "Name :") & " " & customerName
                                        If jobOrderSummaryPrintProperty.PrintNoSubmitOrderAtQueueHeader = True And noSubmitOrder > 1 Then
                                            printText = printText & " - " & noSubmitOrder
                                        End If
                                        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(printText, "", 5, False))
                                    End If
                                Else
                                    printText = queueNo
                                    If jobOrderSummaryPrintProperty.PrintNoSubmitOrderAtQueueHeader = True And noSubmitOrder > 1 Then
                                        printText = printText & " - " & noSubmitOrder
                                    End If
                                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(printText, "", 6, False))
                                End If
                        End Select

                End Select

                Select Case frontFunctionID
                    Case 17
                        ' For function 17 in mode 3, the cancel lines are left out and the order
                        ' number and date footer stay. In other modes the cancel time, staff name
                        ' and reason are printed, and that footer is skipped.
                        Select Case programPropertyValue
                            Case PRINTSUMMARYPRICE_DISPLAYASPRINTTOKITCHEN
                                isPrintOrderNoAndDateFooter = True
                            Case Else
                                printText = POSLanguageFunction.GetLanguageText(25, 13, "Cancel Time:") & " " & pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForDisplay(printDateTime, clsUtilData.StringFormat_PrintReceiptDateTime, clsUtilData.CurrentCultureString)
                                arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(printText, "", 0, False))

                                'for show staff name
                                Select Case clsUtilData.POSMainSystemCompany
                                    Case MainSystemForCompany.CZ
                                    Case Else
                                        printText = POSLanguageFunction.GetLanguageText(25, 32, "By") & " " & orderStaffName
                                        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(printText, "", 0, False))
                                End Select

                                If jobOrderSummaryPrintProperty.IsPrintReasonForVoidOrder = True Then
                                    printText = POSLanguageFunction.GetLanguageText(25, 33, "หมายเหตุ") & " " & reprintReason
                                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(printText, "", 0, False))
                                End If

                                isPrintOrderNoAndDateFooter = False
                        End Select
                    Case Else
                        isPrintOrderNoAndDateFooter = True
                End Select

                If isPrintOrderNoAndDateFooter = True Then
                    'print no paymentOrder and date time at footer of the job order
                    If noSubmitOrder <> -1 Then
                        printText = POSLanguageFunction.GetLanguageText(25, 15, "Order No.") & " " & CStr(noSubmitOrder)
                        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(printText, "", 0, False))
                    End If

                    If dtGetOrderForPrint.Rows.Count > 0 Then
                        If IsDBNull(dtGetOrderForPrint.Rows(0)("SubmitOrderDateTime")) = False Then
                            pdtSaleDate = dtGetOrderForPrint.Rows(0)("SubmitOrderDateTime")
                        End If
                    End If

                    Select Case clsUtilData.POSMainSystemCompany
                        Case MainSystemForCompany.CZ

                            ' The staff name is on the customer line when that line prints.
                            If jobOrderFormat.NotPrintNoCustomer = True Then
                                '2- Date Time Staff name
                                printText = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForDisplay(printDateTime, clsUtilData.StringFormat_PrintReceiptDateTime, clsUtilData.CurrentCultureString) & " " & orderStaffName
                            Else
                                '2- Date Time
                                printText = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForDisplay(printDateTime, clsUtilData.StringFormat_PrintReceiptDateTime, clsUtilData.CurrentCultureString)
                            End If
                        Case Else
                            '2- Date Time Staff name
                            printText = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForDisplay(printDateTime, clsUtilData.StringFormat_PrintReceiptDateTime, clsUtilData.CurrentCultureString) & " " & orderStaffName

                    End Select
                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(printText, "", 0, False))
                End If

                Select Case clsUtilData.POSMainSystemCompany
                    Case MainSystemForCompany.CZ
                        If jobOrderFormat.NotPrintNoCustomer = False Then
                            'cash customer that is customer number 
                            printText = POSLanguageFunction.GetLanguageText(25, 14, "ลูกค้า :") & " " & noCustomer
                            printSubText = orderStaffName
                            arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(printText, printSubText, 0, False))
                        End If
                    Case Else
                        'print customer number or order computer name on checker
                        If jobOrderFormat.PrintOrderComputer = True Then
                            ' The computer name comes from the first row of the unfiltered input
                            ' table, not from this printer's filtered copy.
                            If dtPrintOrderForSummary.Rows.Count > 0 Then
                                printSubText = dtPrintOrderForSummary.Rows(0)("OrderComputerName")
                            Else
                                printSubText = ""
                            End If
                        Else
                            printSubText = ""
                        End If

                        Select Case clsUtilData.POSCurrentInterface
                            Case ShopType.FastFood
                                If jobOrderFormat.NotPrintNoCustomer = False Then
                                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(POSLanguageFunction.GetLanguageText(25, 14, "ลูกค้า :") & " " & noCustomer, printSubText, 0, False))
                                Else
                                    If printSubText <> "" Then
                                        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(printSubText, "", 0, False))
                                    End If
                                End If
                            Case ShopType.Bowling, ShopType.Restaurant
                                'Print order computer
                                If clsUtilData.POSShopProperty("ReleaseReserveTime") > 1 And clsUtilData.POSShopProperty("ReleaseReserveTime") <= 10 Then
                                    If jobOrderFormat.NotPrintNoCustomer = False Then
                                        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(POSLanguageFunction.GetLanguageText(25, 14, "ลูกค้า :") & " " & noCustomer, printSubText, 0, False))
                                    Else
                                        If printSubText <> "" Then
                                            arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(printSubText, "", 0, False))
                                        End If
                                    End If
                                End If

                        End Select
                End Select

                ' The reference line needs property 82 = 2 and a non-empty reference number.
                If ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, ProgramPropertyFunction.ProgramProperty.PrintBillReceiptReferenceNo, 0) = 2 _
                    And billDetailRefNo <> "" Then
                    'print ref no for credit bill detial
                    printText = POSLanguageFunction.GetLanguageText(25, 44, "Ref.") & " " & billDetailRefNo
                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(printText, "", 0, False))
                End If

                If jobOrderProperty.PrinterNameAtHeader <> "" Then
                    Select Case clsUtilData.POSMainSystemCompany
                        Case MainSystemForCompany.CZ
                            'printer name is printed at header
                        Case Else
                            arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData("", jobOrderProperty.PrinterNameAtHeader, "", 13, False, 0))
                    End Select
                End If

                Select Case programPropertyValue
                    Case PRINTSUMMARYPRICE_DISPLAYASPRINTTOKITCHEN
                        '@6 - 7 => print the list of order detail in each list of category and subcate name of job order
                        currentOrderGroupID = 0
                        oldFlexibleProductID = 0
                        ' Sorting keeps the rows of one OrderGroupID and OrderLinkID together. A
                        ' flexible package header is printed once on each printer's slip each time
                        ' OrderLinkID changes, tracked by oldFlexibleProductID.
                        Dim selectDataView As DataView = dtGetOrder.DefaultView
                        selectDataView.Sort = "OrderGroupID, OrderLinkID, OrderDetailID "
                        dtGetOrderForPrint = New DataTable 'for handle check condition that not print any information of order price header and footer to checker
                        For rowIndex = 0 To selectDataView.Count - 1
                            If selectDataView(rowIndex)("ProductSetType") = -6 _
                                    AndAlso oldFlexibleProductID <> selectDataView(rowIndex)("OrderLinkID") Then
                                If jobOrderProperty.SpaceBetweenOrder <> SpaceBetweenOrder_Number.None Then
                                    isPrintSpaceBetweenOrder = True
                                    ' No space is added before the first row. Later rows get a
                                    ' space only when the previous row is of type -6 or -1.
                                    Select Case rowIndex
                                        Case 0
                                            isPrintSpaceBetweenOrder = False
                                        Case Is >= 1
                                            Select Case selectDataView(rowIndex - 1)("ProductSetType")
                                                Case -6, -1
                                                    isPrintSpaceBetweenOrder = True
                                                Case Else
                                                    isPrintSpaceBetweenOrder = False
                                            End Select
                                        Case Else
                                            isPrintSpaceBetweenOrder = False
                                    End Select
                                    If isPrintSpaceBetweenOrder = True Then
                                        'print space between set or category
                                        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData("", "", "", 14, False, 0))
                                    End If
                                End If

                                'print category for flexible package
                                GenerateJobOrderForFlexibleProductHeader(selectDataView, CInt(selectDataView(rowIndex)("OrderLinkID")), _
                                                                         dtGetCustomerPriceAndDiscount, False, True, currentOrderGroupID)
                                oldFlexibleProductID = CInt(selectDataView(rowIndex)("OrderLinkID"))
                            End If
                            ' Types 6 and 7 are skipped only after the flexible header check
                            ' above, so their package header is still printed.
                            Select Case selectDataView(rowIndex)("ProductSetType")
                                Case 6, 7
                                    Continue For
                            End Select
                            ' A DurationTime of 0 goes to the normal product layout. Any other
                            ' value goes to the spa layout.
                            Select Case selectDataView(rowIndex)("DurationTime")
                                Case 0
                                    GenerateJobOrderForNormalProduct(transSaleMode, selectDataView(rowIndex), dtGetOrderForPrint, dtGetCustomerPriceAndDiscount, tableNo, _
                                                                     False, True, useFontType, currentOrderGroupID)
                                Case Else
                                    GenerateJobOrderForSpaProduct(selectDataView(rowIndex), New DataTable, dtGetOrderForPrint, dtGetCustomerPriceAndDiscount, False, useFontType)
                            End Select
                        Next

                    Case Else

                        '@7 => print the list of order header in each type with set print summary price
                        GenerateProductAndPriceDetailForPrintSummaryPrice(frontFunctionID, jobOrderSummaryPrintProperty, useFontType, _
                                                                   IsCombineProduct, isDisplayPrice, isDisplayAmountFirst, False, dtGetOrderForPrint, dtGetCustomerPriceAndDiscount, _
                                                                   discountAmount, serviceCharge, serviceChargeVAT, excludeVATAmount, totalAmount)

                End Select


                ' A supplied footer table takes precedence. Otherwise the shop's summary price
                ' lines of type 7 are loaded, and a DBNull line prints blank.
                If dtJobOrderFooter.Rows.Count <> 0 Then
                    '@8 => print the footer of job order
                    GenerateJobOrderForHeaderOrFooter(clsVariable, dtJobOrderFooter, False, useFontType)
                Else
                    '@8 => print the footer of job order
                    dtGetOrderForPrint = JobOrderSQL.GetSummaryPriceHeaderFooter(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, 7)
                    For rowIndex = 0 To dtGetOrderForPrint.Rows.Count - 1
                        If IsDBNull(dtGetOrderForPrint.Rows(rowIndex)("TextInLine")) = False Then
                            printText = dtGetOrderForPrint.Rows(rowIndex)("TextInLine")
                        Else
                            printText = ""
                        End If
                        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(printText, "", "", 1, False, useFontType))
                    Next
                End If

                'check and set printer name for print summary price
                CheckAndSetPrinterNameForPrintSummaryPrice(tableID, oneOrderSummaryPrinterListProperty)

                'area print job order
                For rowIndex = 0 To oneOrderSummaryPrinterListProperty.PrinterName.Length - 1
                    ' Empty printer names in the list are skipped.
                    If oneOrderSummaryPrinterListProperty.PrinterName(rowIndex) <> "" Then

                        ' Printer settings matter only for direct printing. In database mode the
                        ' name is passed to the saved job instead.
                        If clsUtilData.POSJobOrderToDBFeature = JobOrderToDBFeature_Data.NoneFeature Then
                            'set printer name for print
                            pdocJobOrder.PrinterSettings.PrinterName = Trim(oneOrderSummaryPrinterListProperty.PrinterName(rowIndex))
                            ' An unknown printer name falls back to the computer's default
                            ' printer.
                            If pdocJobOrder.PrinterSettings.IsValid = False Then 'use default printer as user set in computer
                                pdocJobOrder.PrinterSettings.PrinterName = PrintUtilNET.PritUtilNET.PrintDocumentDefaultPrinter(pdocJobOrder.PrinterSettings)
                            End If
                        End If
                        If clsUtilData.POSSaveToLogFile = True Then
                            clsUtilData.WriteJobOrderToLogFile("Print Summary Checker To Printer : " & _
                                                                oneOrderSummaryPrinterListProperty.PrinterName(rowIndex), _
                                                                 "", clsVariable.LogFileExtName)
                        End If

                        ' Repeats the output printCopyCount times for each printer. In
                        ' database mode every repeat saves a separate queued job instead of
                        ' printing.
                        For colIndex = 0 To printCopyCount - 1
                            If clsUtilData.POSJobOrderToDBFeature <> JobOrderToDBFeature_Data.NoneFeature Then
                                'save data to print job order table in the server
                                SavePrintJobOrderIntoDB(transID, transComID, listOfSaveOrderID, orderFromComID, 1, 0, _
                                                         oneOrderSummaryPrinterListProperty.PrinterName(rowIndex), printerProperty, saleDate, False)
                            Else
                                PrintJobOrderToPrinter(True, False)
                            End If
                        Next
                    End If

                Next

                'clear data from array of print order that not use any more
                arrayPOSOrderToPrint.Clear()

                ' The move-order-from summary runs after the buffer is cleared, and only for
                ' the two move-order functions in modes that fetch totals. It is given the original comment
                ' table, not this printer's copy.
                If isDisplayPrice = True Then
                    Select Case frontFunctionID
                        Case EnumFrontEndBackEndFunctionID.FunctionID_MoveOrder, EnumFrontEndBackEndFunctionID.FunctionID_MoveOrderTable
                            GenerateAndPrintSummaryPriceForMoveOrderFrom(useFontType, jobOrderSummaryPrintProperty, listOfPrintJobOrderSummaryProperty, printerProperty, _
                                                                             IsCombineProduct, isDisplayAmountFirst, transID, transComID, _
                                                                             listOfSaveOrderID, dtForMoveOrderFrom, dtCommentForSummary, memberCode, orderStaffName, frontFunctionID, _
                                                                             isFromTempTable, printDateTime, orderFromComID, dtJobOrderHeader, dtJobOrderFooter, saleDate, isForPrintCheckerSummary, dataFromDepositOrder)
                    End Select
                End If
            End If
        Next
        'check and update no submit order of the transaction
        Select Case frontFunctionID
            ' After all printers are done, the submit count of the transaction is raised once. The
            ' customer summary pass always updates it. The checker pass updates it only when
            ' property 59 is 0, so when both slips run the count goes up only once. A slip
            ' turned off at the start never reaches this point.
            Case 0
                programPropertyValue = 0
                If isForPrintCheckerSummary = True Then
                    If ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, ProgramPropertyFunction.ProgramProperty.PrintProductPriceForCustomer, 0) = 0 Then
                        programPropertyValue = 1
                    End If
                Else
                    programPropertyValue = 1
                End If
                If programPropertyValue <> 0 Then
                    JobOrderSQL.UpdateNoOfSubmitOrderFromTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, isFromTempTable)
                End If
        End Select

    End Sub
#End Region

End Class
