' Stand-in for the vendor's PrintUtilNET assembly: helpers that draw receipt lines on a page's Graphics.
' It holds only the members that POSPrintJobOrder calls.
Imports System.Drawing.Drawing2D
Imports System.Globalization

Namespace PrintUtilNET

    ''' <summary>
    ''' Positions and widths are millimetres: the callers set the page's PageUnit to Millimeter.
    ''' A y is the top of a line, and a line is the font's height (Font.GetHeight) tall.
    ''' </summary>
    Public Class PritUtilNET
        Private Const MILLIMETER_PER_INCH As Single = 25.4!
        ' Rules are drawn 0.3 mm thick, a few dots on a receipt printer.
        Private Const RULE_WIDTH As Single = 0.3!
        ' Samples that set the width of the amount and price columns of the 3-column lines, so
        ' that the numbers of one slip stand under each other.
        Private Const AMOUNT_COLUMN_SAMPLE As String = "0000"
        Private Const PRICE_COLUMN_SAMPLE As String = "00,000.00"

        Public Shared Function PrintDocumentDefaultPrinter(ByVal printerSettings As PrinterSettings) As String
            ' A new PrinterSettings names the system's default printer (under Mono, CUPS' default
            ' queue), whatever printer the given settings point at now.
            Try
                Dim defaultSettings As New PrinterSettings()
                Return If(defaultSettings.PrinterName, "")
            Catch ex As Exception
                Return ""
            End Try
        End Function

        Public Shared Sub PrintLeft(ByVal g As Graphics, ByVal font As Font, ByVal text As String, ByVal xPos As Single, ByVal yPos As Single)
            DrawTextLine(g, font, text, Brushes.Black, xPos, 0, yPos, StringAlignment.Near)
        End Sub

        ''' <summary>
        ''' Prints one line from xPos, cut at width millimetres from xPos.
        ''' </summary>
        Public Shared Sub PrintLeft(ByVal g As Graphics, ByVal font As Font, ByVal text As String, ByVal xPos As Single, ByVal width As Single, ByVal yPos As Single)
            DrawTextLine(g, font, text, Brushes.Black, xPos, width, yPos, StringAlignment.Near)
        End Sub

        Public Shared Sub PrintRight(ByVal g As Graphics, ByVal font As Font, ByVal text As String, ByVal rightXPos As Single, ByVal yPos As Single)
            DrawTextLine(g, font, text, Brushes.Black, rightXPos - TextWidth(g, font, text), 0, yPos, StringAlignment.Near)
        End Sub

        ''' <summary>
        ''' Prints one line that ends at rightXPos, cut to the width left of it.
        ''' </summary>
        Public Shared Sub PrintRight(ByVal g As Graphics, ByVal font As Font, ByVal text As String, ByVal rightXPos As Single, ByVal width As Single, ByVal yPos As Single)
            If width <= 0 Then
                PrintRight(g, font, text, rightXPos, yPos)
            Else
                DrawTextLine(g, font, text, Brushes.Black, rightXPos - width, width, yPos, StringAlignment.Far)
            End If
        End Sub

        Public Shared Sub PrintInCenter(ByVal g As Graphics, ByVal font As Font, ByVal text As String, ByVal leftXPos As Single, ByVal rightXPos As Single, ByVal yPos As Single)
            PrintInCenter(g, font, text, leftXPos, rightXPos, yPos, Brushes.Black)
        End Sub

        Public Shared Sub PrintInCenter(ByVal g As Graphics, ByVal font As Font, ByVal text As String, ByVal leftXPos As Single, ByVal rightXPos As Single, ByVal yPos As Single, ByVal brush As Brush)
            DrawTextLine(g, font, text, brush, leftXPos, rightXPos - leftXPos, yPos, StringAlignment.Center)
        End Sub

        ''' <summary>
        ''' Prints leftText from leftXPos and rightText ending at rightXPos on one line; the left
        ''' text is cut where it would run into the right one.
        ''' </summary>
        Public Shared Sub PrintLeftRight(ByVal g As Graphics, ByVal font As Font, ByVal leftText As String, ByVal rightText As String, ByVal leftXPos As Single, ByVal rightXPos As Single, ByVal yPos As Single)
            Dim leftWidth As Single = rightXPos - leftXPos
            If Not String.IsNullOrEmpty(rightText) Then
                Dim rightWidth As Single = TextWidth(g, font, rightText)
                DrawTextLine(g, font, rightText, Brushes.Black, leftXPos, rightXPos - leftXPos, yPos, StringAlignment.Far)
                leftWidth = Math.Max(rightXPos - rightWidth - ColumnGap(g, font) - leftXPos, 0.1!)
            End If
            DrawTextLine(g, font, leftText, Brushes.Black, leftXPos, leftWidth, yPos, StringAlignment.Near)
        End Sub

        Public Shared Function NextLine(ByVal g As Graphics, ByVal font As Font, ByVal yPos As Single) As Single
            Return yPos + LineHeight(g, font)
        End Function

        Public Shared Function NextLine(ByVal g As Graphics, ByVal font As Font, ByVal yPos As Single, ByVal lineFactor As Single) As Single
            Return yPos + LineHeight(g, font) * lineFactor
        End Function

        Public Shared Function PreviousLine(ByVal g As Graphics, ByVal font As Font, ByVal yPos As Single) As Single
            Return yPos - LineHeight(g, font)
        End Function

        Public Shared Function PreviousLine(ByVal g As Graphics, ByVal font As Font, ByVal yPos As Single, ByVal lineFactor As Single) As Single
            Return yPos - LineHeight(g, font) * lineFactor
        End Function

        Public Shared Function PrintAcrossPage(ByVal g As Graphics, ByVal font As Font, ByVal text As String, ByVal leftXPos As Single, ByVal rightXPos As Single, ByVal yPos As Single) As Single
            Return PrintAcrossPage(g, font, text, leftXPos, rightXPos, yPos, Brushes.Black, 0)
        End Function

        ''' <summary>
        ''' Prints text wrapped between leftXPos and rightXPos, spaceBetweenLine millimetres after
        ''' each line, and returns the y under the last line.
        ''' </summary>
        Public Shared Function PrintAcrossPage(ByVal g As Graphics, ByVal font As Font, ByVal text As String, ByVal leftXPos As Single, ByVal rightXPos As Single, ByVal yPos As Single, ByVal brush As Brush, ByVal spaceBetweenLine As Integer) As Single
            Dim lineHeightValue As Single = LineHeight(g, font)
            For Each line As String In TextArrayForMultilpleLine(g, font, text, leftXPos, rightXPos)
                DrawTextLine(g, font, line, brush, leftXPos, rightXPos - leftXPos, yPos, StringAlignment.Near)
                yPos += lineHeightValue + spaceBetweenLine
            Next
            Return yPos
        End Function

        Public Shared Function PrintLeftRightAcrossPage(ByVal g As Graphics, ByVal font As Font, ByVal leftText As String, ByVal rightText As String, ByVal leftXPos As Single, ByVal rightXPos As Single, ByVal yPos As Single) As Single
            Return PrintLeftRightAcrossPage(g, font, leftText, rightText, leftXPos, rightXPos, yPos, Brushes.Black, 0)
        End Function

        ''' <summary>
        ''' Prints rightText ending at rightXPos on the first line and wraps leftText in the width
        ''' that it leaves free. A right text that leaves less than a third of the width gets a
        ''' line of its own above the left text. Returns the y under the block.
        ''' </summary>
        Public Shared Function PrintLeftRightAcrossPage(ByVal g As Graphics, ByVal font As Font, ByVal leftText As String, ByVal rightText As String, ByVal leftXPos As Single, ByVal rightXPos As Single, ByVal yPos As Single, ByVal brush As Brush, ByVal spaceBetweenLine As Integer) As Single
            If String.IsNullOrEmpty(rightText) Then
                Return PrintAcrossPage(g, font, leftText, leftXPos, rightXPos, yPos, brush, spaceBetweenLine)
            End If

            Dim leftEnd As Single = rightXPos - TextWidth(g, font, rightText) - ColumnGap(g, font)
            DrawTextLine(g, font, rightText, brush, leftXPos, rightXPos - leftXPos, yPos, StringAlignment.Far)
            If leftEnd - leftXPos < (rightXPos - leftXPos) / 3 Then
                yPos += LineHeight(g, font) + spaceBetweenLine
                leftEnd = rightXPos
            End If
            Return PrintAcrossPage(g, font, leftText, leftXPos, leftEnd, yPos, brush, spaceBetweenLine)
        End Function

        ''' <summary>
        ''' Prints a name (leftText, wrapped), its amount (centerText, right-aligned in a column
        ''' before the price) and its price (rightText, ending at rightXPos). Returns the y under
        ''' the name.
        ''' </summary>
        Public Shared Function PrintIn3ColumnLeftAcrossPage(ByVal g As Graphics, ByVal font As Font, ByVal leftText As String, ByVal centerText As String, ByVal rightText As String, ByVal leftXPos As Single, ByVal rightXPos As Single, ByVal yPos As Single, ByVal brush As Brush, ByVal spaceBetweenLine As Integer) As Single
            If String.IsNullOrEmpty(centerText) AndAlso String.IsNullOrEmpty(rightText) Then
                Return PrintAcrossPage(g, font, leftText, leftXPos, rightXPos, yPos, brush, spaceBetweenLine)
            End If

            Dim gap As Single = ColumnGap(g, font)
            Dim priceWidth As Single = Math.Max(TextWidth(g, font, rightText), TextWidth(g, font, PRICE_COLUMN_SAMPLE))
            Dim amountEnd As Single = rightXPos - priceWidth - gap
            Dim amountWidth As Single = Math.Max(TextWidth(g, font, centerText), TextWidth(g, font, AMOUNT_COLUMN_SAMPLE))
            Dim nameEnd As Single = Math.Max(amountEnd - amountWidth - gap, leftXPos + (rightXPos - leftXPos) / 3)

            DrawTextLine(g, font, rightText, brush, rightXPos - priceWidth, priceWidth, yPos, StringAlignment.Far)
            DrawTextLine(g, font, centerText, brush, amountEnd - amountWidth, amountWidth, yPos, StringAlignment.Far)
            Return PrintAcrossPage(g, font, leftText, leftXPos, nameEnd, yPos, brush, spaceBetweenLine)
        End Function

        ''' <summary>
        ''' Prints an amount (leftText) at leftXPos, the name (centerText, wrapped) after it and
        ''' the price (rightText) ending at rightXPos. Returns the y under the name.
        ''' </summary>
        Public Shared Function PrintIn3ColumnAmountFirstCenterAcrossPage(ByVal g As Graphics, ByVal font As Font, ByVal leftText As String, ByVal centerText As String, ByVal rightText As String, ByVal leftXPos As Single, ByVal rightXPos As Single, ByVal yPos As Single, ByVal brush As Brush, ByVal spaceBetweenLine As Integer) As Single
            Dim gap As Single = ColumnGap(g, font)
            Dim amountWidth As Single = Math.Max(TextWidth(g, font, leftText), TextWidth(g, font, AMOUNT_COLUMN_SAMPLE))
            Dim nameStart As Single = leftXPos + amountWidth + gap
            Dim nameEnd As Single = rightXPos
            If Not String.IsNullOrEmpty(rightText) Then
                Dim priceWidth As Single = Math.Max(TextWidth(g, font, rightText), TextWidth(g, font, PRICE_COLUMN_SAMPLE))
                DrawTextLine(g, font, rightText, brush, rightXPos - priceWidth, priceWidth, yPos, StringAlignment.Far)
                nameEnd = rightXPos - priceWidth - gap
            End If
            nameEnd = Math.Max(nameEnd, nameStart + (rightXPos - leftXPos) / 3)

            DrawTextLine(g, font, leftText, brush, leftXPos, amountWidth, yPos, StringAlignment.Near)
            Return PrintAcrossPage(g, font, centerText, nameStart, nameEnd, yPos, brush, spaceBetweenLine)
        End Function

        ''' <summary>
        ''' Draws a solid rule under the line that starts at yPos and returns the y just under the
        ''' rule.
        ''' </summary>
        Public Shared Function PrintLineAcrossPage(ByVal g As Graphics, ByVal font As Font, ByVal leftXPos As Single, ByVal rightXPos As Single, ByVal yPos As Single) As Single
            Dim ruleY As Single = yPos + LineHeight(g, font)
            Using rulePen As New Pen(Color.Black, RULE_WIDTH)
                InPageUnits(g, Sub() g.DrawLine(rulePen, leftXPos, ruleY, rightXPos, ruleY))
            End Using
            Return ruleY + RULE_WIDTH
        End Function

        ''' <summary>
        ''' Draws a dotted rule through the middle of the line that starts at yPos and returns the
        ''' y of the next line.
        ''' </summary>
        Public Shared Function PrintDotLineAcrossPage(ByVal g As Graphics, ByVal font As Font, ByVal leftXPos As Single, ByVal rightXPos As Single, ByVal yPos As Single) As Single
            Dim lineHeightValue As Single = LineHeight(g, font)
            Dim ruleY As Single = yPos + lineHeightValue / 2
            Using rulePen As New Pen(Color.Black, RULE_WIDTH)
                rulePen.DashStyle = DashStyle.Dot
                InPageUnits(g, Sub() g.DrawLine(rulePen, leftXPos, ruleY, rightXPos, ruleY))
            End Using
            Return yPos + lineHeightValue
        End Function

        ''' <summary>
        ''' Draws the image at its own size (its pixels at its resolution), made smaller to fit
        ''' from xPos to rightXPos and from topYPos to bottomYPos, and returns the y under it.
        ''' </summary>
        Public Shared Function PrintImage(ByVal g As Graphics, ByVal xPos As Single, ByVal rightXPos As Single, ByVal topYPos As Single, ByVal bottomYPos As Single, ByVal image As Image) As Single
            If image Is Nothing Then Return topYPos

            Dim width As Single = image.Width / ImageResolution(image.HorizontalResolution) * MILLIMETER_PER_INCH
            Dim height As Single = image.Height / ImageResolution(image.VerticalResolution) * MILLIMETER_PER_INCH
            Dim scale As Single = 1
            If rightXPos > xPos AndAlso width > rightXPos - xPos Then
                scale = (rightXPos - xPos) / width
            End If
            If bottomYPos > topYPos AndAlso height * scale > bottomYPos - topYPos Then
                scale = (bottomYPos - topYPos) / height
            End If
            width *= scale
            height *= scale

            InPageUnits(g, Sub() g.DrawImage(image, New RectangleF(xPos, topYPos, width, height)))
            Return topYPos + height
        End Function

        ''' <summary>
        ''' Splits text into lines that fit from leftXPos to rightXPos (millimetres, whatever the
        ''' PageUnit of g, so a printer's measurement Graphics does too): at spaces, and inside a
        ''' word that is wider than the line. Line breaks in the text are kept.
        ''' </summary>
        Public Shared Function TextArrayForMultilpleLine(ByVal g As Graphics, ByVal font As Font, ByVal text As String, ByVal leftXPos As Single, ByVal rightXPos As Single) As String()
            Dim savedUnit As GraphicsUnit = g.PageUnit
            Dim savedScale As Single = g.PageScale
            Dim lines As New List(Of String)
            Try
                g.PageUnit = GraphicsUnit.Millimeter
                g.PageScale = 1
                Dim paragraphs() As String = If(text, "").Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(ChrW(10))
                For Each paragraph As String In paragraphs
                    WrapParagraph(g, font, paragraph, rightXPos - leftXPos, lines)
                Next
            Finally
                g.PageUnit = savedUnit
                g.PageScale = savedScale
            End Try
            Return lines.ToArray()
        End Function

        ''' <summary>
        ''' For a slip printed across its long side: yPos is the line (physical X, text above it
        ''' towards larger X; next lines go to smaller yPos with PreviousLine) and xPos where the
        ''' text starts along the paper (physical Y). The text reads downwards, turned 90 degrees.
        ''' A width above 0 cuts the text at that length.
        ''' </summary>
        Public Shared Sub PrintLeftVerticalAlignment(ByVal g As Graphics, ByVal font As Font, ByVal text As String, ByVal yPos As Single, ByVal xPos As Single, ByVal width As Single, ByVal brush As Brush)
            DrawVerticalTextLine(g, font, text, brush, yPos, xPos, width, StringAlignment.Near)
        End Sub

        ''' <summary>
        ''' Like PrintLeftVerticalAlignment, but the text ends at xPos.
        ''' </summary>
        Public Shared Sub PrintRightVerticalAlign(ByVal g As Graphics, ByVal font As Font, ByVal text As String, ByVal yPos As Single, ByVal xPos As Single, ByVal width As Single, ByVal brush As Brush)
            If width > 0 Then
                DrawVerticalTextLine(g, font, text, brush, yPos, xPos - width, width, StringAlignment.Far)
            Else
                DrawVerticalTextLine(g, font, text, brush, yPos, xPos - TextWidth(g, font, text), 0, StringAlignment.Near)
            End If
        End Sub

        ''' <summary>
        ''' Like PrintLeftVerticalAlignment, centred between leftXPos and rightXPos.
        ''' </summary>
        Public Shared Sub PrintInCenterVerticalAlignment(ByVal g As Graphics, ByVal font As Font, ByVal text As String, ByVal leftXPos As Single, ByVal rightXPos As Single, ByVal yPos As Single, ByVal brush As Brush)
            DrawVerticalTextLine(g, font, text, brush, yPos, leftXPos, rightXPos - leftXPos, StringAlignment.Center)
        End Sub

        ''' <summary>
        ''' Like PrintLeftVerticalAlignment from xPos to endXPos, wrapped when wrapText is True (else
        ''' one cut line). Each line moves yPos down by lineFactor lines plus spaceBetweenLine;
        ''' returns the yPos of the line after the text.
        ''' </summary>
        Public Shared Function PrintAcrossPageVerticalAlignment(ByVal g As Graphics, ByVal font As Font, ByVal text As String, ByVal yPos As Single, ByVal xPos As Single, ByVal endXPos As Single, ByVal brush As Brush, ByVal spaceBetweenLine As Integer, ByVal lineFactor As Single, ByVal wrapText As Boolean) As Single
            Dim lines() As String
            If wrapText Then
                lines = TextArrayForMultilpleLine(g, font, text, xPos, endXPos)
            Else
                lines = New String() {If(text, "")}
            End If

            Dim lineStep As Single = LineHeight(g, font) * lineFactor + spaceBetweenLine
            For Each line As String In lines
                DrawVerticalTextLine(g, font, line, brush, yPos, xPos, endXPos - xPos, StringAlignment.Near)
                yPos -= lineStep
            Next
            Return yPos
        End Function

        ' An image without a resolution is taken as 96 dpi, the screen's.
        Private Shared Function ImageResolution(ByVal resolution As Single) As Single
            Return If(resolution > 0, resolution, 96.0!)
        End Function

        Private Shared Function LineHeight(ByVal g As Graphics, ByVal font As Font) As Single
            Return font.GetHeight(g)
        End Function

        ' The space kept between two texts that share a line.
        Private Shared Function ColumnGap(ByVal g As Graphics, ByVal font As Font) As Single
            Return LineHeight(g, font) / 2
        End Function

        ' Measuring and drawing use the same format, without GDI+'s extra padding, so what the
        ' wrapping measures is what is drawn.
        Private Shared Function NewLineFormat(ByVal alignment As StringAlignment) As StringFormat
            Dim format As StringFormat = CType(StringFormat.GenericTypographic.Clone(), StringFormat)
            format.Alignment = alignment
            format.LineAlignment = StringAlignment.Near
            format.FormatFlags = format.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces Or StringFormatFlags.NoWrap
            format.Trimming = StringTrimming.Character
            Return format
        End Function

        Private Shared Function TextWidth(ByVal g As Graphics, ByVal font As Font, ByVal text As String) As Single
            If String.IsNullOrEmpty(text) Then Return 0
            Dim width As Single = 0
            InDevicePixels(g, font, 0, 0,
                Sub(deviceFont As Font, pixelsPerUnit As Single)
                    Using format As StringFormat = NewLineFormat(StringAlignment.Near)
                        width = g.MeasureString(text, deviceFont, New PointF(0, 0), format).Width / pixelsPerUnit
                    End Using
                End Sub)
            Return width
        End Function

        ' Draws one line of text with its top at y: in the box from x that is width wide, aligned
        ' in it and cut to it, or from x on without limit when width is 0 or less. The cut and the
        ' alignment are worked out here, as libgdiplus ignores both in a layout box.
        Private Shared Sub DrawTextLine(ByVal g As Graphics, ByVal font As Font, ByVal text As String, ByVal brush As Brush, ByVal x As Single, ByVal width As Single, ByVal y As Single, ByVal alignment As StringAlignment)
            If String.IsNullOrEmpty(text) Then Exit Sub
            If brush Is Nothing Then brush = Brushes.Black
            If width > 0 Then
                text = text.Substring(0, FittingLength(g, font, text, width))
                Select Case alignment
                    Case StringAlignment.Far
                        x += width - TextWidth(g, font, text)
                    Case StringAlignment.Center
                        x += (width - TextWidth(g, font, text)) / 2
                End Select
            End If
            InDevicePixels(g, font, x, y,
                Sub(deviceFont As Font, pixelsPerUnit As Single)
                    Using format As StringFormat = NewLineFormat(StringAlignment.Near)
                        g.DrawString(text, deviceFont, brush, 0, 0, format)
                    End Using
                End Sub)
        End Sub

        ' The length of the longest start of text, in whole characters (a Thai letter with its
        ' marks is one), that fits in width; at least one character.
        Private Shared Function FittingLength(ByVal g As Graphics, ByVal font As Font, ByVal text As String, ByVal width As Single) As Integer
            If TextWidth(g, font, text) <= width Then Return text.Length
            Dim starts() As Integer = StringInfo.ParseCombiningCharacters(text)
            If starts.Length = 1 Then Return text.Length
            ' Ends after 1 To starts.Length characters; the whole text is known not to fit.
            Dim fits As Integer = 1
            Dim tooLong As Integer = starts.Length
            While tooLong - fits > 1
                Dim middle As Integer = (fits + tooLong) \ 2
                If TextWidth(g, font, text.Substring(0, starts(middle))) <= width Then
                    fits = middle
                Else
                    tooLong = middle
                End If
            End While
            ' Thai vowels written before their consonant (U+0E40 to U+0E44) stay with it.
            If fits > 1 AndAlso text(starts(fits) - 1) >= ChrW(&HE40) AndAlso text(starts(fits) - 1) <= ChrW(&HE44) Then
                fits -= 1
            End If
            Return starts(fits)
        End Function

        ' Text is laid out in device pixels with the font sized in pixels, because Mono's
        ' libgdiplus places, sizes and measures text in any other PageUnit as if it were 96-dpi
        ' pixels (GDI+ on Windows gives the same result either way). textAction gets g with its
        ' origin at (x, y) of the present coordinates, turned as they are, that font, and the
        ' pixels in one unit; g is put back afterwards.
        Private Shared Sub InDevicePixels(ByVal g As Graphics, ByVal font As Font, ByVal x As Single, ByVal y As Single, ByVal textAction As Action(Of Font, Single))
            ' Where (x, y) and the next unit along the line are on the device (libgdiplus has no
            ' Graphics.TransformPoints).
            Dim points() As PointF = {New PointF(x, y), New PointF(x + 1, y)}
            Using worldTransform As Matrix = g.Transform
                worldTransform.TransformPoints(points)
            End Using
            If IsMonoPrintSurface(g) Then
                ' There the transform is taken in page units but text drawn at a point is
                ' placed in points, so the text goes to (x, y) by the transform and is drawn at
                ' (0, 0); MeasureString answers in 96-dpi pixels.
                Dim state As GraphicsState = g.Save()
                Try
                    g.TranslateTransform(x, y)
                    Using printFont As New Font(font, font.Style)
                        textAction(printFont, PixelsPerPageUnit(g, 96))
                    End Using
                Finally
                    g.Restore(state)
                End Try
                Exit Sub
            End If
            Dim pixelsPerPageUnitX As Single = PixelsPerPageUnit(g, g.DpiX)
            Dim pixelsPerPageUnitY As Single = PixelsPerPageUnit(g, g.DpiY)
            For i As Integer = 0 To points.Length - 1
                points(i) = New PointF(points(i).X * pixelsPerPageUnitX, points(i).Y * pixelsPerPageUnitY)
            Next
            Dim dx As Single = points(1).X - points(0).X
            Dim dy As Single = points(1).Y - points(0).Y
            Dim pixelsPerUnit As Single = CSng(Math.Sqrt(dx * dx + dy * dy))
            Dim angle As Single = CSng(Math.Atan2(dy, dx) * 180 / Math.PI)

            Dim savedTransform As Matrix = g.Transform
            Dim savedUnit As GraphicsUnit = g.PageUnit
            Dim savedScale As Single = g.PageScale
            Try
                g.PageUnit = GraphicsUnit.Pixel
                g.PageScale = 1
                g.ResetTransform()
                g.TranslateTransform(points(0).X, points(0).Y)
                g.RotateTransform(angle)
                Using deviceFont As New Font(font.FontFamily, font.SizeInPoints / 72.0! * g.DpiY, font.Style, GraphicsUnit.Pixel)
                    textAction(deviceFont, pixelsPerUnit)
                End Using
            Finally
                g.Transform = savedTransform
                g.PageUnit = savedUnit
                g.PageScale = savedScale
                savedTransform.Dispose()
            End Try
        End Sub

        ' Mono's print surface (a PostScript page, whose visible clip is empty) reports the
        ' printer's dpi but places everything in points, 72 to the inch, whatever the PageUnit.
        Private Shared Function IsMonoPrintSurface(ByVal g As Graphics) As Boolean
            Return Type.GetType("Mono.Runtime") IsNot Nothing AndAlso g.VisibleClipBounds.Width = 0 AndAlso g.VisibleClipBounds.Height = 0
        End Function

        ' Runs drawAction so that what it draws in the present page units lands there on Mono's
        ' print surface too: there the page unit is applied to the coordinates only under a world
        ' transform other than the identity, so a shift of a thousandth of a unit stands in.
        Private Shared Sub InPageUnits(ByVal g As Graphics, ByVal drawAction As Action)
            If Not IsMonoPrintSurface(g) OrElse Not g.Transform.IsIdentity Then
                drawAction()
                Exit Sub
            End If
            Dim state As GraphicsState = g.Save()
            Try
                g.TranslateTransform(0.001!, 0)
                drawAction()
            Finally
                g.Restore(state)
            End Try
        End Sub

        Private Shared Function PixelsPerPageUnit(ByVal g As Graphics, ByVal dpi As Single) As Single
            Dim pixels As Single
            Select Case g.PageUnit
                Case GraphicsUnit.Pixel
                    pixels = 1
                Case GraphicsUnit.Point
                    pixels = dpi / 72
                Case GraphicsUnit.Inch
                    pixels = dpi
                Case GraphicsUnit.Document
                    pixels = dpi / 300
                Case GraphicsUnit.Millimeter
                    pixels = dpi / MILLIMETER_PER_INCH
                Case Else
                    ' Display: a hundredth of an inch, as on a printer.
                    pixels = dpi / 100
            End Select
            Return pixels * g.PageScale
        End Function

        ' Draws a line of text turned 90 degrees clockwise: along the paper from alongPos (physical
        ' Y), with the bottom of the text on the line linePos (physical X).
        Private Shared Sub DrawVerticalTextLine(ByVal g As Graphics, ByVal font As Font, ByVal text As String, ByVal brush As Brush, ByVal linePos As Single, ByVal alongPos As Single, ByVal width As Single, ByVal alignment As StringAlignment)
            If String.IsNullOrEmpty(text) Then Exit Sub
            Dim state As GraphicsState = g.Save()
            Try
                g.TranslateTransform(linePos, alongPos)
                g.RotateTransform(90)
                DrawTextLine(g, font, text, brush, 0, width, -LineHeight(g, font), alignment)
            Finally
                g.Restore(state)
            End Try
        End Sub

        Private Shared Sub WrapParagraph(ByVal g As Graphics, ByVal font As Font, ByVal paragraph As String, ByVal width As Single, ByVal lines As List(Of String))
            If width <= 0 OrElse TextWidth(g, font, paragraph) <= width Then
                lines.Add(paragraph)
                Exit Sub
            End If

            Dim firstLine As Integer = lines.Count
            Dim current As String = ""
            For Each word As String In SplitWords(paragraph)
                If TextWidth(g, font, current & word) <= width Then
                    current &= word
                    Continue For
                End If
                Dim bareWord As String = word.TrimStart()
                If current.Trim() <> "" AndAlso TextWidth(g, font, bareWord) <= width Then
                    lines.Add(current.TrimEnd())
                    current = bareWord
                Else
                    ' A word wider than a line is broken between characters, from the line that
                    ' it starts on.
                    current = BreakLongWord(g, font, current & word, width, lines)
                End If
            Next
            If current.Trim() <> "" OrElse lines.Count = firstLine Then
                lines.Add(current)
            End If
        End Sub

        ' Words keep the spaces in front of them, so that an indent stays on the first line.
        Private Shared Function SplitWords(ByVal paragraph As String) As List(Of String)
            Dim words As New List(Of String)
            Dim start As Integer = 0
            Dim i As Integer = 0
            While i < paragraph.Length
                While i < paragraph.Length AndAlso paragraph(i) = " "c
                    i += 1
                End While
                While i < paragraph.Length AndAlso paragraph(i) <> " "c
                    i += 1
                End While
                words.Add(paragraph.Substring(start, i - start))
                start = i
            End While
            Return words
        End Function

        ' Adds the pieces of text that fill whole lines and returns the rest, which starts the
        ' next line.
        Private Shared Function BreakLongWord(ByVal g As Graphics, ByVal font As Font, ByVal text As String, ByVal width As Single, ByVal lines As List(Of String)) As String
            While TextWidth(g, font, text) > width
                Dim length As Integer = FittingLength(g, font, text, width)
                lines.Add(text.Substring(0, length))
                text = text.Substring(length)
            End While
            Return text
        End Function
    End Class

End Namespace
