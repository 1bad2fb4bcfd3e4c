' Stand-in for ComponentOne's C1BarCode control, which can't be had: a barcode image.
' It holds only the members that POSPrintJobOrder calls.

Namespace C1.Win.C1BarCode

    Public Class C1BarCode
        Inherits System.Windows.Forms.Control
        Public Property CodeType As CodeTypeEnum
        Public Property ShowText As Boolean
        Public Property Image As Image
    End Class

    Public Enum CodeTypeEnum
        Code128C = 0
    End Enum

End Namespace
