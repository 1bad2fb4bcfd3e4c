' Stand-in for the vendor's MyXPButton control: a styled button.
' It holds only the members that POSPrintJobOrder calls.
Imports System.Drawing.Drawing2D

Namespace MyXPButton

    ''' <summary>
    ''' A button painted with a top-to-bottom blend from ButtonColorA to ButtonColorB, its image
    ''' moved by AdjustImageLocation.
    ''' </summary>
    Public Class MyXPButton
        Inherits System.Windows.Forms.Button

        Public Property AdjustImageLocation As Point
        Public Property BtnShape As emunType.BtnShape
        Public Property BtnStyle As emunType.XPStyle
        Public Property ButtonColorA As Color = SystemColors.ControlLightLight
        Public Property ButtonColorB As Color = SystemColors.Control

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim face As New Rectangle(0, 0, Width - 1, Height - 1)
            Using blend As New LinearGradientBrush(New Rectangle(0, 0, Width, Height), ButtonColorA, ButtonColorB, LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(blend, face)
            End Using
            e.Graphics.DrawRectangle(SystemPens.ControlDark, face)
            If Image IsNot Nothing Then
                e.Graphics.DrawImage(Image, (Width - Image.Width) \ 2 + AdjustImageLocation.X, (Height - Image.Height) \ 2 + AdjustImageLocation.Y)
            End If
            TextRenderer.DrawText(e.Graphics, Text, Font, face, If(Enabled, ForeColor, SystemColors.GrayText), TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak)
        End Sub
    End Class

    Public Class emunType

        Public Enum BtnShape
            Rectangle = 0
        End Enum

        Public Enum XPStyle
            [Default] = 0
        End Enum
    End Class

End Namespace
