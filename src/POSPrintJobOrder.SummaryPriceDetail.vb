' Builds the price-summary part of a job-order printout by appending formatted rows to the
' class-level arrayPOSOrderToPrint list. Each row of the order table becomes one or more print
' rows. A row may be preceded by an order-group header and followed by its comments, with optional
' blank separators between orders. When prices are shown, a totals block follows: an order total,
' the caller's subtotal, discount, service charge and VAT lines, and a rounded grand total that is
' also written back through transactionTotalPrice. Move-from prints negate amounts, and cancel and
' move-from totals are printed negated.
Imports System.Net.Sockets

Partial Public Class POSPrintJobOrder

#Region "Print Summary Price"
    ''' <summary>
    ''' Appends rows in table order, so dtOrderForPrintSummary must already have rows of one
    ''' OrderGroupID next to each other; otherwise a group header is printed again each time the ID
    ''' changes. transactionTotalPrice comes in as the subtotal. Only when isDisplayPrice is True,
    ''' it leaves as subtotal minus discount plus service charge, service-charge VAT and exclude
    ''' VAT, rounded.
    ''' </summary>
    Private Sub GenerateProductAndPriceDetailForPrintSummaryPrice(ByVal frontFunctionID As Integer,
                                                                  ByVal summaryProperty As JobOrderSummaryPrintProperty_Data,
                                                                  ByVal useFontType As Integer,
                                                                  ByVal isGroupSameProduct As Boolean,
                                                                  ByVal isDisplayPrice As Boolean,
                                                                  ByVal isDisplayAmountFirst As Boolean,
                                                                  ByVal isForMoveOrderFrom As Boolean,
                                                                  ByVal dtOrderForPrintSummary As DataTable,
                                                                  ByVal dtComment As DataTable,
                                                                  ByVal discountPrice As Decimal,
                                                                  ByVal serviceCharge As Decimal,
                                                                  ByVal serviceChargeVAT As Decimal,
                                                                  ByVal excludeVAT As Decimal,
                                                                  ByRef transactionTotalPrice As Decimal)


        Dim isProductNormal As Boolean

        ' Holds the OrderGroupID last compared for headers; a row whose ID differs triggers a
        ' header. It starts at 0, so a first row with OrderGroupID 0 gets no header.
        Dim tmpOrderGroupID As Integer
        ' Running sum of line prices and comment prices across all printed orders. It is printed
        ' only when isDisplayPrice is True, as the Total For Order, Cancel or Move line.
        Dim tmpTotalForOrderPrice As Decimal

        Dim labelText As String
        Dim tmpPriceString As String
        Dim tmpAmountString As String
        Dim tmpProductNameWithProductLink As String
        Dim tmpPrice As Decimal

        Dim tmpVATexc As Decimal

        Dim isForCancelOrder As Boolean
        ' Negating amounts applies only to the source side of a move. A plain cancel leaves this
        ' False, so its lines print positive amounts and only the order total is negated further
        ' down.
        Select Case frontFunctionID
            Case EnumFrontEndBackEndFunctionID.FunctionID_MoveOrder, EnumFrontEndBackEndFunctionID.FunctionID_MoveOrderTable
                If isForMoveOrderFrom = True Then
                    isForCancelOrder = True
                Else
                    isForCancelOrder = False
                End If
            Case Else
                isForCancelOrder = False
        End Select

        ' Receives the lines returned by CreateStringForPrintProductNameToKitchen when the
        ' amount-first layout is used without prices.
        Dim arrString() As String

        ' Grouped mode prints every row in table order as a flat line, combo and promotion-set
        ' rows included. The other mode prints combo and promotion-set rows only beneath the
        ' parent that links to them.
        If isGroupSameProduct Then 'รวมสินค้าที่เหมือนกัน
            tmpOrderGroupID = 0

            'แบ่งให้แต่ละสินค้าไปอยู่ในกลุ่ม
            For i = 0 To dtOrderForPrintSummary.Rows.Count - 1
                'เช็คว่าไม่ใช่ Order Group เดิม
                If tmpOrderGroupID <> dtOrderForPrintSummary.Rows(i)("OrderGroupID") Then

                    'เรียกชื่อ Order Group ว่าพิมพ์ชื่ออะไร
                    If IsDBNull(dtOrderForPrintSummary.Rows(i)("GroupNoPrintName")) = True Then
                        ' DBNull is replaced in the DataTable itself, so the caller's table is
                        ' changed and the Trim comparison below always sees a string.
                        dtOrderForPrintSummary.Rows(i)("GroupNoPrintName") = ""
                    End If

                    'ถ้าชื่อ Order Group ไม่ว่าง
                    If Trim(dtOrderForPrintSummary.Rows(i)("GroupNoPrintName")) <> "" Then
                        'เพิ่มรายการ Order
                        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(
                                                 "", dtOrderForPrintSummary.Rows(i)("GroupNoPrintName"), "", EnumOrderColumnDetailType.JobOrderGroup, False, 0))

                    End If

                    ' Updated after the header check so the following rows of the same group do
                    ' not get another header.
                    tmpOrderGroupID = dtOrderForPrintSummary.Rows(i)("OrderGroupID")
                End If

                ' Cancel prints the bare name. Other functions prefix "O " in the name-first
                ' layout, where the name starts the line, and leave it off in the amount-first
                ' layout, where the amount starts it.
                Select Case frontFunctionID
                    Case EnumFrontEndBackEndFunctionID.FunctionID_CancelOrder
                        tmpProductNameWithProductLink = dtOrderForPrintSummary.Rows(i)("ProductName")

                    Case Else
                        If isDisplayAmountFirst = False Then
                            tmpProductNameWithProductLink = "O " & dtOrderForPrintSummary.Rows(i)("ProductName")
                        Else
                            tmpProductNameWithProductLink = dtOrderForPrintSummary.Rows(i)("ProductName")
                        End If
                End Select


                ' Combo and promotion-set rows overwrite whatever name was built above with a
                ' six-space indent, so they lose the "O " prefix and sit indented under the line
                ' before them.
                Select Case dtOrderForPrintSummary.Rows(i)("ProductSetType")
                    Case EnumProductSetType.SetCombo, EnumProductSetType.SetPromotionSet
                        tmpProductNameWithProductLink = "      " & dtOrderForPrintSummary.Rows(i)("ProductName")
                        isProductNormal = False
                    Case Else
                        isProductNormal = True
                End Select

                '** พิมพ์ราคา
                If isDisplayPrice = True Then
                    ' The amount is negated only for the from side of a move; for example, Amount
                    ' 2 prints as the formatted value of -2.
                    If isForCancelOrder = False Then
                        tmpAmountString = Format(dtOrderForPrintSummary.Rows(i)("Amount"), FrontUtil.clsUtilData.StringFormat_Amount)
                    Else
                        tmpAmountString = Format(-dtOrderForPrintSummary.Rows(i)("Amount"), FrontUtil.clsUtilData.StringFormat_Amount)
                    End If

                    ' The line price is unit price times quantity; for example, Price 45 and
                    ' Amount 2 give 90. It is not negated even when the amount is, and it feeds
                    ' the running order total below.
                    tmpPrice = dtOrderForPrintSummary.Rows(i)("Price") * dtOrderForPrintSummary.Rows(i)("Amount")
                    tmpPriceString = Format(tmpPrice, FrontUtil.clsUtilData.StringFormat_Price)

                    ' The name-first layout fills name, amount and price columns. The amount-first
                    ' layout uses OrderAmountProductNamePrice with the first two values swapped.
                    If isDisplayAmountFirst = False Then
                        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(
                                            tmpProductNameWithProductLink, tmpAmountString, tmpPriceString, EnumOrderColumnDetailType.OrderWithServeAndVATColumn, False, useFontType))
                    Else
                        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(
                                           tmpAmountString, tmpProductNameWithProductLink, tmpPriceString, EnumOrderColumnDetailType.OrderAmountProductNamePrice, False, useFontType))
                    End If
                Else

                    'เช็คว่าเป็น Product ที่สั่งแบบไม่ลงราคา
                    tmpAmountString = "" 'เงินเป็น ว่าง

                    If isForCancelOrder = False Then
                        ' Without prices the middle column is blank, and the quantity goes in the
                        ' third column, the slot that otherwise holds the price.
                        tmpPriceString = Format(dtOrderForPrintSummary.Rows(i)("Amount"), FrontUtil.clsUtilData.StringFormat_Amount) 'จำนวนเป็น จำนวน
                    Else
                        tmpPriceString = Format(-dtOrderForPrintSummary.Rows(i)("Amount"), FrontUtil.clsUtilData.StringFormat_Amount) 'จำนวนเป็น จำนวน
                    End If

                    'เพิ่มรายการ Order
                    If isDisplayAmountFirst = False Then
                        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(
                                      tmpProductNameWithProductLink, tmpAmountString, tmpPriceString, EnumOrderColumnDetailType.OrderWithoutServeAndVATColumn, False, useFontType))
                    Else
                        ' In the amount-first layout, the quantity and name are combined by
                        ' CreateStringForPrintProductNameToKitchen into an array of lines. Each
                        ' non-empty line is printed in the first column with the other two blank.
                        arrString = JobOrderModule.CreateStringForPrintProductNameToKitchen(tmpPriceString, tmpProductNameWithProductLink)

                        For ii = 0 To arrString.Length - 1
                            If arrString(ii) <> "" Then
                                arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(
                                                          arrString(ii), "", "", EnumOrderColumnDetailType.OrderWithoutServeAndVATColumn, False, useFontType))
                            End If
                        Next

                    End If

                End If

                'หาราคา Total ของ Order นี้
                tmpTotalForOrderPrice += tmpPrice

                '***Print Comment
                If summaryProperty.IncludeOrderComment = True Then
                    ' Comments for this row are printed straight after it. The value left in
                    ' tmpPrice after the call is then added to the order total, so comment prices
                    ' count toward the printed total.
                    GeneratePrintSummaryPriceForCommentOrder(dtOrderForPrintSummary.Rows(i), dtComment,
                                                             isDisplayPrice, isDisplayAmountFirst, isForCancelOrder, useFontType,
                                                             tmpPrice)
                    tmpTotalForOrderPrice += tmpPrice
                End If

                'พิมพ์เส้นทึบ
                If jobOrderProperty.SpaceBetweenOrder > 0 And i <> dtOrderForPrintSummary.Rows.Count - 1 Then
                    ' A blank row separates orders when SpaceBetweenOrder is positive. It is
                    ' skipped after the last table row, so no gap sits between the final order and
                    ' what follows.
                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(
                                                          "", "", "", EnumOrderColumnDetailType.BlankLine, False, 0))
                End If
            Next
        Else
            ' Non-grouped mode. Here tmpOrderGroupID relies on its default value 0, matching the
            ' explicit reset in the grouped branch.
            For i = 0 To dtOrderForPrintSummary.Rows.Count - 1
                'เช็คว่าไม่ใช่ Order Group เดิม
                If tmpOrderGroupID <> dtOrderForPrintSummary.Rows(i)("OrderGroupID") Then

                    'เรียกชื่อ Order Group ว่าพิมพ์ชื่ออะไร
                    If IsDBNull(dtOrderForPrintSummary.Rows(i)("GroupNoPrintName")) = True Then
                        dtOrderForPrintSummary.Rows(i)("GroupNoPrintName") = ""
                    End If

                    'ถ้าชื่อ Order Group ไม่ว่าง
                    If Trim(dtOrderForPrintSummary.Rows(i)("GroupNoPrintName")) <> "" Then
                        'เพิ่มรายการ Order
                        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(
                                                    "", dtOrderForPrintSummary.Rows(i)("GroupNoPrintName"), "", EnumOrderColumnDetailType.JobOrderGroup, False, 0))

                    End If

                    tmpOrderGroupID = dtOrderForPrintSummary.Rows(i)("OrderGroupID")
                End If

                ' Combo and promotion-set rows are skipped as top-level items and are printed only
                ' by the link scan under their parent. The group-header check above has already
                ' run for them, so a skipped row can still emit a header.
                Select Case dtOrderForPrintSummary.Rows(i)("ProductSetType")
                    Case EnumProductSetType.SetCombo,
                            EnumProductSetType.SetPromotionSet
                        ' ไม่ตรวจสอบว่าเป็น StockProductID นี้แสดงรายละเอียอย่างเต็มหรือไม่
                        Continue For
                End Select

                ' Same naming rules as the grouped branch: the bare name for cancel, and the "O "
                ' prefix only in the name-first layout.
                Select Case frontFunctionID
                    Case EnumFrontEndBackEndFunctionID.FunctionID_CancelOrder
                        tmpProductNameWithProductLink = dtOrderForPrintSummary.Rows(i)("ProductName")

                    Case Else
                        If isDisplayAmountFirst = False Then
                            tmpProductNameWithProductLink = "O " & dtOrderForPrintSummary.Rows(i)("ProductName")
                        Else
                            tmpProductNameWithProductLink = dtOrderForPrintSummary.Rows(i)("ProductName")
                        End If
                End Select

                '** พิมพ์ราคา
                If isDisplayPrice = True Then
                    If isForCancelOrder = False Then
                        tmpAmountString = Format(dtOrderForPrintSummary.Rows(i)("Amount"), FrontUtil.clsUtilData.StringFormat_Amount)
                    Else
                        tmpAmountString = Format(-dtOrderForPrintSummary.Rows(i)("Amount"), FrontUtil.clsUtilData.StringFormat_Amount)
                    End If

                    ' Same price computation as the grouped branch: Price times Amount, kept
                    ' positive even when the amount is shown negated.
                    tmpPrice = dtOrderForPrintSummary.Rows(i)("Price") * dtOrderForPrintSummary.Rows(i)("Amount")
                    tmpPriceString = Format(tmpPrice, FrontUtil.clsUtilData.StringFormat_Price)

                    If isDisplayAmountFirst = False Then
                        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(
                                            tmpProductNameWithProductLink, tmpAmountString, tmpPriceString, EnumOrderColumnDetailType.OrderWithServeAndVATColumn, False, useFontType))
                    Else
                        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(
                                           tmpAmountString, tmpProductNameWithProductLink, tmpPriceString, EnumOrderColumnDetailType.OrderAmountProductNamePrice, False, useFontType))
                    End If
                Else

                    'เช็คว่าเป็น Product ที่สั่งแบบไม่ลงราคา
                    tmpAmountString = "" 'เงินเป็น ว่าง
                    ' As in the grouped branch, the quantity takes the third column when prices
                    ' are hidden.
                    If isForCancelOrder = False Then
                        tmpPriceString = Format(dtOrderForPrintSummary.Rows(i)("Amount"), FrontUtil.clsUtilData.StringFormat_Amount) 'จำนวนเป็น จำนวน
                    Else
                        tmpPriceString = Format(-dtOrderForPrintSummary.Rows(i)("Amount"), FrontUtil.clsUtilData.StringFormat_Amount) 'จำนวนเป็น จำนวน
                    End If

                    'เพิ่มรายการ Order

                    If isDisplayAmountFirst = False Then
                        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(
                                      tmpProductNameWithProductLink, tmpAmountString, tmpPriceString, EnumOrderColumnDetailType.OrderWithoutServeAndVATColumn, False, useFontType))
                    Else
                        arrString = JobOrderModule.CreateStringForPrintProductNameToKitchen(tmpPriceString, tmpProductNameWithProductLink)

                        For ii = 0 To arrString.Length - 1
                            If arrString(ii) <> "" Then
                                arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(
                                                          arrString(ii), "", "", EnumOrderColumnDetailType.OrderWithoutServeAndVATColumn, False, useFontType))
                            End If
                        Next

                    End If

                End If

                'หาราคา Total ของ Order นี้
                tmpTotalForOrderPrice += tmpPrice

                'Print Order Link
                If dtOrderForPrintSummary.Rows(i)("ProductSetType") = EnumProductSetType.SetNormal OrElse
                    dtOrderForPrintSummary.Rows(i)("ProductSetType") = EnumProductSetType.SetComposition OrElse
                    dtOrderForPrintSummary.Rows(i)("ProductSetType") = EnumProductSetType.SetWithPrice Then

                    'Select ProductLink ของรายการนั้นๆ
                    For j = 0 To dtOrderForPrintSummary.Rows.Count - 1
                        'Select Order Link
                        If dtOrderForPrintSummary.Rows(i)("OrderDetailID") = dtOrderForPrintSummary.Rows(j)("OrderLinkID") Then

                            ' Reached for each row j linked to parent i, meaning its OrderLinkID
                            ' equals the parent's OrderDetailID. The whole table is scanned for
                            ' every normal, composition or with-price parent, so work grows with
                            ' the square of the row count. Linked rows appear in table order
                            ' directly under the parent.
                            Select Case frontFunctionID
                                Case EnumFrontEndBackEndFunctionID.FunctionID_CancelOrder
                                    tmpProductNameWithProductLink = dtOrderForPrintSummary.Rows(j)("ProductName")

                                Case Else
                                    If isDisplayAmountFirst = False Then
                                        tmpProductNameWithProductLink = "O " & dtOrderForPrintSummary.Rows(j)("ProductName")
                                    Else
                                        tmpProductNameWithProductLink = dtOrderForPrintSummary.Rows(j)("ProductName")
                                    End If
                            End Select

                            'Set เอา Link ของ Set Combo ออก
                            Select Case dtOrderForPrintSummary.Rows(j)("ProductSetType")
                                ' A linked combo or promotion-set row gets a five-space indent in
                                ' place of its "O " prefix, one space fewer than the grouped
                                ' branch uses.
                                Case EnumProductSetType.SetCombo, EnumProductSetType.SetPromotionSet
                                    tmpProductNameWithProductLink = "     " & dtOrderForPrintSummary.Rows(j)("ProductName")
                            End Select

                            '** พิมพ์ราคา
                            If isDisplayPrice = True Then
                                If isForCancelOrder = False Then
                                    tmpAmountString = Format(dtOrderForPrintSummary.Rows(j)("Amount"), FrontUtil.clsUtilData.StringFormat_Amount)
                                Else
                                    tmpAmountString = Format(-dtOrderForPrintSummary.Rows(j)("Amount"), FrontUtil.clsUtilData.StringFormat_Amount)
                                End If


                                ' The linked row's own Price times Amount is computed and later
                                ' added to the running total, so priced set components count
                                ' separately from their parent.
                                tmpPrice = dtOrderForPrintSummary.Rows(j)("Price") * dtOrderForPrintSummary.Rows(j)("Amount")
                                tmpPriceString = Format(tmpPrice, FrontUtil.clsUtilData.StringFormat_Price)

                                If isDisplayAmountFirst = False Then
                                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(
                                                tmpProductNameWithProductLink, tmpAmountString, tmpPriceString, EnumOrderColumnDetailType.OrderWithServeAndVATColumn, False, useFontType))
                                Else
                                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(
                                                     tmpAmountString, tmpProductNameWithProductLink, tmpPriceString, EnumOrderColumnDetailType.OrderAmountProductNamePrice, False, useFontType))
                                End If
                            Else

                                'เช็คว่าเป็น Product ที่สั่งแบบไม่ลงราคา
                                tmpAmountString = "" 'เงินเป็น ว่าง

                                If isForCancelOrder = False Then
                                    tmpPriceString = Format(dtOrderForPrintSummary.Rows(j)("Amount"), FrontUtil.clsUtilData.StringFormat_Amount) 'จำนวนเป็น จำนวน
                                Else
                                    tmpPriceString = Format(-dtOrderForPrintSummary.Rows(j)("Amount"), FrontUtil.clsUtilData.StringFormat_Amount) 'จำนวนเป็น จำนวน
                                End If

                                'เพิ่มรายการ Order
                                If isDisplayAmountFirst = False Then
                                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(
                                                 tmpProductNameWithProductLink, tmpAmountString, tmpPriceString, EnumOrderColumnDetailType.OrderWithoutServeAndVATColumn, False, useFontType))
                                Else
                                    ' Same line splitting as for top-level rows; empty strings in
                                    ' the returned array are not printed.
                                    arrString = JobOrderModule.CreateStringForPrintProductNameToKitchen(tmpPriceString, tmpProductNameWithProductLink)
                                    For ii = 0 To arrString.Length - 1
                                        If arrString(ii) <> "" Then
                                            arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(
                                                                      arrString(ii), "", "", EnumOrderColumnDetailType.OrderWithoutServeAndVATColumn, False, useFontType))
                                        End If
                                    Next
                                End If 'เช็คว่า Display ชื่อก่อน หรือ พิมพ์ จำนวน ก่อน

                            End If

                            'หาราคา Total ของ Order นี้
                            tmpTotalForOrderPrice += tmpPrice

                            'พิมพ์ตัว Comment (ถ้ามี)
                            If summaryProperty.IncludeOrderComment = True Then

                                'Create print Order comment
                                GeneratePrintSummaryPriceForCommentOrder(dtOrderForPrintSummary.Rows(j), dtComment,
                                                                         isDisplayPrice, isDisplayAmountFirst, isForCancelOrder, useFontType,
                                                                         tmpPrice)

                                ' Comments of a linked row are printed beneath that row, before
                                ' the parent's own comments, and their price is added to the total
                                ' in the same way.
                                tmpTotalForOrderPrice += tmpPrice
                            End If

                        End If 'เช็ค Order Link
                    Next 'วน Loop หา Order Link
                End If 'เช็ค Product Set Type

                'พิมพ์ตัว Comment (ถ้ามี)
                If summaryProperty.IncludeOrderComment = True Then

                    'Create print Order comment
                    GeneratePrintSummaryPriceForCommentOrder(dtOrderForPrintSummary.Rows(i), dtComment,
                                                             isDisplayPrice, isDisplayAmountFirst, isForCancelOrder, useFontType,
                                                             tmpPrice)

                    ' The parent's comments come after all of its linked rows. On paper, a
                    ' parent's comments therefore follow its set components rather than its own
                    ' line.
                    tmpTotalForOrderPrice += tmpPrice
                End If

                'พิมพ์เส้นทึบ
                If jobOrderProperty.SpaceBetweenOrder > 0 And i <> dtOrderForPrintSummary.Rows.Count - 1 Then
                    ' The separator follows each top-level order together with its linked rows and
                    ' comments, except when i is the last table row.
                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(
                                                 "", "", "", EnumOrderColumnDetailType.BlankLine, False, 0))
                End If
            Next
        End If

        ' Everything below runs only when prices are shown. With isDisplayPrice False, no totals
        ' are printed and transactionTotalPrice is left as passed in.
        If isDisplayPrice Then
            '******Print For Total Price************
            arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(
                                             "", "", "", EnumOrderColumnDetailType.OrderWithServeAndVATColumn, False, 0))

            ' After an empty separator row, the label and sign of the order total depend on the
            ' function. Example: with tmpTotalForOrderPrice 250, a cancel or a move-from prints
            ' -250, and every other case prints 250.
            Select Case frontFunctionID
                Case EnumFrontEndBackEndFunctionID.FunctionID_CancelOrder
                    labelText = FrontUtil.POSLanguageFunction.GetLanguageText(
                FrontUtil.EnumLanguageForm.TableAndMainForm,
                FrontUtil.EnumMainFormLanguageTextIndex.PrintJobOrder_Summary_TotalForCancel,
                "Total For Cancel ")
                    tmpPriceString = Format(tmpTotalForOrderPrice * -1, FrontUtil.clsUtilData.StringFormat_Price)
                ' The move-to side, where isForMoveOrderFrom is False, uses the ordinary
                ' order-total label and a positive value.
                Case EnumFrontEndBackEndFunctionID.FunctionID_MoveOrder, EnumFrontEndBackEndFunctionID.FunctionID_MoveOrderTable
                    If isForMoveOrderFrom = True Then
                        labelText = FrontUtil.POSLanguageFunction.GetLanguageText(
                                                    FrontUtil.EnumLanguageForm.TableAndMainForm,
                                                    FrontUtil.EnumMainFormLanguageTextIndex.PrintJobOrder_Summary_TotalForMove,
                                                    "Total For Move ")
                        ' The move-from total is negated, matching the negated amounts printed on
                        ' its lines.
                        tmpPriceString = Format(tmpTotalForOrderPrice * -1, FrontUtil.clsUtilData.StringFormat_Price)
                    Else
                        labelText = FrontUtil.POSLanguageFunction.GetLanguageText(
                FrontUtil.EnumLanguageForm.TableAndMainForm,
                FrontUtil.EnumMainFormLanguageTextIndex.PrintJobOrder_Summary_TotalForOrder,
                "Total For Order")
                        tmpPriceString = Format(tmpTotalForOrderPrice, FrontUtil.clsUtilData.StringFormat_Price)
                    End If
                Case Else
                    labelText = FrontUtil.POSLanguageFunction.GetLanguageText(
                  FrontUtil.EnumLanguageForm.TableAndMainForm,
                  FrontUtil.EnumMainFormLanguageTextIndex.PrintJobOrder_Summary_TotalForOrder,
                  "Total For Order")
                    tmpPriceString = Format(tmpTotalForOrderPrice, FrontUtil.clsUtilData.StringFormat_Price)
            End Select


            ' The order total uses the caller's font type, while separators and group headers use
            ' font 0.
            arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(
                                             labelText, "", tmpPriceString, EnumOrderColumnDetailType.OrderWithoutServeAndVATColumn, False, useFontType))

            ' An extra gap is added only when an adjustment line will follow. The same four-way
            ' condition controls the final Total Price line.
            If discountPrice <> 0 Or serviceCharge <> 0 Or serviceChargeVAT <> 0 Or excludeVAT <> 0 Then
                arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(
                                                 "", "", "", EnumOrderColumnDetailType.OrderWithServeAndVATColumn, False, 0))

            End If

            '===== Print Subtotal Price
            labelText = FrontUtil.POSLanguageFunction.GetLanguageText(
                            FrontUtil.EnumLanguageForm.TableAndMainForm,
                            FrontUtil.EnumMainFormLanguageTextIndex.PrintJobOrder_Summary_SubTotalPrice,
                            "Sub Total Price")
            ' The subtotal printed is the caller's transactionTotalPrice, not
            ' tmpTotalForOrderPrice. The two are computed independently, and nothing here compares
            ' them.
            tmpPriceString = Format(transactionTotalPrice, FrontUtil.clsUtilData.StringFormat_Price)

            arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(
                                             labelText, "", tmpPriceString, EnumOrderColumnDetailType.OrderWithoutServeAndVATColumn, False, useFontType))
            '===== Print Discount
            If discountPrice <> 0 Then
                labelText = FrontUtil.POSLanguageFunction.GetLanguageText(
                                FrontUtil.EnumLanguageForm.TableAndMainForm,
                                FrontUtil.EnumMainFormLanguageTextIndex.PrintJobOrder_Summary_Discount,
                                "Discount")
                ' The discount is printed negated and then subtracted from the running transaction
                ' total. For example, subtotal 500 with discount 50 prints -50 and leaves 450.
                tmpPriceString = Format(-discountPrice, FrontUtil.clsUtilData.StringFormat_Price)

                arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(
                                                     labelText, "", tmpPriceString, EnumOrderColumnDetailType.OrderWithoutServeAndVATColumn, False, useFontType))

                transactionTotalPrice -= discountPrice
            End If

            ' The shop setting only changes how the adjustments are split across the
            ' service-charge and VAT lines. The amount added to the total further down is the same
            ' either way.
            Select Case FrontUtil.clsUtilData.POSShopProperty("DisplayReceiptVATableType")
                Case EnumDisplayReceiptVATableType.DisplayReceiptVATableTotalOnly
                    ' ===== Print Service Charge
                    If serviceCharge <> 0 Then
                        ' The label is the localized service-charge text followed by the shop's
                        ' service-charge rate and a percent sign.
                        labelText = FrontUtil.POSLanguageFunction.GetLanguageText(
                            FrontUtil.EnumLanguageForm.TableAndMainForm,
                            FrontUtil.EnumMainFormLanguageTextIndex.PrintJobOrder_Summary_ServiceCharge,
                            "ServiceCharge") & " " &
                            Format(FrontUtil.clsUtilData.POSServiceCharge, FrontUtil.clsUtilData.StringFormat_Percent) & "%"

                        ' In the total-only layout, the service charge is printed alone, without
                        ' its VAT.
                        tmpPriceString = Format(serviceCharge, FrontUtil.clsUtilData.StringFormat_Price)

                        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(
                                         labelText, "", tmpPriceString, EnumOrderColumnDetailType.OrderWithoutServeAndVATColumn, False, useFontType))
                    End If

                    ' The total-only layout folds service-charge VAT into the VAT line. Example:
                    ' serviceCharge 45, serviceChargeVAT 3.15 and excludeVAT 31.5 print
                    ' ServiceCharge 45 and VAT 34.65.
                    tmpVATexc = serviceChargeVAT + excludeVAT 'serviceChargeVAT (รวมติดลบไว้แล้ว) + excludeVAT (รวมติดลบไว้แล้ว)
                    ' ===== Print VAT
                    If tmpVATexc <> 0 Then
                        labelText = FrontUtil.POSLanguageFunction.GetLanguageText(
                            FrontUtil.EnumLanguageForm.TableAndMainForm,
                            FrontUtil.EnumMainFormLanguageTextIndex.PrintJobOrder_Summary_VAT,
                            "VAT")
                        tmpPriceString = Format(tmpVATexc, FrontUtil.clsUtilData.StringFormat_Price)

                        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(
                                                         labelText, "", tmpPriceString, EnumOrderColumnDetailType.OrderWithoutServeAndVATColumn, False, useFontType))

                    End If

                Case Else
                    ' ===== Print Service Charge
                    tmpVATexc = serviceCharge + serviceChargeVAT
                    ' Other layouts fold service-charge VAT into the service-charge line instead.
                    ' With the same inputs, this prints ServiceCharge 48.15 here and VAT 31.5
                    ' below.
                    If tmpVATexc <> 0 Then
                        labelText = FrontUtil.POSLanguageFunction.GetLanguageText(
                            FrontUtil.EnumLanguageForm.TableAndMainForm,
                            FrontUtil.EnumMainFormLanguageTextIndex.PrintJobOrder_Summary_ServiceCharge,
                            "ServiceCharge") & " " &
                            Format(FrontUtil.clsUtilData.POSServiceCharge, FrontUtil.clsUtilData.StringFormat_Percent) & "%"

                        tmpPriceString = Format(tmpVATexc, FrontUtil.clsUtilData.StringFormat_Price)

                        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(
                                         labelText, "", tmpPriceString, EnumOrderColumnDetailType.OrderWithoutServeAndVATColumn, False, useFontType))
                    End If

                    ' Print Product Level Exclude VAT
                    tmpVATexc = excludeVAT
                    ' Here only the product-level exclude VAT goes on the VAT line, and the line
                    ' is skipped when it is zero.
                    If tmpVATexc <> 0 Then
                        labelText = FrontUtil.POSLanguageFunction.GetLanguageText(
                            FrontUtil.EnumLanguageForm.TableAndMainForm,
                            FrontUtil.EnumMainFormLanguageTextIndex.PrintJobOrder_Summary_VAT,
                            "VAT")
                        tmpPriceString = Format(tmpVATexc, FrontUtil.clsUtilData.StringFormat_Price)

                        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(
                                                         labelText, "", tmpPriceString, EnumOrderColumnDetailType.OrderWithoutServeAndVATColumn, False, useFontType))

                    End If

            End Select

            ' All three adjustments are added whichever layout was chosen above, so both layouts
            ' lead to the same total. Continuing the examples, 450 + 45 + 3.15 + 31.5 = 529.65
            ' before rounding.
            transactionTotalPrice += serviceCharge + serviceChargeVAT + excludeVAT
            ' Rounds with the shop's transaction rounding type and decimal-digit setting. The
            ' result reaches the caller through the ByRef parameter.
            transactionTotalPrice = pRoMiSeUtil.pRoMiSeUtil.RoundingPrice(transactionTotalPrice,
                            FrontUtil.clsUtilData.POSTotalTransactionRoundType,
                            POSTypeClass.RoundTo.TW_0_01,
                            FrontUtil.clsUtilData.POSNoDigitForRoundingDecimal)

            ' Without any adjustment the subtotal already stands as the total, so no Total Price
            ' line is printed. The rounding above is still applied to transactionTotalPrice in
            ' that case.
            If discountPrice <> 0 Or serviceCharge <> 0 Or serviceChargeVAT <> 0 Or excludeVAT <> 0 Then
                labelText = FrontUtil.POSLanguageFunction.GetLanguageText(
               FrontUtil.EnumLanguageForm.TableAndMainForm,
               FrontUtil.EnumMainFormLanguageTextIndex.PrintJobOrder_Summary_TotalPrice,
               "Total Price")
                tmpPriceString = Format(transactionTotalPrice, FrontUtil.clsUtilData.StringFormat_Price)

                arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(
                        labelText, "", tmpPriceString, EnumOrderColumnDetailType.OrderWithoutServeAndVATColumn, False, useFontType))

            End If

        End If
    End Sub
#End Region

End Class
