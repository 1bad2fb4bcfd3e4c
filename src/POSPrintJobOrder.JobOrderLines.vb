' Builds the lines of a kitchen job order by appending PrintJobOrder_Data entries to
' arrayPOSOrderToPrint, each tagged with a numeric line type and a red/font setting. Product lines
' come from rows of the order data, with component and comment tables passed alongside. The
' flexible-set header method prints a set's parent line and the normal-product method prints that
' set's items indented beneath it, so both read the same header-suppression flags.
' currentOrderGroupID is passed ByRef through the product methods so a group heading is added only
' when the group changes between calls. A separate delivery layout has its own header and
' product-line methods.
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports FrontUtil
Imports pRoMiSeProgramProperty
Imports POSPrintJobOrder.JobOrderModule
Imports POSPrintJobOrder.clsPrintOrderByTransactionModule
Imports POSMySQL.GlobalModule
Imports POSTypeClass.GlobalStructure
Imports FrontCenterObjectLib.clsTypeDefineForFrontCenterObjectLib
Imports POSPrintJobOrder.Util
Imports pRoMiSeProgramProperty.Common
Imports pRoMiSeProgramProperty.ProgramProperty
Imports pRoMiSeProgramProperty.ProgramProperty.ProgramPropertyEnum.CustomerType
Imports pRoMiSeProgramProperty.ProgramProperty.ProgramPropertyEnum.CustomerDetail
Imports pRoMiSeProgramProperty.ProgramProperty.ProgramPropertyEnum.Customer
Imports pRoMiSeProgramProperty.ProgramProperty.ProgramPropertyEnum.Transaction
Imports pRoMiSeProgramProperty.ProgramProperty.ProgramPropertyEnum.Zone
Imports pRoMiSeProgramProperty.ProgramProperty.ProgramPropertyEnum.Deposit
Imports pRoMiSeProgramProperty.ProgramProperty.ProgramPropertyEnum.Product
Imports POSOrderProcessSQL.clsOrderProcessSQLFunction
Imports PrintUtilNET.PritUtilNET
Imports System.Web
Imports PrintUtilNET
Imports C1.Win


Partial Public Class POSPrintJobOrder

    ''' <summary>
    ''' Emits one product row in kitchen order: group heading, process number, amount and name
    ''' lines, components, order comments, free comment, split marker, barcode, then an optional
    ''' spacer. transactionSaleMode is taken but not read here.
    ''' </summary>
    Private Sub GenerateJobOrderForNormalProduct(ByVal transactionSaleMode As Integer, _
                                                 ByVal rOrderNormalProduct As DataRowView, _
                                                 ByVal dtComponent As DataTable, _
                                                 ByVal dtComment As DataTable, _
                                                 ByVal tableNo As String, _
                                                 ByVal isPrintRed As Boolean, _
                                                 ByVal isForPrintSummary As Boolean, _
                                                 ByVal useFontType As Integer, _
                                                 ByRef currentOrderGroupID As Integer)
        Dim strPrintAmountAndName As String
        Dim strPrintProductName As String
        Dim arrayLines() As String
        Dim orderProcessStringForPrintJobOrder As String
        Dim i As Integer

        ' The group heading is added only when the row's OrderGroupID differs from the last one
        ' seen, so rows with groups 5, 5, 7 give a heading before the first and third rows only.
        If clsUtilData.POSAssignGroupNoWhenOrder Then
            If currentOrderGroupID <> rOrderNormalProduct("OrderGroupID") Then
                ' A null print name is written back into the row as empty so the Trim comparison
                ' below does not fail on DBNull.
                If IsDBNull(rOrderNormalProduct("GroupNoPrintName")) Then
                    rOrderNormalProduct("GroupNoPrintName") = ""
                End If
                If Trim(rOrderNormalProduct("GroupNoPrintName")) <> "" Then
                    Me.arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData("", CStr(rOrderNormalProduct("GroupNoPrintName")), "", 13, False, 0))
                End If
                ' The new group is stored even when its print name is blank, so a blank-named
                ' group still stops a repeat check on the next row.
                currentOrderGroupID = rOrderNormalProduct("OrderGroupID")
            End If
        End If

        ' A ProcessOrderNo of -1 means no process number, and summaries never get one. Only the
        ' number is printed here; the barcode variant is added after the product lines further
        ' down.
        If rOrderNormalProduct("ProcessOrderNo") <> -1 And isForPrintSummary = False Then
            Select Case ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, ProgramPropertyMenber.BarCodeOrderPrinting, 0)
                Case ORDERPROCESSNO_PRINT_PROCESSNO, ORDERPROCESSNO_PRINT_PROCESSNOANDBARCODE
                    strPrintAmountAndName = "# " & rOrderNormalProduct("ProcessOrderNo")
                    Me.arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(strPrintAmountAndName, "", "", 6, isPrintRed, useFontType))
            End Select
        End If

        Dim isItemOfFlexibleSet As Boolean = False

        ' The two flags choose per print mode whether the set header is printed. When it is
        ' suppressed, the item prints as a plain amount-and-name line. Otherwise the amount moves
        ' into the name column, so amount 2 with name Coke gives "     2x  Coke" (amount shown as
        ' StringFormat_Amount formats it).
        If rOrderNormalProduct("ProductSetType") = ProductSetType.Flexible Then
            Dim bolNotPrintFlexibleHeaderForThisOrder As Boolean
            ' These conditions must match the early exits in
            ' GenerateJobOrderForFlexibleProductHeader, or items would be indented under a header
            ' that was never printed.
            If isForPrintSummary And bolNotPrintFlexibleHeaderForSummary Then
                bolNotPrintFlexibleHeaderForThisOrder = True
            ElseIf isForPrintSummary = False And bolNotPrintFlexibleHeader Then
                bolNotPrintFlexibleHeaderForThisOrder = True
            Else
                bolNotPrintFlexibleHeaderForThisOrder = False
            End If
            If bolNotPrintFlexibleHeaderForThisOrder Then
                'Single List
                strPrintAmountAndName = Format(rOrderNormalProduct("Amount"), clsUtilData.StringFormat_Amount)
                strPrintProductName = rOrderNormalProduct("ProductName")
            Else
                strPrintAmountAndName = ""      'Amount  not show in Flexible Header
                strPrintProductName = "     "
                strPrintProductName = strPrintProductName & Format(rOrderNormalProduct("Amount"), clsUtilData.StringFormat_Amount) & "x  "
                strPrintProductName = strPrintProductName & rOrderNormalProduct("ProductName")
                ' Marks the row so order comments and the free comment below use the deeper set
                ' indentation.
                isItemOfFlexibleSet = True
            End If
        Else
            strPrintAmountAndName = Format(rOrderNormalProduct("Amount"), clsUtilData.StringFormat_Amount)
            strPrintProductName = rOrderNormalProduct("ProductName")
            ' Price display applies only to items outside flexible sets. For example, with price
            ' 45 and amount 2, PerItem appends "(45)" and PerTransaction appends "(90)" after
            ' formatting with StringFormat_Price.
            Select Case ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, ProgramPropertyMenber.ShowPriceInJobOrder, 0)
                Case PrintPricePortionEnum.PerItem
                    strPrintProductName = strPrintProductName & " (" & Format(rOrderNormalProduct("Price"), clsUtilData.StringFormat_Price) & ")"
                Case PrintPricePortionEnum.PerTransaction
                    strPrintProductName = strPrintProductName & " (" & Format(rOrderNormalProduct("Price") * rOrderNormalProduct("Amount"), clsUtilData.StringFormat_Price) & ")"
            End Select
        End If

        ' A seat with a print name shows that name. Otherwise it shows the translated seat label
        ' plus SeatNo, trimmed, for example "(Seat 3)".
        If rOrderNormalProduct("SeatNo") <> "" Then
            If rOrderNormalProduct("SeatPrintName") <> "" Then
                strPrintProductName = strPrintProductName & "(" & rOrderNormalProduct("SeatPrintName") & ")"
            Else
                strPrintProductName = strPrintProductName & "(" & Trim(POSLanguageFunction.GetLanguageText(25, 37, "Seat") & " " & rOrderNormalProduct("SeatNo")) & ")"
            End If
        End If

        ' When this program property is 1 and the job is not a summary, the row's TotalAmount is
        ' appended after the amount, separated by " - ".
        If ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 24, 0) = 1 And isForPrintSummary = False Then
            strPrintAmountAndName = strPrintAmountAndName & " - " & Format(rOrderNormalProduct("TotalAmount"), clsUtilData.StringFormat_Amount)
        End If
        ' The amount and name are wrapped into several lines. Empty entries from the wrap are
        ' skipped so no blank lines are printed.
        arrayLines = CreateStringForPrintProductNameToKitchen(strPrintAmountAndName, strPrintProductName)
        For i = 0 To arrayLines.Length - 1
            If arrayLines(i) <> "" Then
                Me.arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(arrayLines(i), "", "", 1, isPrintRed, useFontType))
            End If
        Next

        'Product component
        If clsUtilData.POSShopProperty("PrintProductComponentAmountToKitchen") <> PrintComponent_Property_Enum.None Then
            ' Component lines come before comments so materials sit directly under their product.
            Call GenerateJobOrderForProductComponent(dtComponent, isPrintRed)
        End If
        ' Comments from dtComment are matched by OrderDetailID and scaled by the ordered amount
        ' inside GenerateJobOrderForOrderComment. The set flag controls their indentation.
        Call GenerateJobOrderForOrderComment(rOrderNormalProduct("OrderDetailID"), rOrderNormalProduct("Amount"), dtComment, isPrintRed, isItemOfFlexibleSet)

        ' The row's own free-text comment prints after the comment-table entries, with two more
        ' spaces of indent for set items so it lines up under the indented name.
        If Not IsDBNull(rOrderNormalProduct("Comment")) AndAlso rOrderNormalProduct("Comment") <> "" Then
            If Not isItemOfFlexibleSet Then
                strPrintAmountAndName = "   ***" & rOrderNormalProduct("Comment")
            Else
                strPrintAmountAndName = "     ***" & rOrderNormalProduct("Comment")
            End If

            ' bolPrintRedCommentToKitchen forces red for the comment even when the rest of the
            ' order prints in black.
            If bolPrintRedCommentToKitchen Then
                Me.arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(strPrintAmountAndName, "", "", 4, True, useFontType))
            Else
                Me.arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(strPrintAmountAndName, "", "", 4, isPrintRed, useFontType))
            End If
        End If

        ' SplitNo -1 means the row belongs to no split bill. Otherwise it prints "(T5 - 2) " when
        ' a table number exists, or "(2) " when it doesn't.
        If rOrderNormalProduct("SplitNo") <> -1 Then
            If tableNo <> "" Then
                strPrintAmountAndName = "(" & tableNo & " - " & rOrderNormalProduct("SplitNo") & ") "
            Else
                strPrintAmountAndName = "(" & rOrderNormalProduct("SplitNo") & ") "
            End If
            Me.arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(strPrintAmountAndName, "", "", 1, isPrintRed, useFontType))
        End If

        If rOrderNormalProduct("ProcessOrderNo") <> -1 And isForPrintSummary = False Then
            Select Case ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, ProgramPropertyMenber.BarCodeOrderPrinting, 0)
                ' Both barcode settings print the barcode after the product's details. The
                ' number-only setting was handled at the top.
                Case ORDERPROCESSNO_PRINT_PROCESSNOANDBARCODE, ORDERPROCESSNO_PRINT_BARCODE
                    'Print Bar code
                    orderProcessStringForPrintJobOrder = CreateOrderProcessStringForPrintBarCode(rOrderNormalProduct("ProcessOrderNo"))
                    Me.arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(orderProcessStringForPrintJobOrder, "", "", 9, isPrintRed, useFontType))
            End Select
        End If


        ' Flexible set items get no spacer, so all items of one set stay packed together under
        ' their header. Every other product gets a blank separator unless the job order property
        ' asks for no line space.
        Select Case rOrderNormalProduct("ProductSetType")
            Case ProductSetType.Flexible
            Case Else
                If jobOrderProperty.SpaceBetweenOrder <> PrintJobOrderSpaceBetweenOrderEnum.NoLineSpace Then
                    Me.arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData("", "", "", 14, False, 0))
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Delivery-slip version of a product line. It prints a name line, an optional price line and a
    ''' wrapped comment block, all using the delivery line types. The view is read by index because
    ''' the method scans sibling rows.
    ''' </summary>
    Private Sub GenerateJobOrderForNormalProduct_MelnevexDelivery(ByVal transactionSaleMode As Integer, _
                                                 ByVal vOrderNormalProduct As DataView, _
                                                 ByVal indexInView As Integer, _
                                                 ByVal dtComponent As DataTable, _
                                                 ByVal dtComment As DataTable, _
                                                 ByVal tableNo As String, _
                                                 ByVal isPrintRed As Boolean, _
                                                 ByVal isForPrintSummary As Boolean, _
                                                 ByVal useFontType As Integer, _
                                                 ByRef currentOrderGroupID As Integer)

        ' A non-zero DurationTime marks a row whose output was already covered by an earlier call
        ' (see the marking loop below), so that row produces nothing.
        If vOrderNormalProduct(indexInView)("DurationTime") <> 0 Then Exit Sub

        Dim arrayLines() As String
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim arrOrderIndexNeedToPrinted() As Integer
        Dim bolPrintItemForFlexibleProduct As Boolean
        Dim rCommentByOrderID As DataRow()
        Dim strPrintDetail As String
        Dim arrayCommentLine() As String
        Dim strPrintAmountAndName As String
        Dim strComponentProductString As String

        ' The list of rows to print holds exactly one index, the current row, so the loop over it
        ' below runs once.
        arrOrderIndexNeedToPrinted = New Integer() {}
        ReDim Preserve arrOrderIndexNeedToPrinted(arrOrderIndexNeedToPrinted.Length)
        arrOrderIndexNeedToPrinted(arrOrderIndexNeedToPrinted.Length - 1) = indexInView

        bolPrintItemForFlexibleProduct = False
        ' For a flexible item, the parent row (whose OrderDetailID equals this row's OrderLinkID)
        ' is looked up. When the parent's PrintGroup is 1, the item prints under its link name. If
        ' no parent is found, PrintGroup stays 0.
        If vOrderNormalProduct(indexInView)("ProductSetType") = ProductSetType.Flexible Then
            'For Flexible Component
            Dim iPrintGroup As Integer = 0
            For k = 0 To vOrderNormalProduct.Count - 1
                If vOrderNormalProduct(k)("OrderDetailID") = vOrderNormalProduct(indexInView)("OrderLinkID") Then
                    iPrintGroup = vOrderNormalProduct(k)("PrintGroup")
                    Exit For
                End If
            Next

            If iPrintGroup = 1 Then
                bolPrintItemForFlexibleProduct = True
                'Set PrintGroup  to kitchen
                For k = 0 To vOrderNormalProduct.Count - 1
                    If vOrderNormalProduct(k)("OrderLinkID") = vOrderNormalProduct(indexInView)("OrderLinkID") And _
                   vOrderNormalProduct(k)("Amount") = vOrderNormalProduct(indexInView)("Amount") And _
                   vOrderNormalProduct(k)("OrderDetailID") <> vOrderNormalProduct(indexInView)("OrderDetailID") And _
                   vOrderNormalProduct(k)("ForPrintKDSType") = PrintJobOrder_EnumForPrintType.OnlyKitchen Then

                        vOrderNormalProduct(k)("DurationTime") = 1
                    End If
                Next
            End If
        End If

        For j = 0 To arrOrderIndexNeedToPrinted.Length - 1
            strComponentProductString = ""
            Select Case vOrderNormalProduct(arrOrderIndexNeedToPrinted(j))("ProductSetType")

                Case ProductSetType.Flexible
                    If bolPrintItemForFlexibleProduct Then
                        ' A null link name is written back as empty so CStr returns "" rather than
                        ' failing on DBNull.
                        If IsDBNull(vOrderNormalProduct(arrOrderIndexNeedToPrinted(j))("ProductLinkName")) Then
                            vOrderNormalProduct(arrOrderIndexNeedToPrinted(j))("ProductLinkName") = ""
                        End If
                        strPrintAmountAndName = CStr(vOrderNormalProduct(arrOrderIndexNeedToPrinted(j))("ProductLinkName"))
                    Else
                        strPrintAmountAndName = CStr(vOrderNormalProduct(arrOrderIndexNeedToPrinted(j))("ProductName"))
                    End If
                Case Else
                    strPrintAmountAndName = CStr(vOrderNormalProduct(arrOrderIndexNeedToPrinted(j))("ProductName"))
            End Select
            Dim arrStrProductNameLine As String()
            ' An empty NewLineChar keeps the text as one line. Otherwise the text is split on it
            ' with a binary (case-sensitive) comparison, so "Rice|Egg" with "|" gives two detail
            ' lines.
            If clsVariable.MelnevexPrintDeliveryConfig.NewLineChar = "" Then
                arrStrProductNameLine = New String(0) {}
                arrStrProductNameLine(0) = strPrintAmountAndName
            Else
                arrStrProductNameLine = Split(strPrintAmountAndName, clsVariable.MelnevexPrintDeliveryConfig.NewLineChar, , CompareMethod.Binary)
            End If
            For i = 0 To arrStrProductNameLine.Length - 1
                Me.arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(arrStrProductNameLine(i), "", strComponentProductString, JobOrderForZapDelivery.PRINT_MELNEVEX_DELIVERY_DETAIL, False, 0))
            Next


            ' The price is shown with "#,##0.##" and a fixed suffix, so 1250.5 gives "1,250.5" and
            ' 120 gives "120".
            If clsVariable.MelnevexPrintDeliveryConfig.IsPrintPrice = True Then
                strPrintAmountAndName = Format(vOrderNormalProduct(arrOrderIndexNeedToPrinted(j))("Price"), "#,##0.##") & " บาท"
                Me.arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(strPrintAmountAndName, "", strComponentProductString, JobOrderForZapDelivery.PRINT_MELNEVEX_DELIVERY_PRICE, False, 0))
            End If

            'add Comment 
            strPrintDetail = ""
            ' strComponentProductString is reused as the dtComment filter, selecting kitchen-only
            ' comments that belong to this OrderDetailID.
            strComponentProductString = "CommentForOrderID = " & vOrderNormalProduct(arrOrderIndexNeedToPrinted(j))("OrderDetailID") & _
                                    " AND ForPrintKDSType = " & PrintJobOrder_EnumForPrintType.OnlyKitchen
            rCommentByOrderID = dtComment.Select(strComponentProductString)

            For k = 0 To rCommentByOrderID.Length - 1
                ' Null comments are written back as empty so Split receives a string.
                If IsDBNull(rCommentByOrderID(k)("Comment")) Then
                    rCommentByOrderID(k)("Comment") = ""
                End If
                ' Each comment's "//" parts are joined with two spaces, and all comments run into
                ' one detail string, so "No ice//Less sugar" adds "No ice  Less sugar  ".
                arrayCommentLine = Split(rCommentByOrderID(k)("Comment"), "//")
                For i = 0 To arrayCommentLine.Length - 1
                    strPrintDetail = strPrintDetail & arrayCommentLine(i) & "  "
                Next
            Next

            ' The row's own free-text comment goes after the comment-table entries in the same
            ' detail string.
            If Not IsDBNull(vOrderNormalProduct(arrOrderIndexNeedToPrinted(j))("Comment")) AndAlso vOrderNormalProduct(arrOrderIndexNeedToPrinted(j))("Comment") <> "" Then
                strPrintDetail = strPrintDetail & vOrderNormalProduct(arrOrderIndexNeedToPrinted(j))("Comment") & "  "
            End If

            If clsVariable.MelnevexPrintDeliveryConfig.NewLineChar = "" Then
                arrStrProductNameLine = New String(0) {}
                arrStrProductNameLine(0) = strPrintDetail
            Else
                arrStrProductNameLine = Split(strPrintDetail, clsVariable.MelnevexPrintDeliveryConfig.NewLineChar, , CompareMethod.Binary)
            End If

            For i = 0 To arrStrProductNameLine.Length - 1
                ' Each segment is wrapped to the width from 5 to 40 mm using the customer summary
                ' font.
                arrayLines = PrintUtilNET.PritUtilNET.TextArrayForMultilpleLine(Graphics.FromImage(New Bitmap(1, 1)), clsUtilData.POSJobOrderCustomerSummaryFont, arrStrProductNameLine(i), JobOrderForZapDelivery.ZAPPDELIVERY_START_XPOS, JobOrderForZapDelivery.ZAPPDELIVERY_END_XPOS)
                For k = 0 To arrayLines.Length - 1
                    ' At most three wrapped lines (k = 0, 1, 2) are printed per segment, and any
                    ' further text is dropped.
                    If k > 2 Then
                        Exit For
                    End If
                    Me.arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(arrayLines(k), "", "", JobOrderForZapDelivery.PRINT_MELNEVEX_DELIVERY_COMMENT, False, 0))
                Next
            Next

        Next

    End Sub

    ''' <summary>
    ''' Adds one line per row of the header or footer table, using type 16 for a header and 17 for a
    ''' footer. A null TextInLine still gives an empty line, so the layout keeps its row count.
    ''' </summary>
    Private Sub GenerateJobOrderForHeaderOrFooter(ByVal clsVariable As ClassGlobalVariable, _
                                                  ByVal dtHeaderFooter As DataTable, _
                                                  ByVal isHeader As Boolean, _
                                                  ByVal useFontType As Integer)

        Dim rowIndex As Integer
        Dim strPrintText As String

        For rowIndex = 0 To dtHeaderFooter.Rows.Count - 1
            If IsDBNull(dtHeaderFooter.Rows(rowIndex)("TextInLine")) Then
                strPrintText = ""
            Else
                ' The stored text is resolved through RetrieveReceiptHeaderOrFooterString using
                ' the database connection from clsVariable and the computer property, before it is
                ' printed.
                strPrintText = clsUtilData.RetrieveReceiptHeaderOrFooterString(clsVariable.POSDBUtil, clsVariable.POSConn, dtHeaderFooter.Rows(rowIndex)("TextInLine"), clsUtilData.POSComputerProperty)
            End If

            If isHeader = True Then
                Me.arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData("", strPrintText, "", 16, False, useFontType))
            Else
                Me.arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData("", strPrintText, "", 17, False, useFontType))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Prints pickup details for an order placed in advance. Only the first row of dtDepositDetail
    ''' is used.
    ''' </summary>
    Private Sub GenerateJobOrderForDepositDetail(ByVal clsVariable As ClassGlobalVariable, ByVal dtDepositDetail As DataTable)
        Dim strPrintText As String
        Dim pickupDate As Date
        Dim pickupTime As Date

        ' The title line is always added, even when there are no rows, and then the method stops
        ' after it.
        strPrintText = POSLanguageFunction.GetLanguageText(25, 40, "ออเดอร์ล่วงหน้า")
        Me.arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(strPrintText, "", 6, False))
        If dtDepositDetail.Rows.Count = 0 Then
            Exit Sub
        End If
        pickupDate = dtDepositDetail.Rows(0)("PickupDate")

        ' The LongDate setting uses a long date layout that includes the day name. Any other
        ' setting uses StringFormat_Date with a space after the label. Both use the current
        ' culture.
        Select Case clsUtilData.DepositSaleMode_ConfigSetting.PrintDepositDetailInJobOrder
            Case PrintJobOrderDepositDetailTypeEnum.LongDate

                strPrintText = POSLanguageFunction.GetLanguageText(25, 41, "วัน") & pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForDisplay(pickupDate, "ddddd dd/MM/yyyy", clsUtilData.CurrentCultureString)

            Case Else

                strPrintText = POSLanguageFunction.GetLanguageText(25, 41, "วัน") & " " & pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForDisplay(pickupDate, clsUtilData.StringFormat_Date, clsUtilData.CurrentCultureString)
        End Select

        Me.arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(strPrintText, "", 0, False))

        ' A null PickupTime is written back into the table as Date.MinValue, and that value is
        ' then formatted with StringFormat_Time rather than left blank.
        If IsDBNull(dtDepositDetail.Rows(0)("PickupTime")) Then
            dtDepositDetail.Rows(0)("PickupTime") = Date.MinValue
        End If
        pickupTime = dtDepositDetail.Rows(0)("PickupTime")

        strPrintText = POSLanguageFunction.GetLanguageText(25, 42, "เวลา") & " " & pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForDisplay(pickupTime, clsUtilData.StringFormat_Time, clsUtilData.CurrentCultureString)
        Me.arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(strPrintText, "", 0, False))


        ' The name line is added only when TransactionName is non-empty. A null name is first
        ' stored back as empty.
        If IsDBNull(dtDepositDetail.Rows(0)("TransactionName")) Then dtDepositDetail.Rows(0)("TransactionName") = ""
        If dtDepositDetail.Rows(0)("TransactionName") <> "" Then
            strPrintText = POSLanguageFunction.GetLanguageText(25, 43, "ผู้รับ") & " " & dtDepositDetail.Rows(0)("TransactionName")
            Me.arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(strPrintText, "", 0, False))
        End If

        ' A closing line of type 19 ends the deposit block.
        Me.arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData("", "", 19, False))

    End Sub

    ''' <summary>
    ''' Prints each component as "  -" plus its material name. Under IsPrint, the amount column
    ''' stays empty. Under IsOverwriteAmount, it shows MaterialAmount and the small unit name. Any
    ''' other value also leaves the amount empty.
    ''' </summary>
    Private Sub GenerateJobOrderForProductComponent(ByVal dtComponent As DataTable, ByVal isPrintRed As Boolean)
        Dim i As Integer
        Dim strPrintComponentName As String
        Dim strPrintAmount As String

        For i = 0 To dtComponent.Rows.Count - 1
            strPrintComponentName = "  -" & dtComponent.Rows(i)("MaterialName")
            strPrintAmount = ""

            Select Case clsUtilData.POSShopProperty("PrintProductComponentAmountToKitchen")
                Case PrintComponent_Property_Enum.IsPrint
                Case PrintComponent_Property_Enum.IsOverwriteAmount
                    strPrintAmount = Format(dtComponent.Rows(i)("MaterialAmount"), clsUtilData.StringFormat_Amount) & " " & dtComponent.Rows(i)("UnitSmallName")
            End Select

            Me.arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(strPrintComponentName, strPrintAmount, 3, isPrintRed))
        Next
    End Sub

    ''' <summary>
    ''' Prints the parent line of a flexible set: amount, three spaces, name and " ** ", followed by
    ''' its comments at set indentation. It returns early under the same suppression flags that
    ''' GenerateJobOrderForNormalProduct checks.
    ''' </summary>
    Private Sub GenerateJobOrderForFlexibleProductHeader(ByVal dvPrintOrder As DataView, _
                                                         ByVal orderLinkID As Integer, _
                                                         ByVal dtComment As DataTable, _
                                                         ByVal isPrintRed As Boolean, _
                                                         ByVal isForPrintSummary As Boolean, _
                                                         ByRef currentOrderGroupID As Integer)

        If isForPrintSummary And bolNotPrintFlexibleHeaderForSummary Then
            Exit Sub
        End If

        If isForPrintSummary = False And bolNotPrintFlexibleHeader Then
            Exit Sub
        End If


        Dim i As Integer
        Dim parentRowIndex As Integer
        Dim strPrintAmountAndName As String

        parentRowIndex = -1
        ' The parent is the row whose OrderDetailID equals orderLinkID. If none is in the view,
        ' nothing is printed and currentOrderGroupID is left unchanged.
        For i = 0 To dvPrintOrder.Count - 1
            If dvPrintOrder(i)("OrderDetailID") = orderLinkID Then
                parentRowIndex = i
                Exit For
            End If
        Next

        If parentRowIndex = -1 Then Exit Sub

        ' The group heading is added here only when the group changes, so the item rows that
        ' follow in the same group add no second heading.
        If clsUtilData.POSAssignGroupNoWhenOrder Then
            If currentOrderGroupID <> dvPrintOrder(parentRowIndex)("OrderGroupID") Then
                If IsDBNull(dvPrintOrder(parentRowIndex)("GroupNoPrintName")) Then
                    dvPrintOrder(parentRowIndex)("GroupNoPrintName") = ""
                End If
                If Trim(dvPrintOrder(parentRowIndex)("GroupNoPrintName")) <> "" Then
                    Me.arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData("", CStr(dvPrintOrder(parentRowIndex)("GroupNoPrintName")), "", 13, False, 0))
                End If
                currentOrderGroupID = dvPrintOrder(parentRowIndex)("OrderGroupID")
            End If
        End If

        strPrintAmountAndName = Format(dvPrintOrder(parentRowIndex)("Amount"), clsUtilData.StringFormat_Amount)
        strPrintAmountAndName = strPrintAmountAndName & "   "
        strPrintAmountAndName = strPrintAmountAndName & dvPrintOrder(parentRowIndex)("ProductName")
        strPrintAmountAndName = strPrintAmountAndName & " ** "

        Me.arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(strPrintAmountAndName, "", 1, isPrintRed))
        ' The set flag True makes the header's comments indent like its items.
        Call GenerateJobOrderForOrderComment(dvPrintOrder(parentRowIndex)("OrderDetailID"), dvPrintOrder(parentRowIndex)("Amount"), dtComment, isPrintRed, True)
        If Not IsDBNull(dvPrintOrder(parentRowIndex)("Comment")) AndAlso dvPrintOrder(parentRowIndex)("Comment") <> "" Then
            strPrintAmountAndName = "     ***" & dvPrintOrder(parentRowIndex)("Comment")
            Me.arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(strPrintAmountAndName, "", 4, isPrintRed))
        End If


    End Sub

    ''' <summary>
    ''' Header of the delivery slip, made of an "Order No" line holding queueNo and a "Date" line.
    ''' Each label goes in the first column and its ": value" text in the third.
    ''' </summary>
    Private Sub GenerateJobOrderHeader_MelnevexDelivery(ByVal transactionSaleMode As Integer, _
                                     ByVal printDateTime As Date, _
                                     ByVal bookNumber As String, _
                                     ByVal orderStaffName As String, _
                                     ByVal reprintHeader As String, _
                                     ByVal dtJobOrderHeader As DataTable, _
                                     ByVal dtDepositDetail As DataTable, _
                                     ByVal tableNo As String, _
                                     ByVal allMergeTableNo As String, _
                                     ByVal noCustomer As Integer, _
                                     ByVal orderComputer As String, _
                                     ByVal memberCode As String, _
                                     ByVal customerName As String, _
                                     ByVal queueNo As String, _
                                     ByVal isPrintRed As Boolean, _
                                     ByVal printRecordNo As Integer, _
                                     ByVal isSkipCreateHeader As Integer)

        ' A value of 1 skips the header, so the caller can append product lines to a slip whose
        ' header is already printed.
        If isSkipCreateHeader = 1 Then
            Exit Sub
        End If
        Dim valueText As String
        Dim labelText As String

        labelText = "Order No"
        valueText = ": " & queueNo
        Me.arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(labelText, "", valueText, JobOrderForZapDelivery.PRINT_MELNEVEX_DELIVERY_HEADER, False, 0))
        labelText = "Date"
        ' The printed date is clsUtilData.POSCurrentDate, formatted with the receipt date format
        ' and current culture, not the printDateTime argument.
        valueText = ": " & pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForDisplay(clsUtilData.POSCurrentDate, clsUtilData.StringFormat_PrintReceiptDate, clsUtilData.CurrentCultureString)
        Me.arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(labelText, "", valueText, JobOrderForZapDelivery.PRINT_MELNEVEX_DELIVERY_HEADER, False, 0))


    End Sub

End Class
