' Lays out and draws a job-order slip on a printed page, in millimetres.
' GenerateJobOrderForSpaProduct turns one spa-service row into an ordered set of
' PrintJobOrder_Data records: process number, service name, staff, room, time, components,
' comments, barcode and spacer. It appends these to the shared arrayPOSOrderToPrint. When the
' print document raises PrintPage, the handler walks that same list in order and draws each record
' according to its LineType, moving a y cursor down the page. The shared jobOrderProperty supplies
' margins and spacing, and bolPrintRedCommentToKitchen decides whether red is used at all. When
' bolIsForPrintKDS is set, the handler passes arrayPOSKDSToPrint to KDS_PrintOrder and ignores the
' order list.
Imports POSTypeClass
Imports POSDBSQLFront
Imports POSOrderProcessSQL
Imports FrontUtil
Imports pRoMiSeProgramProperty

Partial Public Class POSPrintJobOrder

#Region "Print Function"

    ''' <summary>
    ''' Draws every queued record in one pass. HasMorePages is never set, so the whole job comes out
    ''' as a single page whose length is wherever the y cursor ends. Each case either calls a helper
    ''' that returns the new y, or draws and then moves y with NextLine plus SpaceBetweenLine.
    ''' </summary>
    Private Sub pdocJobOrder_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles pdocJobOrder.PrintPage
        Dim yPosition As Single
        Dim leftMargin As Integer
        Dim rightMargin As Integer
        Dim counter As Integer
        Dim brushToPrint As Brush
        Dim fontToPrint As Font
        Dim lineData As PrintJobOrder_Data

        '*** Setup Margin
        '*** Set Left Margin
        If jobOrderProperty.LeftMargin <> 0 Then
            leftMargin = jobOrderProperty.LeftMargin
        Else
            leftMargin = clsUtilData.POSReceiptPrinter.MarginLeft
        End If
        '*** Set Right Margin
        rightMargin = jobOrderProperty.PaperWidth - leftMargin

        yPosition = 0

        Try
            ' Job orders are always laid out in portrait, so a landscape default is turned off
            ' before drawing.
            If pdocJobOrder.DefaultPageSettings.Landscape Then
                pdocJobOrder.DefaultPageSettings.Landscape = False
            End If

            ' From here on, every x, y, margin and spacing value is read as millimetres, including
            ' PaperWidth, TopMargin and SpaceBetweenLine.
            e.Graphics.PageUnit = GraphicsUnit.Millimeter

            If bolIsForPrintKDS = False Then
                ' With nothing queued, the print job is cancelled rather than feeding out a blank
                ' slip.
                If arrayPOSOrderToPrint.Count = 0 Then
                    e.Cancel = True
                    Exit Sub
                End If
                yPosition = jobOrderProperty.TopMargin
                For counter = 0 To arrayPOSOrderToPrint.Count - 1
                    lineData = arrayPOSOrderToPrint.Item(counter)
                    ' The brush is chosen per record from its red flag.
                    If lineData.IsPrintRedColor = False Then
                        brushToPrint = Brushes.Black
                    Else
                        brushToPrint = Brushes.Red
                    End If

                    ' When red kitchen comments are switched off, this overrides the choice above,
                    ' so every line in the job prints black.
                    If bolPrintRedCommentToKitchen = False Then
                        brushToPrint = Brushes.Black
                    End If

                    Select Case lineData.LineType
                        Case POSPrintJobOrderClasses.TransactionNameLine
                            '**Font For Print
                            PrintUtilNET.PritUtilNET.PrintInCenter(e.Graphics, clsUtilData.POSJobOrderTransactionNameFont, lineData.PrintAtLeft, leftMargin, rightMargin, yPosition)
                            ' Print helpers that do not return a position are followed by NextLine
                            ' for the font's height plus the configured gap. The next record then
                            ' starts below this one.
                            yPosition = PrintUtilNET.PritUtilNET.NextLine(e.Graphics, clsUtilData.POSJobOrderTransactionNameFont, yPosition)
                            yPosition += jobOrderProperty.SpaceBetweenLine
                        Case POSPrintJobOrderClasses.HeaderLine
                            ' A header with no right-hand text is drawn across the page, and that
                            ' helper itself returns the next y including the gap. With right-hand
                            ' text, the two parts are drawn on the same line and y is advanced
                            ' afterwards.
                            If lineData.PrintAtRight = "" Then
                                '**Font For Print
                                yPosition = PrintUtilNET.PritUtilNET.PrintAcrossPage(e.Graphics, clsUtilData.POSJobOrderHeaderFont, lineData.PrintAtLeft, leftMargin, rightMargin, yPosition, brushToPrint, jobOrderProperty.SpaceBetweenLine)
                            Else
                                '**Font For Print
                                PrintUtilNET.PritUtilNET.PrintLeftRight(e.Graphics, clsUtilData.POSJobOrderHeaderFont, lineData.PrintAtLeft, lineData.PrintAtRight, leftMargin, rightMargin, yPosition)
                                yPosition = PrintUtilNET.PritUtilNET.NextLine(e.Graphics, clsUtilData.POSJobOrderHeaderFont, yPosition)
                                yPosition += jobOrderProperty.SpaceBetweenLine
                            End If
                        Case POSPrintJobOrderClasses.CommentInHeaderLine
                            '**Font For Print
                            yPosition = PrintUtilNET.PritUtilNET.PrintAcrossPage(e.Graphics, clsUtilData.POSJobOrderTransactionNameFont, lineData.PrintAtLeft, leftMargin, rightMargin, yPosition, brushToPrint, jobOrderProperty.SpaceBetweenLine)
                        Case POSPrintJobOrderClasses.UserOpenAndCloseTransactionLine
                            ' For one company setting this line is left-aligned; every other
                            ' setting centres it.
                            Select Case clsUtilData.POSMainSystemCompany
                                Case MainSystemForCompany.MELBEVEX
                                    PrintUtilNET.PritUtilNET.PrintLeft(e.Graphics, clsUtilData.POSJobOrderTransactionNameFont, lineData.PrintAtLeft, leftMargin, rightMargin, yPosition)
                                Case Else
                                    PrintUtilNET.PritUtilNET.PrintInCenter(e.Graphics, clsUtilData.POSJobOrderTransactionNameFont, lineData.PrintAtLeft, leftMargin, rightMargin, yPosition)
                            End Select
                            yPosition = PrintUtilNET.PritUtilNET.NextLine(e.Graphics, clsUtilData.POSJobOrderTransactionNameFont, yPosition)
                            yPosition += jobOrderProperty.SpaceBetweenLine
                        Case POSPrintJobOrderClasses.OrderLineComment
                            ' For one company setting, left and right texts share the
                            ' transaction-name font on one line. Otherwise the left text is
                            ' centred in the transaction-name font and the right text uses the
                            ' detail font, with the line height taken from the detail font.
                            Select Case clsUtilData.POSMainSystemCompany
                                Case MainSystemForCompany.MELBEVEX
                                    PrintUtilNET.PritUtilNET.PrintLeftRight(e.Graphics, clsUtilData.POSJobOrderTransactionNameFont, lineData.PrintAtLeft, lineData.PrintAtRight, leftMargin, rightMargin, yPosition)
                                    yPosition = PrintUtilNET.PritUtilNET.NextLine(e.Graphics, clsUtilData.POSJobOrderTransactionNameFont, yPosition)
                                    yPosition += jobOrderProperty.SpaceBetweenLine
                                Case Else
                                    PrintUtilNET.PritUtilNET.PrintInCenter(e.Graphics, clsUtilData.POSJobOrderTransactionNameFont, lineData.PrintAtLeft, leftMargin, rightMargin, yPosition)
                                    PrintUtilNET.PritUtilNET.PrintRight(e.Graphics, clsUtilData.POSJobOrderDetailFont, lineData.PrintAtRight, rightMargin, yPosition)
                                    yPosition = PrintUtilNET.PritUtilNET.NextLine(e.Graphics, clsUtilData.POSJobOrderDetailFont, yPosition)
                                    yPosition += jobOrderProperty.SpaceBetweenLine
                            End Select
                        Case POSPrintJobOrderClasses.LineForCopy
                            ' An empty copy line becomes just the centred marker. Otherwise the
                            ' marker goes at the left edge and the record's own text is centred
                            ' beside it.
                            If lineData.PrintAtLeft = "" Then
                                lineData.PrintAtLeft = "<COPY>"
                            Else
                                PrintUtilNET.PritUtilNET.PrintLeft(e.Graphics, clsUtilData.POSJobOrderTransactionNameFont, "<COPY>", leftMargin, yPosition)
                            End If
                            PrintUtilNET.PritUtilNET.PrintInCenter(e.Graphics, clsUtilData.POSJobOrderTransactionNameFont, lineData.PrintAtLeft, leftMargin, rightMargin, yPosition)
                            PrintUtilNET.PritUtilNET.PrintRight(e.Graphics, clsUtilData.POSJobOrderTransactionNameFont, lineData.PrintAtRight, rightMargin, yPosition)
                            yPosition = PrintUtilNET.PritUtilNET.NextLine(e.Graphics, clsUtilData.POSJobOrderTransactionNameFont, yPosition)
                            yPosition += jobOrderProperty.SpaceBetweenLine
                        ' Three-column rows always draw in black, ignoring the red setting
                        ' resolved above.
                        Case POSPrintJobOrderClasses.ThreeColumnLine
                            '**Font For Print
                            fontToPrint = SetFontForPrintJobOrder(lineData.UseFontType, clsUtilData.POSJobOrderDetailFont)
                            yPosition = PrintUtilNET.PritUtilNET.PrintIn3ColumnLeftAcrossPage(e.Graphics, fontToPrint, lineData.PrintAtLeft, lineData.PrintAtCenter, lineData.PrintAtRight, leftMargin, rightMargin, yPosition, Brushes.Black, jobOrderProperty.SpaceBetweenLine)
                        Case POSPrintJobOrderClasses.CenterColumnBigLine
                            '**Font For Print
                            fontToPrint = SetFontForPrintJobOrder(lineData.UseFontType, clsUtilData.POSJobOrderTransactionNameFont)
                            PrintUtilNET.PritUtilNET.PrintInCenter(e.Graphics, fontToPrint, lineData.PrintAtCenter, leftMargin, rightMargin, yPosition, brushToPrint)
                            yPosition = PrintUtilNET.PritUtilNET.NextLine(e.Graphics, fontToPrint, yPosition)
                            yPosition += jobOrderProperty.SpaceBetweenLine
                        Case POSPrintJobOrderClasses.CenterColumnNormalLine
                            '**Font For Print
                            fontToPrint = SetFontForPrintJobOrder(lineData.UseFontType, clsUtilData.POSJobOrderDetailFont)
                            PrintUtilNET.PritUtilNET.PrintInCenter(e.Graphics, fontToPrint, lineData.PrintAtCenter, leftMargin, rightMargin, yPosition, brushToPrint)
                            yPosition = PrintUtilNET.PritUtilNET.NextLine(e.Graphics, fontToPrint, yPosition)
                            yPosition += jobOrderProperty.SpaceBetweenLine
                        Case POSPrintJobOrderClasses.ThreeColumnAmountFirstCenterLine
                            '**Font For Print
                            fontToPrint = SetFontForPrintJobOrder(lineData.UseFontType, clsUtilData.POSJobOrderDetailFont)
                            yPosition = PrintUtilNET.PritUtilNET.PrintIn3ColumnAmountFirstCenterAcrossPage(e.Graphics, fontToPrint, lineData.PrintAtLeft, lineData.PrintAtCenter, lineData.PrintAtRight, leftMargin, rightMargin, yPosition, Brushes.Black, jobOrderProperty.SpaceBetweenLine)
                        Case POSPrintJobOrderClasses.TwoColumnLine
                            '**Font For Print
                            fontToPrint = SetFontForPrintJobOrder(lineData.UseFontType, clsUtilData.POSJobOrderDetailFont)
                            yPosition = PrintUtilNET.PritUtilNET.PrintLeftRightAcrossPage(e.Graphics, fontToPrint, lineData.PrintAtLeft, lineData.PrintAtRight, leftMargin, rightMargin, yPosition, brushToPrint, jobOrderProperty.SpaceBetweenLine)
                        Case POSPrintJobOrderClasses.LeftRight
                            '**Font For Print
                            fontToPrint = SetFontForPrintJobOrder(lineData.UseFontType, clsUtilData.POSJobOrderDetailFont)

                            yPosition = PrintUtilNET.PritUtilNET.PrintLeftRightAcrossPage(e.Graphics, fontToPrint, lineData.PrintAtLeft, lineData.PrintAtRight, leftMargin, rightMargin, yPosition, brushToPrint, jobOrderProperty.SpaceBetweenLine)
                        Case POSPrintJobOrderClasses.KitchenComponentOrCommentLine
                            '**Font For Print
                            fontToPrint = SetFontForPrintJobOrder(lineData.UseFontType, clsUtilData.POSJobOrderCommentFont)
                            yPosition = PrintUtilNET.PritUtilNET.PrintAcrossPage(e.Graphics, fontToPrint, lineData.PrintAtLeft, leftMargin, rightMargin, yPosition, brushToPrint, jobOrderProperty.SpaceBetweenLine)
                        Case POSPrintJobOrderClasses.ProductComponentOrComment
                            '**Font For Print
                            fontToPrint = SetFontForPrintJobOrder(lineData.UseFontType, clsUtilData.POSJobOrderComponentFont)
                            ' How a component prints depends on the shop property. IsPrint draws
                            ' only the left text, and IsOverwriteAmount also draws the right text,
                            ' which holds the amount. Any other value draws nothing and leaves y
                            ' where it is.
                            Select Case clsUtilData.POSShopProperty("PrintProductComponentAmountToKitchen")
                                Case PrintComponent_Property_Enum.IsPrint
                                    yPosition = PrintUtilNET.PritUtilNET.PrintAcrossPage(e.Graphics, fontToPrint, lineData.PrintAtLeft, leftMargin, rightMargin, yPosition, brushToPrint, jobOrderProperty.SpaceBetweenLine)
                                Case PrintComponent_Property_Enum.IsOverwriteAmount
                                    yPosition = PrintUtilNET.PritUtilNET.PrintLeftRightAcrossPage(e.Graphics, fontToPrint, lineData.PrintAtLeft, lineData.PrintAtRight, leftMargin, rightMargin, yPosition, brushToPrint, jobOrderProperty.SpaceBetweenLine)
                            End Select
                        Case POSPrintJobOrderClasses.NoTranLine
                            '**Font For Print
                            fontToPrint = SetFontForPrintJobOrder(lineData.UseFontType, clsUtilData.POSJobOrderDetailFont)
                            ' The text is wrapped in hash marks. The line advances by the
                            ' transaction-name font's height even though it is drawn in
                            ' fontToPrint, and no SpaceBetweenLine gap is added.
                            PrintUtilNET.PritUtilNET.PrintInCenter(e.Graphics, fontToPrint, "## " + lineData.PrintAtCenter + " ##", leftMargin, rightMargin, yPosition)
                            yPosition = PrintUtilNET.PritUtilNET.NextLine(e.Graphics, clsUtilData.POSJobOrderTransactionNameFont, yPosition)
                        Case POSPrintJobOrderClasses.CenterLine
                            ' Draws a heading boxed between two rules: a rule, the centred text,
                            ' then a second rule plus the normal gap. The extra offsets given to
                            ' NextLine nudge each step slightly up or down from one plain line
                            ' height.
                            yPosition = PrintUtilNET.PritUtilNET.NextLine(e.Graphics, clsUtilData.POSJobOrderDetailFont, yPosition, -0.15)
                            yPosition = PrintUtilNET.PritUtilNET.PrintLineAcrossPage(e.Graphics, clsUtilData.POSJobOrderDetailFont, leftMargin, rightMargin, yPosition)
                            yPosition = PrintUtilNET.PritUtilNET.NextLine(e.Graphics, clsUtilData.POSJobOrderDetailFont, yPosition, 0.15)
                            '**Font For Print
                            fontToPrint = SetFontForPrintJobOrder(lineData.UseFontType, clsUtilData.POSJobOrderDetailFont)
                            PrintUtilNET.PritUtilNET.PrintInCenter(e.Graphics, fontToPrint, lineData.PrintAtCenter, leftMargin, rightMargin, yPosition)
                            yPosition = PrintUtilNET.PritUtilNET.NextLine(e.Graphics, clsUtilData.POSJobOrderDetailFont, yPosition, 0.25)
                            yPosition = PrintUtilNET.PritUtilNET.PrintLineAcrossPage(e.Graphics, clsUtilData.POSJobOrderDetailFont, leftMargin, rightMargin, yPosition) + jobOrderProperty.SpaceBetweenLine
                        ' Only a horizontal rule is drawn for this record, with no text.
                        Case POSPrintJobOrderClasses.StrikeOutLine
                            '**Font For Print
                            yPosition = PrintUtilNET.PritUtilNET.PrintLineAcrossPage(e.Graphics, clsUtilData.POSJobOrderDetailFont, leftMargin, rightMargin, yPosition)
                        Case POSPrintJobOrderClasses.SpaceTwoLine
                            ' The gap between orders is skipped when the spacer is the last
                            ' record, so no trailing space is added at the bottom of the slip.
                            If counter < arrayPOSOrderToPrint.Count - 1 Then
                                yPosition += jobOrderProperty.SpaceBetweenOrder
                            End If
                        Case POSPrintJobOrderClasses.BarCodeLine
                            ' A new barcode control is built for each barcode record and disposed
                            ' of below once its image has been drawn.
                            Dim newBarCode As New C1.Win.C1BarCode.C1BarCode
                            Dim imgToPrint As Image
                            Dim imgWidth As Single
                            Dim availableWidth As Integer
                            '--- Print Barcode
                            newBarCode.CodeType = C1.Win.C1BarCode.CodeTypeEnum.Code128C
                            newBarCode.Text = lineData.PrintAtLeft
                            newBarCode.ShowText = True

                            ' For texts of two characters or fewer, the control's image is copied
                            ' into a new bitmap. Longer texts use the control's image directly.
                            If Len(newBarCode.Text) <= 2 Then
                                imgToPrint = New Bitmap(newBarCode.Image, newBarCode.Image.Width, newBarCode.Image.Height)
                            Else
                                imgToPrint = newBarCode.Image
                            End If

                            ' Compares the barcode's printed width with the usable width between
                            ' the margins.
                            imgWidth = pRoMiSeUtil.pRoMiSeUtil.ConvertImageWidthFromPixelToMillimeter(imgToPrint)
                            availableWidth = rightMargin - leftMargin

                            ' When the barcode is too wide, it is squeezed horizontally to fit the
                            ' usable width and its height is kept. Its width is then measured
                            ' again so the centring below uses the new size.
                            If imgWidth > availableWidth Then
                                'Resize
                                imgToPrint = New Bitmap(newBarCode.Image, CInt(pRoMiSeUtil.pRoMiSeUtil.ConvertWidthMilimeterToPixelForNewImage(newBarCode.Image, availableWidth)), newBarCode.Image.Height)
                                imgWidth = pRoMiSeUtil.pRoMiSeUtil.ConvertImageWidthFromPixelToMillimeter(imgToPrint)
                            End If

                            Dim newImgX As Single
                            ' Centres the image between the margins. For example, a left margin of
                            ' 3, a right edge of 77 and a 60 mm image give x = 3 + (74 − 60) / 2 =
                            ' 10.
                            newImgX = leftMargin + ((availableWidth - imgWidth) / 2)
                            ' Keeps a rounded width that still overflows from starting left of the
                            ' margin.
                            If newImgX < leftMargin Then
                                newImgX = leftMargin
                            End If

                            ' The image is placed in a box 25 mm tall starting at the current y,
                            ' and PrintImage returns the y to continue from.
                            yPosition = PrintUtilNET.PritUtilNET.PrintImage(e.Graphics, newImgX, rightMargin, yPosition, yPosition + 25, imgToPrint)
                            imgToPrint.Dispose()
                            newBarCode.Dispose()
                            ' Two blank lines in the transaction-name font separate the barcode
                            ' from whatever follows.
                            yPosition = PrintUtilNET.PritUtilNET.NextLine(e.Graphics, clsUtilData.POSJobOrderTransactionNameFont, yPosition)
                            yPosition = PrintUtilNET.PritUtilNET.NextLine(e.Graphics, clsUtilData.POSJobOrderTransactionNameFont, yPosition)
                    End Select
                Next
                '*** Add space lines after print
                For counter = 0 To jobOrderProperty.AfterPrintLine - 1
                    ' Feeds AfterPrintLine − 1 blank detail lines and then prints a dot on the
                    ' last position, so the slip's end carries a drawn character. For example, a
                    ' value of 3 gives two blank lines and the dot on the third line. A value of 0
                    ' adds nothing.
                    If counter <> jobOrderProperty.AfterPrintLine - 1 Then
                        yPosition = PrintUtilNET.PritUtilNET.NextLine(e.Graphics, clsUtilData.POSJobOrderDetailFont, yPosition)
                    Else
                        PrintUtilNET.PritUtilNET.PrintInCenter(e.Graphics, clsUtilData.POSJobOrderDetailFont, " . ", leftMargin, rightMargin, yPosition)
                    End If
                Next
            Else
                ' In KDS mode the drawing is done entirely by KDS_PrintOrder from the KDS list,
                ' using the same margins and job-order settings.
                KDS_PrintOrder(clsVariable, _
                    e.Graphics, leftMargin, rightMargin, jobOrderProperty, arrayPOSKDSToPrint)
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region

#Region "Structures"

    ''' <summary>
    ''' Appends the records for one spa-service order line to arrayPOSOrderToPrint, which PrintPage
    ''' later draws in the order added. Staff rows are matched on OrderDetailID, and the components
    ''' and order comments are passed on to the shared generators. The isPrintRed and useFontType
    ''' values are copied into each record so that PrintPage can choose colour and font.
    ''' </summary>
    Private Sub GenerateJobOrderForSpaProduct(ByVal rOrderSpaProduct As DataRowView, _
                ByVal dtSpaStaff As DataTable, ByVal dtComponent As DataTable, ByVal dtComment As DataTable, _
                ByVal isPrintRed As Boolean, ByVal useFontType As Integer)
        Dim LeftText As String
        Dim RightText As String
        Dim strToPrint As String
        Dim strLinkText As String
        Dim CheckLinkPoition As Integer
        Dim bolPrintHeaderLineStaff As Boolean
        Dim dtmTime As DateTime

        ' A ProcessOrderNo of −1 means the line has no process number. Otherwise the number is
        ' printed first as "# n" when the barcode property asks for the number alone or for the
        ' number with a barcode.
        If rOrderSpaProduct.Item("ProcessOrderNo") <> -1 Then
            Select Case ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, ProgramPropertyMenber.BarCodeOrderPrinting, 0)
                Case ORDERPROCESSNO_PRINT_PROCESSNO, ORDERPROCESSNO_PRINT_PROCESSNOANDBARCODE
                    '*** ถ้าเป็นให้พิมพ์รายการสินค้า
                    LeftText = "# " & rOrderSpaProduct.Item("ProcessOrderNo")
                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(LeftText, "", POSPrintJobOrderClasses.UserOpenAndCloseTransactionLine, isPrintRed))
            End Select
        End If

        ' The service label comes from the language table, with the built-in text as a fallback
        ' when no translation is found.
        LeftText = POSLanguageFunction.GetLanguageText(POSLanguageForm.jobOrder, 21, "บริการ")

        '*** Print Can Set Link Product Name
        If rOrderSpaProduct.Item("ProductSetType") = -1 OrElse rOrderSpaProduct.Item("ProductSetType") = -2 Then 'Print Can Link return -1
            RightText = rOrderSpaProduct.Item("ProductLinkName") & "-" & rOrderSpaProduct.Item("ProductName")
        Else
            RightText = rOrderSpaProduct.Item("ProductName")
            Select Case ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, ProgramPropertyMenber.ShowPriceInJobOrder, 0)
                Case PrintPricePortionEnum.PerItem
                    RightText &= " (" & Format(rOrderSpaProduct.Item("Price"), clsUtilData.StringFormat_Price) & ")"
                Case PrintPricePortionEnum.PerTransaction
                    RightText &= " (" & Format(rOrderSpaProduct.Item("Price") * rOrderSpaProduct.Item("Amount"), clsUtilData.StringFormat_Price) & ")"
            End Select
        End If
        '*** ถ้าชื่อ Product ยาว แบ่งบรรทัด
        CheckLinkPoition = InStr(RightText, ".(")
        If CheckLinkPoition <> 0 Then
            strToPrint = Mid(RightText, 1, CheckLinkPoition - 1)
            strLinkText = Mid(RightText, CheckLinkPoition + 1)
        Else
            strToPrint = RightText
            strLinkText = ""
        End If
        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(LeftText, "", strToPrint, POSPrintJobOrderClasses.LeftRight, isPrintRed, useFontType))
        If strLinkText <> "" Then
            '*** จัดการเว้นบรรทัดใหม่ที่อ่าน
            CheckLinkPoition = Len(LeftText)
            LeftText = " "
            Do While Len(LeftText) < CheckLinkPoition
                LeftText = LeftText & " "
            Loop
            arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(LeftText, "", strLinkText, POSPrintJobOrderClasses.LeftRight, isPrintRed, useFontType))
        End If
        bolPrintHeaderLineStaff = False
        ' The loop index reuses CheckLinkPoition, since the split position is no longer needed.
        ' The staff table must be grouped by OrderDetailID, because the loop stops at the first
        ' non-matching row after a match, so later matching rows are not printed.
        For CheckLinkPoition = 0 To dtSpaStaff.Rows.Count - 1
            If dtSpaStaff.Rows(CheckLinkPoition).Item("OrderDetailID") = rOrderSpaProduct.Item("OrderDetailID") Then
                ' Only the first staff line carries the staff label; later names print with an
                ' empty left side beneath it.
                If bolPrintHeaderLineStaff = False Then
                    bolPrintHeaderLineStaff = True
                    LeftText = POSLanguageFunction.GetLanguageText(POSLanguageForm.jobOrder, 22, "พนักงาน")
                Else
                    LeftText = ""
                End If
                If IsDBNull(dtSpaStaff.Rows(CheckLinkPoition).Item("StaffFirstName")) = False Then
                    RightText = dtSpaStaff.Rows(CheckLinkPoition).Item("StaffFirstName")
                Else
                    RightText = "-"
                End If
                arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(LeftText, RightText, POSPrintJobOrderClasses.LeftRight, isPrintRed))
            ElseIf bolPrintHeaderLineStaff = True Then
                Exit For
            End If
        Next

        'Print Room Name
        LeftText = POSLanguageFunction.GetLanguageText(POSLanguageForm.jobOrder, 23, "ห้อง")
        If IsDBNull(rOrderSpaProduct.Item("RoomName")) = False Then
            ' Rooms holding more than one guest also print the sub-room number, as
            ' "RoomName-SubRoomNumber".
            If rOrderSpaProduct.Item("RoomCapacity") > 1 Then
                RightText = rOrderSpaProduct.Item("RoomName") & "-" & rOrderSpaProduct.Item("SubRoomNumber")
            Else
                RightText = rOrderSpaProduct.Item("RoomName")
            End If
        Else
            RightText = "-"
        End If
        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(LeftText, "", RightText, POSPrintJobOrderClasses.LeftRight, isPrintRed, useFontType))

        'Print Room Time
        LeftText = POSLanguageFunction.GetLanguageText(POSLanguageForm.jobOrder, 24, "เวลา")
        ' The time is shown as a range from the start time to the start plus DurationTime minutes.
        ' For example, a start of 14:00 with 90 minutes prints "14:00 - 15:30" under
        ' StringFormat_Time.
        If IsDBNull(rOrderSpaProduct.Item("StartTime")) = False Then
            dtmTime = rOrderSpaProduct.Item("StartTime")
            RightText = Format(dtmTime, clsUtilData.StringFormat_Time)
            dtmTime = dtmTime.AddMinutes(rOrderSpaProduct.Item("DurationTime"))
            RightText &= " - " & Format(dtmTime, clsUtilData.StringFormat_Time)
        Else
            RightText = "-"
        End If
        arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(LeftText, "", RightText, POSPrintJobOrderClasses.LeftRight, isPrintRed, useFontType))

        ' Components are added only when the shop property enables them in some form. PrintPage
        ' then chooses between name only and name with amount by the same property.
        If clsUtilData.POSShopProperty("PrintProductComponentAmountToKitchen") <> PrintComponent_Property_Enum.None Then
            GenerateJobOrderForProductComponent(dtComponent, isPrintRed)
        End If

        ' Comments attached to this order detail are added through the shared comment generator,
        ' using the line's amount.
        GenerateJobOrderForOrderComment(CInt(rOrderSpaProduct.Item("OrderDetailID")), _
             CDec(rOrderSpaProduct.Item("Amount")), dtComment, isPrintRed, False)
        ' A free-text comment on the row prints indented with asterisks. It is flagged red
        ' whenever red kitchen comments are on, and otherwise follows isPrintRed.
        If IsDBNull(rOrderSpaProduct.Item("Comment")) = False Then
            If rOrderSpaProduct.Item("Comment") <> "" Then
                LeftText = "   ***" & rOrderSpaProduct.Item("Comment")
                If bolPrintRedCommentToKitchen = True Then
                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(LeftText, "", "", POSPrintJobOrderClasses.KitchenComponentOrCommentLine, True, useFontType))
                Else
                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(LeftText, "", "", POSPrintJobOrderClasses.KitchenComponentOrCommentLine, isPrintRed, useFontType))
                End If
            End If
        End If

        ' The barcode comes after all the text records, for the barcode-only and
        ' number-plus-barcode modes. Its content is built from the process number.
        If rOrderSpaProduct.Item("ProcessOrderNo") <> -1 Then
            Select Case ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, ProgramPropertyMenber.BarCodeOrderPrinting, 0)
                Case ORDERPROCESSNO_PRINT_PROCESSNOANDBARCODE, ORDERPROCESSNO_PRINT_BARCODE
                    'Print BarCode
                    LeftText = CreateOrderProcessStringForPrintBarCode(CStr(rOrderSpaProduct.Item("ProcessOrderNo")))
                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(LeftText, "", POSPrintJobOrderClasses.BarCodeLine, isPrintRed))
            End Select
        End If

        ' Set type −6 adds no spacer after the service. Otherwise a spacer record is added unless
        ' the job order is set to no space between orders, and PrintPage turns it into the
        ' SpaceBetweenOrder gap.
        Select Case rOrderSpaProduct.Item("ProductSetType")
            Case -6
                'not print space between line
            Case Else
                If jobOrderProperty.SpaceBetweenOrder <> PrintJobOrderSpaceBetweenOrderEnum.NoLineSpace Then
                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData("", "", "", POSPrintJobOrderClasses.SpaceTwoLine, False, 0))
                End If
        End Select
    End Sub

#End Region

End Class
