' Stand-in for the vendor's clsAdjustFormAndControl assembly: sizes forms and controls by the screen's resolution.
' It holds only the members that POSPrintJobOrder calls.

Namespace clsAdjustFormAndControl

    ''' <summary>
    ''' The forms are designed for a 1024 x 768 screen; these scale sizes, places and fonts to the
    ''' screen the program runs on.
    ''' </summary>
    Public Class AdjustForm
        Private Const DESIGN_SCREEN_WIDTH As Single = 1024
        Private Const DESIGN_SCREEN_HEIGHT As Single = 768

        Private Shared Function WidthFactor() As Single
            Return Screen.PrimaryScreen.Bounds.Width / DESIGN_SCREEN_WIDTH
        End Function

        Private Shared Function HeightFactor() As Single
            Return Screen.PrimaryScreen.Bounds.Height / DESIGN_SCREEN_HEIGHT
        End Function

        Public Shared Function AdjustSizeByScreenResolution(ByVal designSize As Size) As Size
            Return New Size(CInt(designSize.Width * WidthFactor()), CInt(designSize.Height * HeightFactor()))
        End Function

        ''' <summary>
        ''' Places and sizes the controls directly inside ctrl (not theirs: callers adjust each
        ''' container themselves), with their fonts grown by the smaller factor.
        ''' </summary>
        Public Shared Sub AdjustControlByScreenResolution(ByVal ctrl As Control)
            Dim fontFactor As Single = Math.Min(WidthFactor(), HeightFactor())
            For Each child As Control In ctrl.Controls
                child.Location = New Point(CInt(child.Left * WidthFactor()), CInt(child.Top * HeightFactor()))
                child.Size = AdjustSizeByScreenResolution(child.Size)
                child.Font = New Font(child.Font.FontFamily, child.Font.Size * fontFactor, child.Font.Style, child.Font.Unit)
            Next
        End Sub

        Public Shared Sub AdjustColumnInListviewByScreenResolution(ByVal lvw As ListView)
            For Each column As ColumnHeader In lvw.Columns
                column.Width = CInt(column.Width * WidthFactor())
            Next
        End Sub
    End Class

End Namespace
