Friend Class frmSelectStaffFromWorkingSession

#Region "Public Member"
    Public ClickCancel As Boolean
    Public OrderStaffID As Integer
    Public OrderStaffCode As String
    Public OrderStaffFirstName As String
#End Region

#Region "New Instant From Class"
    Public Sub New(ByVal jobOrderVariable As ClassGlobalVariable)
        Throw New NotImplementedException("P-SUBMIT")
    End Sub
#End Region

End Class
