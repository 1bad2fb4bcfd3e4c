' Stand-in for ComponentOne's C1BarCode control, which can't be had: a barcode image.
' It holds only the members that POSPrintJobOrder calls.
Imports ZXing
Imports ZXing.OneD

Namespace C1.Win.C1BarCode

    Public Class C1BarCode
        Inherits System.Windows.Forms.Control
        ' Pixels for the narrowest bar, and the image's height in pixels with the text under it.
        Private Const MODULE_WIDTH As Integer = 2
        Private Const IMAGE_HEIGHT As Integer = 60
        ' The image's resolution, which gives its size on paper (2 pixels a bar are 0.53 mm).
        ' Without it ZXing leaves the resolution at 0 under Mono.
        Private Const IMAGE_DPI As Single = 96

        Private setImage As Image
        Private madeImage As Image
        Private madeFor As String

        Public Property CodeType As CodeTypeEnum
        Public Property ShowText As Boolean

        ''' <summary>
        ''' A Code 128 barcode of Text, with Text under the bars when ShowText; made again when
        ''' Text, CodeType or ShowText changed. Code128C puts two digits in a bar pattern and
        ''' needs an even number of digits; a text it can't take is made as plain Code 128, and a
        ''' text that Code 128 can't hold either (empty, or not ASCII) gives an image of the text
        ''' alone. An image that is set is returned instead until Nothing is set.
        ''' </summary>
        Public Property Image As Image
            Get
                If setImage IsNot Nothing Then Return setImage
                Dim key As String = CInt(CodeType) & "|" & ShowText & "|" & Text
                If madeImage Is Nothing OrElse key <> madeFor Then
                    madeImage = MakeImage()
                    madeFor = key
                End If
                Return madeImage
            End Get
            Set(value As Image)
                setImage = value
            End Set
        End Property

        Private Function MakeImage() As Image
            Dim content As String = If(Text, "")
            Dim result As Bitmap = Nothing
            If CodeType = CodeTypeEnum.Code128C Then
                result = WriteCode128(content, True)
            End If
            If result Is Nothing Then
                result = WriteCode128(content, False)
            End If
            If result Is Nothing Then
                result = TextOnlyImage(content)
            End If
            Return result
        End Function

        ' Returns Nothing when ZXing refuses the text. Without forceCodeC ZXing picks the code sets
        ' itself (it takes runs of digits as code C).
        Private Function WriteCode128(ByVal content As String, ByVal forceCodeC As Boolean) As Bitmap
            Dim options As New Code128EncodingOptions()
            If forceCodeC Then
                options.ForceCodeset = Code128EncodingOptions.Codesets.C
            End If
            options.PureBarcode = Not ShowText
            options.Height = IMAGE_HEIGHT
            options.Width = 1
            Dim renderer As New Rendering.BitmapRenderer()
            renderer.DpiX = IMAGE_DPI
            renderer.DpiY = IMAGE_DPI
            Dim writer As New BarcodeWriter()
            writer.Format = BarcodeFormat.CODE_128
            writer.Options = options
            writer.Renderer = renderer
            Try
                ' The narrowest encoding (one pixel a bar, with its quiet zones) sets the width.
                options.Width = writer.Encode(content).Width * MODULE_WIDTH
                Return writer.Write(content)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Private Function TextOnlyImage(ByVal content As String) As Bitmap
            Dim textFont As New Font(FontFamily.GenericSansSerif, 10)
            Try
                Dim width As Integer = IMAGE_HEIGHT
                If ShowText AndAlso content <> "" Then
                    Using measure As New Bitmap(1, 1)
                        Using g As Graphics = Graphics.FromImage(measure)
                            width = Math.Max(width, CInt(Math.Ceiling(g.MeasureString(content, textFont).Width)))
                        End Using
                    End Using
                End If

                Dim result As New Bitmap(width, IMAGE_HEIGHT)
                result.SetResolution(IMAGE_DPI, IMAGE_DPI)
                Using g As Graphics = Graphics.FromImage(result)
                    g.Clear(Color.White)
                    If ShowText AndAlso content <> "" Then
                        Using format As New StringFormat()
                            format.Alignment = StringAlignment.Center
                            format.LineAlignment = StringAlignment.Far
                            g.DrawString(content, textFont, Brushes.Black, New RectangleF(0, 0, width, IMAGE_HEIGHT), format)
                        End Using
                    End If
                End Using
                Return result
            Finally
                textFont.Dispose()
            End Try
        End Function
    End Class

    Public Enum CodeTypeEnum
        Code128C = 0
    End Enum

End Namespace
