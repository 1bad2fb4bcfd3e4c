Imports FrontUtil
Imports clsAdjustFormAndControl

''' <summary>
''' Lists the staff at work in the shop's sale day; the one chosen is who ordered. ClickCancel
''' stays True unless a staff member is chosen.
''' </summary>
Friend Class frmSelectStaffFromWorkingSession

#Region "Private Member"
    ''' <summary>
    ''' Set by the constructor and read in Load for the database utility and connection, so the form
    ''' must be built with it before it is shown.
    ''' </summary>
    Private clsVariable As ClassGlobalVariable
    Private Const FORM_WIDTH As Integer = 422
    Private Const FORM_HEIGHT As Integer = 408

    Private dtStaff As DataTable
#End Region

#Region "Public Member"
    ''' <summary>
    ''' Stays True when the form closes any way other than through cmdOK_Click, such as the title
    ''' bar's close box, so callers can read it after the dialog closes.
    ''' </summary>
    Public ClickCancel As Boolean = True
    Public OrderStaffID As Integer
    Public OrderStaffCode As String = ""
    Public OrderStaffFirstName As String = ""
#End Region

#Region "New Instant From Class"
    Public Sub New(ByVal jobOrderVariable As ClassGlobalVariable)
        MyBase.New()
        InitializeComponent()

        clsVariable = jobOrderVariable
        ' The labels read texts 1 to 5 of language form 27, and each keeps its designer text when
        ' no translation is found.
        lblHeader.Text = POSLanguageFunction.GetLanguageText(27, 1, lblHeader.Text)
        chdStaffCode.Text = POSLanguageFunction.GetLanguageText(27, 2, chdStaffCode.Text)
        chdStaffName.Text = POSLanguageFunction.GetLanguageText(27, 3, chdStaffName.Text)
        cmdOK.Text = POSLanguageFunction.GetLanguageText(27, 4, cmdOK.Text)
        cmdCancel.Text = POSLanguageFunction.GetLanguageText(27, 5, cmdCancel.Text)

        ' The designed size of 422 by 408 is scaled to the screen, and then the controls and list
        ' columns are scaled too.
        Me.Size = AdjustForm.AdjustSizeByScreenResolution(New System.Drawing.Size(FORM_WIDTH, FORM_HEIGHT))
        AdjustForm.AdjustControlByScreenResolution(Me)
        AdjustForm.AdjustColumnInListviewByScreenResolution(lvwStaff)
    End Sub
#End Region

    Private Sub frmSelectStaffFromWorkingSession_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only staff in a working session for this shop on the current sale date are listed.
        dtStaff = JobOrderSQL.ListStaffInWorkingSession(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, clsUtilData.POSCurrentDate)
        lvwStaff.Items.Clear()
        ' Items are added in the table's row order, and cmdOK_Click relies on that order to map a
        ' list index back to its DataRow, so sorting the list would break the mapping.
        For rowIndex As Integer = 0 To dtStaff.Rows.Count - 1
            Dim lvItem As New ListViewItem(CStr(dtStaff.Rows(rowIndex)("StaffCode")))
            lvItem.SubItems.Add(dtStaff.Rows(rowIndex)("StaffFirstName") & " " & dtStaff.Rows(rowIndex)("StaffLastName"))
            lvwStaff.Items.Add(lvItem)
        Next
    End Sub

    ''' <summary>
    ''' A double click on the list takes the same path as the OK button.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click, lvwStaff.DoubleClick
        ' Nothing chosen keeps the dialog open.
        If lvwStaff.SelectedIndices.Count = 0 Then Exit Sub
        ' Only the first selected item is used.
        Dim staffRow As DataRow = dtStaff.Rows(lvwStaff.SelectedIndices(0))
        OrderStaffID = CInt(staffRow("StaffID"))
        OrderStaffCode = CStr(staffRow("StaffCode"))
        OrderStaffFirstName = CStr(staffRow("StaffFirstName"))
        ClickCancel = False
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ClickCancel = True
        Me.Close()
    End Sub

End Class
