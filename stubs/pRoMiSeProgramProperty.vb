' Stand-in for the vendor's pRoMiSeProgramProperty assembly: program property lookups.
' It holds only the members that POSPrintJobOrder calls.

Namespace pRoMiSeProgramProperty

    Public Enum BackendProgramProperty
        IsUseTELROMEXQueueForKDSAndFront = 0
    End Enum

    Public Class ProgramPropertyFunction
        Public Shared Function GetProgramPropertyValue(propertyList As Object, propertyID As Integer, defaultValue As Integer) As Integer
            Throw New NotImplementedException("P-CORE")
        End Function

        Public Shared Function GetProgramPropertyValue(propertyList As Object, propertyID As Integer) As Integer
            Throw New NotImplementedException("P-CORE")
        End Function

        Public Shared Function GetProgramPropertyTextValue(propertyList As Object, propertyID As Integer, defaultValue As String) As String
            Throw New NotImplementedException("P-CORE")
        End Function

        Public Shared Function GetPropertyValueFromArray(propertyValues As String(), index As Integer, defaultValue As Integer) As Integer
            Throw New NotImplementedException("P-CORE")
        End Function

        Public Shared Function GetPropertyTextValueFromArray(propertyValues As String(), index As Integer, defaultValue As String) As String
            Throw New NotImplementedException("P-CORE")
        End Function


        Public Enum ProgramProperty
            StartGroupNoForDeliveryGroupMealWhenPrint = 0
            PrintInquiryOrder = 1
            PrintProductPriceForCustomer = 2
            SetPaperPrintNoForOrderForPrintWhenSubmitOrder = 3
            PrintBillReceiptReferenceNo = 4
        End Enum
    End Class

    Public Enum ProgramPropertyMenber
        BarCodeOrderPrinting = 0
        ShowPriceInJobOrder = 1
    End Enum

End Namespace
