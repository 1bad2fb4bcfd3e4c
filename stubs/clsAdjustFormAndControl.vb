' Stand-in for the vendor's clsAdjustFormAndControl assembly: sizes forms and controls by the screen's resolution.
' It holds only the members that POSPrintJobOrder calls.

Namespace clsAdjustFormAndControl

    Public Class AdjustForm
        Public Shared Function AdjustSizeByScreenResolution(ByVal designSize As Size) As Size
            Throw New NotImplementedException("P-SUBMIT")
        End Function

        Public Shared Sub AdjustControlByScreenResolution(ByVal ctrl As Control)
            Throw New NotImplementedException("P-SUBMIT")
        End Sub

        Public Shared Sub AdjustColumnInListviewByScreenResolution(ByVal lvw As ListView)
            Throw New NotImplementedException("P-SUBMIT")
        End Sub
    End Class

End Namespace
