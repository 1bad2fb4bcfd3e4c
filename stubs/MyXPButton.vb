' Stand-in for the vendor's MyXPButton control: a styled button.
' It holds only the members that POSPrintJobOrder calls.

Namespace MyXPButton

    Public Class MyXPButton
        Inherits System.Windows.Forms.Button
        Public Property AdjustImageLocation As Point
        Public Property BtnShape As emunType.BtnShape
        Public Property BtnStyle As emunType.XPStyle
        Public Property ButtonColorA As Color
        Public Property ButtonColorB As Color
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
