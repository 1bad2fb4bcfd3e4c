Imports clsAdjustFormAndControl
Imports POSAuthorizeAndMessageModule
Imports FrontUtil
Imports FrontUtil.clsUtilData
Imports POSDBSQLFront

''' <summary>
''' Collects who placed an order and, when enabled, the paper order-book reference before an order
''' is submitted. The constructor lays out the staff box, the order-book box and either the
''' OK/Cancel panel or the numeric keypad panel from shop and computer settings, then scales them to
''' the screen resolution. Enter keys, the keypad OK button and focus events move through staff
''' code, password, book number and number, recording the current box in txtTarget, which the keypad
''' buttons write into. SubmitOrderDetail validates the input, looks up the staff, stores the
''' results behind the read-only properties and closes the form. ClickCancel stays True unless that
''' submit completes.
''' </summary>
Friend Class frmInsertSubmitOrderDetail

    ''' <summary>
    ''' Set True on Load and by the cancel buttons. Only a completed SubmitOrderDetail sets it
    ''' False, so closing the window any other way also reads as a cancel.
    ''' </summary>
    Dim _clickCancel As Boolean

    ''' <summary>
    ''' Text of the book-number box exactly as typed, untrimmed. It is filled only when
    ''' RecordInOrderBook is 1 and validation passes.
    ''' </summary>
    Dim _strBookNumber As String

    ''' <summary>
    ''' Order number within the book. It is 0 when the number box is empty or not numeric.
    ''' </summary>
    Dim _intOrderNumber As Integer
    ''' <summary>
    ''' StaffID, StaffCode and StaffFirstName are copied from row 0 of the staff lookup. They keep
    ''' their defaults when the shop has no staff-entry mode.
    ''' </summary>
    Dim _orderStaffID As Integer
    Dim _orderStaffCode As String
    Dim _orderStaffFirstName As String

    ''' <summary>
    ''' Unscaled width. It is combined with the computed height and converted by
    ''' AdjustSizeByScreenResolution.
    ''' </summary>
    Const FORM_WIDTH As Integer = 336

    ''' <summary>
    ''' Heights of grbOrderStaff. The shorter height leaves no room for the hidden password row.
    ''' </summary>
    Const INSERTSTAFF_HEIGHT_ONLYSTAFFCODE As Integer = 64
    Const INSERTSTAFF_HEIGHT_STAFFCODEANDPASSWORD As Integer = 96

    ''' <summary>
    ''' Supplies the database utility and connection for the staff lookups.
    ''' </summary>
    Dim clsVariable As ClassGlobalVariable
    Public ReadOnly Property OrderStaffID() As Integer
        Get
            Return _orderStaffID
        End Get
    End Property
    Public ReadOnly Property OrderStaffCode() As String
        Get
            Return _orderStaffCode
        End Get
    End Property
    Public ReadOnly Property OrderStaffFirstName() As String
        Get
            Return _orderStaffFirstName
        End Get
    End Property
    Public ReadOnly Property BookNumber() As String
        Get
            Return _strBookNumber
        End Get
    End Property
    Public ReadOnly Property ClickCancel() As Boolean
        Get
            Return _clickCancel
        End Get
    End Property
    Public ReadOnly Property OrderNumber() As Integer
        Get
            Return _intOrderNumber
        End Get
    End Property
    ''' <summary>
    ''' Lays sections out top-down. currentLocaY starts at 8, and each visible section is placed at
    ''' it and then advances it by its own height. formHeight starts at a fixed 40 and grows by the
    ''' same heights. Example: code-only staff (64) with no order book puts the bottom panel at
    ''' 8+64=72 and makes the form 40+64 plus that panel's height.
    ''' </summary>
    Public Sub New(ByVal jobOrderVariable As ClassGlobalVariable)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        clsVariable = jobOrderVariable

        Dim formHeight As Single

        Dim currentLocaY As Single
        currentLocaY = 8
        formHeight = 40

        ' Any value other than the two staff modes hides the staff box and leaves currentLocaY
        ' unchanged, so the next section moves up to the top.
        Select Case POSShopProperty("InsertStaffWhenSubmitOrder")
            Case INSERTSTAFF_STAFFCODE
                grbOrderStaff.Height = INSERTSTAFF_HEIGHT_ONLYSTAFFCODE
                lblStaffPassword.Visible = False
                txtStaffPassword.Visible = False
                grbOrderStaff.Visible = True
                grbOrderStaff.Top = currentLocaY
                currentLocaY = currentLocaY + grbOrderStaff.Height
                formHeight = formHeight + grbOrderStaff.Height
            Case INSERTSTAFF_STAFFCODEPASSWORD
                grbOrderStaff.Height = INSERTSTAFF_HEIGHT_STAFFCODEANDPASSWORD
                lblStaffPassword.Visible = True
                txtStaffPassword.Visible = True
                grbOrderStaff.Visible = True
                grbOrderStaff.Top = currentLocaY
                currentLocaY = currentLocaY + grbOrderStaff.Height
                formHeight = formHeight + grbOrderStaff.Height
            Case Else
                grbOrderStaff.Visible = False
        End Select

        If POSComputerProperty("RecordInOrderBook") = 1 Then
            ' record the order book number/order number for printing in the reports
            grbOrderBookRecord.Visible = True
            grbOrderBookRecord.Top = currentLocaY
            currentLocaY = currentLocaY + grbOrderBookRecord.Height
            formHeight = formHeight + grbOrderBookRecord.Height
        Else
            grbOrderBookRecord.Visible = False
        End If

        ' Non-touch computers get the OK/Cancel panel and touch computers get the keypad. The
        ' container takes the height of whichever panel is shown, so the form grows by that one
        ' only.
        If POSComputerProperty("IsTouchScreen") = 0 Then
            ' force the user to not use the touch screen input but the normal keyboard is activated

            pnlSubmitOrderDetail.Height = pnlOkCancel.Height

            pnlNumberKeyPad.Visible = False
            pnlOkCancel.Visible = True
            pnlOkCancel.BringToFront()
        Else
            pnlSubmitOrderDetail.Height = pnlNumberKeyPad.Height
            pnlOkCancel.Visible = False
            pnlNumberKeyPad.Visible = True
            pnlNumberKeyPad.BringToFront()

        End If
        pnlSubmitOrderDetail.Top = currentLocaY
        formHeight = formHeight + pnlSubmitOrderDetail.Height

        ' All layout arithmetic above is in unscaled units and is converted here, so new sections
        ' must also be sized in base units before this call.
        Me.Size = clsAdjustFormAndControl.AdjustForm.AdjustSizeByScreenResolution(New Size(FORM_WIDTH, formHeight))

        AdjustForm.AdjustControlByScreenResolution(Me)

        AdjustForm.AdjustControlByScreenResolution(grbOrderStaff)
        AdjustForm.AdjustControlByScreenResolution(grbOrderBookRecord)
        AdjustForm.AdjustControlByScreenResolution(pnlSubmitOrderDetail)

        AdjustForm.AdjustControlByScreenResolution(pnlOkCancel)
        AdjustForm.AdjustControlByScreenResolution(pnlNumberKeyPad)
        SetTextInControl()

    End Sub

    ''' <summary>
    ''' The button is disabled while validation and lookups run, so repeated clicks cannot start a
    ''' second submit. It is re-enabled after each early exit from SubmitOrderDetail, leaving the
    ''' form usable for a retry.
    ''' </summary>
    Private Sub xcmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xcmdOk.Click
        xcmdOk.Enabled = False
        SubmitOrderDetail()
        xcmdOk.Enabled = True
    End Sub
    ''' <summary>
    ''' Checks staff first (when any staff mode is positive), then the order book (when
    ''' RecordInOrderBook is 1). Each failure shows a message, returns focus and txtTarget to the
    ''' offending box and exits with ClickCancel still True. Only when every check passes are the
    ''' results stored, the staff box unmasked, ClickCancel cleared and the form closed.
    ''' </summary>
    Private Sub SubmitOrderDetail()

        If POSShopProperty("InsertStaffWhenSubmitOrder") > 0 Then
            If Trim(txtStaffCode.Text) = "" Then
                POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(26, 10, "กรุณาใส่รหัสของพนักงานผู้สั่งก่อน"), POSLanguageFunction.GetLanguageText(26, 9, "ผิดพลาด"), MessageBoxIcon.Exclamation)
                txtStaffCode.Select()
                txtTarget = txtStaffCode
                Exit Sub
            Else
                Dim dt As DataTable
                Dim isLoginGrant As Boolean

                ' Code-only mode fetches the staff row directly. Code-and-password mode first goes
                ' through the login and permission checks. Any other positive value yields an
                ' empty table and so falls into the not-found message.
                Select Case POSShopProperty("InsertStaffWhenSubmitOrder")
                    Case INSERTSTAFF_STAFFCODE
                        ' only staff code
                        dt = POSMemberStaff.GetStaffDetail(clsVariable.POSDBUtil, clsVariable.POSConn, Trim(txtStaffCode.Text))
                    Case INSERTSTAFF_STAFFCODEPASSWORD
                        Dim pos As Integer
                        Dim staffcode As String
                        Dim pwd As String

                        ' The staff box also accepts a combined "code^password" entry. Example:
                        ' "1234^abc" gives pos 5, staff code "1234" and "abc" hashed as SHA1, and
                        ' txtStaffPassword is ignored. The password part is not trimmed.
                        pos = InStr(txtStaffCode.Text, "^")
                        If pos > 0 Then
                            staffcode = Trim(Mid(txtStaffCode.Text, 1, pos - 1))
                            pwd = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(Mid(txtStaffCode.Text, pos + 1), "SHA1")
                        Else
                            staffcode = Trim(txtStaffCode.Text)
                            pwd = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(txtStaffPassword.Text, "SHA1")
                        End If
                        ' An empty result means the code and hashed password matched nothing.
                        ' Otherwise each row carries a PermissionName, a StaffRoleID and the staff
                        ' fields used below.
                        dt = JobOrderSQL.IsLoginGrant(clsVariable.POSDBUtil, clsVariable.POSConn, staffcode, pwd)
                        isLoginGrant = False
                        ' Only rows with PermissionName "POS_System" are considered. The first
                        ' such row whose role may access the current shop grants login and stops
                        ' the loop. A POS_System row without shop access rejects immediately.
                        For i As Integer = 0 To dt.Rows.Count - 1

                            If dt.Rows(i)("PermissionName") = "POS_System" Then
                                ' login grant

                                If JobOrderSQL.IsStaffCanAccessThisShop(clsVariable.POSDBUtil, clsVariable.POSConn, dt.Rows(i)("StaffRoleID"), POSShopID()) = False Then
                                    POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(26, 11, "ล็อคอินถูกต้องแต่ท่านไม่มีสิทธิ์ในการเข้าร้านที่เลือกได้"), POSLanguageFunction.GetLanguageText(26, 9, "ผิดพลาด"), MessageBoxIcon.Exclamation)
                                    txtStaffCode.Select()
                                    txtTarget = txtStaffCode
                                    Exit Sub
                                Else
                                    isLoginGrant = True
                                    Exit For
                                End If
                            End If
                        Next i

                        ' Rows exist, so the credentials matched, but none carried POS_System. An
                        ' empty table skips this and falls through to the not-found message.
                        If isLoginGrant = False And dt.Rows.Count > 0 Then
                            POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(26, 12, "ล็อคอินถูกต้องแต่ไม่สามารถให้ท่านเข้าใช้โปรแกรมได้เพราะท่านไม่ได้รับสิทธิ์ให้ใช้ระบบ POS"), POSLanguageFunction.GetLanguageText(26, 9, "ผิดพลาด"), MessageBoxIcon.Exclamation)
                            txtStaffCode.Select()
                            txtTarget = txtStaffCode
                            Exit Sub
                        End If
                    Case Else
                        dt = New DataTable
                End Select


                ' In both modes the Activated check and the copied fields use row 0 only.
                If dt.Rows.Count = 0 Then
                    ' no staff has this staff code
                    POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(26, 13, "ไม่พบพนักงานที่ใช้รหัสนี้ กรุณาใส่รหัสพนักงานใหม่อีกครั้ง"), POSLanguageFunction.GetLanguageText(26, 9, "ผิดพลาด"), MessageBoxIcon.Exclamation)
                    txtStaffCode.Select()
                    txtTarget = txtStaffCode
                    Exit Sub
                ElseIf dt.Rows(0)("Activated") = 0 Then
                    ' inactived staff
                    POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(26, 14, "สถานะของพนักงานผู้นี้ไม่อยู่ในสถานะแอ็คทีฟ กรุณาใส่รหัสพนักงานใหม่อีกครั้ง"), POSLanguageFunction.GetLanguageText(26, 9, "ผิดพลาด"), MessageBoxIcon.Exclamation)
                    txtStaffCode.Select()
                    txtTarget = txtStaffCode
                    Exit Sub
                End If
                _orderStaffID = dt.Rows(0)("StaffID")
                _orderStaffCode = dt.Rows(0)("StaffCode")
                _orderStaffFirstName = dt.Rows(0)("StaffFirstName")

            End If
        End If

        If POSComputerProperty("RecordInOrderBook") = 1 Then
            ' Passes if either box has text. The number is converted only when IsNumeric accepts
            ' it, and CInt rounds to even: "12" gives 12, "2.5" gives 2, and "" gives 0.
            If Trim(txtBookNumber.Text) = "" And txtNumber.Text = "" Then
                POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(26, 15, "กรุณาใส่หมายเลขของรายการสั่งอาหาร"), POSLanguageFunction.GetLanguageText(26, 9, "ผิดพลาด"), MessageBoxIcon.Exclamation)
                txtBookNumber.Select()
                txtTarget = txtBookNumber
                Exit Sub
            Else
                _strBookNumber = txtBookNumber.Text
            End If

            If IsNumeric(txtNumber.Text) Then
                _intOrderNumber = CInt(txtNumber.Text)
            Else
                _intOrderNumber = 0
            End If
        End If

        ' Removes the masking that may have been set while a "^" entry was typed.
        txtStaffCode.PasswordChar = ""

        _clickCancel = False
        Me.Close()
    End Sub


    ''' <summary>
    ''' KeyPress fires before the key joins the text, so masking reacts to a "^" only from the next
    ''' key on, and is recomputed on every key. On Enter, code-only mode moves to the book number or
    ''' submits. Code-and-password mode moves to the password box unless the combined "^" form was
    ''' used, in which case the password box is skipped.
    ''' </summary>
    Private Sub txtStaffCode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtStaffCode.KeyPress
        Dim isPasswordMode As Boolean
        If InStr(txtStaffCode.Text, "^") > 0 Then
            'code and pwd format

            txtStaffCode.PasswordChar = "*"
            isPasswordMode = True
        Else
            'code only format

            txtStaffCode.PasswordChar = ""
            isPasswordMode = False
        End If
        Select Case e.KeyChar
            Case Chr(Keys.Enter)
                Select Case POSShopProperty("InsertStaffWhenSubmitOrder")
                    Case INSERTSTAFF_STAFFCODE
                        ' only staff code
                        If POSComputerProperty("RecordInOrderBook") = 1 Then
                            ' user can input book number

                            txtBookNumber.Select()
                            txtTarget = txtBookNumber
                        Else
                            ' submit the result

                            SubmitOrderDetail()
                        End If
                    ' txtStaffPassword is selected before branching, so in combined mode focus
                    ' passes through it and then moves on to the book number, or submit runs.
                    Case INSERTSTAFF_STAFFCODEPASSWORD
                        ' staff code and pwd
                        txtStaffPassword.Select()
                        If isPasswordMode = False Then
                            'only code staff

                            txtTarget = txtStaffPassword
                        Else
                            'if user can input password in txtStaffCode

                            If POSComputerProperty("RecordInOrderBook") = 1 Then
                                ' user can input book number

                                txtBookNumber.Select()
                                txtTarget = txtBookNumber
                            Else
                                ' submit the result

                                SubmitOrderDetail()
                            End If
                        End If

                End Select

        End Select
    End Sub

    ''' <summary>
    ''' Enter here finishes staff entry and moves on to the book number, or submits when there is no
    ''' order book.
    ''' </summary>
    Private Sub txtStaffPassword_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtStaffPassword.KeyPress
        Select Case e.KeyChar
            Case Chr(Keys.Enter)
                If POSComputerProperty("RecordInOrderBook") = 1 Then
                    ' user can input book number
                    txtBookNumber.Select()
                    txtTarget = txtBookNumber

                Else
                    ' submit the result
                    SubmitOrderDetail()
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Only digits, Backspace and Enter reach the box, and any other key is swallowed by setting
    ''' Handled. Enter submits directly.
    ''' </summary>
    Private Sub txtNumber_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumber.KeyPress
        Select Case e.KeyChar
            Case Chr(Keys.Enter)
                SubmitOrderDetail()
            Case "0" To "9"
            Case Chr(Keys.Back)
            Case Else
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Enter moves on to the order number. The book number itself accepts any character.
    ''' </summary>
    Private Sub txtBookNumber_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBookNumber.KeyPress

        If e.KeyChar = Chr(Keys.Enter) Then

            txtNumber.Select()
            txtTarget = txtNumber
        End If
    End Sub

    ''' <summary>
    ''' Shared by the keyboard and keypad cancel buttons. It closes without validation, leaving the
    ''' properties as they were.
    ''' </summary>
    Private Sub xcmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdCancel.Click, xcmdKeyPadCancel.Click
        _clickCancel = True
        Me.Close()

    End Sub

    ''' <summary>
    ''' Keeps txtTarget on whichever order-book box gains focus, including by mouse or Tab, so
    ''' keypad input lands where the user is.
    ''' </summary>
    Private Sub txtOrderBookNumber_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNumber.Enter, txtBookNumber.Enter
        txtTarget = sender
    End Sub

    ''' <summary>
    ''' The box the keypad writes into and navigates from. It is reassigned by every focus move in
    ''' this form and by the Enter events. It is Nothing when neither staff entry nor the order book
    ''' is enabled.
    ''' </summary>
    Dim txtTarget As TextBox

    ''' <summary>
    ''' Captions come from GetLanguageText section 26. The keypad OK and Cancel reuse entries 6 and
    ''' 7, the same ones as the keyboard buttons.
    ''' </summary>
    Private Sub SetTextInControl()

        lblNumber.Text = POSLanguageFunction.GetLanguageText(26, 1, "เลขที่รายการ")
        lblBookNumber.Text = POSLanguageFunction.GetLanguageText(26, 2, "เลขที่เล่ม")
        lblNothing.Text = "/"
        lblNothing2.Text = "/"
        lblStaffCode.Text = POSLanguageFunction.GetLanguageText(26, 3, "รหัสพนักงาน")
        grbOrderStaff.Text = POSLanguageFunction.GetLanguageText(26, 4, "พนักงานผู้สั่ง")
        grbOrderBookRecord.Text = POSLanguageFunction.GetLanguageText(26, 5, "กรุณาใส่หมายเลขของรายการ")

        xcmdOk.Text = POSLanguageFunction.GetLanguageText(26, 6, "ตกลง")
        xcmdCancel.Text = POSLanguageFunction.GetLanguageText(26, 7, "ยกเลิก")

        xcmdZero.Text = "0"
        xcmdOne.Text = "1"
        xcmdTwo.Text = "2"
        xcmdThree.Text = "3"
        xcmdFour.Text = "4"
        xcmdFive.Text = "5"
        xcmdSix.Text = "6"
        xcmdSeven.Text = "7"
        xcmdEight.Text = "8"
        xcmdNine.Text = "9"
        xcmdPoint.Text = "."

        xcmdKeyPadBack.Text = "<<"
        xcmdKeyPadClear.Text = "C"
        xcmdKeyPadOK.Text = POSLanguageFunction.GetLanguageText(26, 6, "Ok")
        xcmdKeyPadCancel.Text = POSLanguageFunction.GetLanguageText(26, 7, "ยกเลิก")

        Me.Text = POSLanguageFunction.GetLanguageText(26, 8, "รายละเอียดของรายการที่สั่ง")

    End Sub

    ''' <summary>
    ''' Assigning SelectedText replaces any selected text, or inserts at the caret when nothing is
    ''' selected, so a highlighted digit is overwritten rather than appended to.
    ''' </summary>
    Private Sub InsertKeyPadTextIntoTextBox(ByVal txtTarget As TextBox, ByVal value As String)
        txtTarget.SelectedText = value

    End Sub
    ''' <summary>
    ''' Each digit button inserts its single character into the current target box.
    ''' </summary>
    Private Sub xcmdOne_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdOne.Click
        InsertKeyPadTextIntoTextBox(txtTarget, "1")

    End Sub

    Private Sub xcmdTwo_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdTwo.Click
        InsertKeyPadTextIntoTextBox(txtTarget, "2")

    End Sub

    Private Sub xcmdThree_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdThree.Click
        InsertKeyPadTextIntoTextBox(txtTarget, "3")

    End Sub

    Private Sub xcmdFour_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdFour.Click
        InsertKeyPadTextIntoTextBox(txtTarget, "4")

    End Sub

    Private Sub xcmdFive_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdFive.Click
        InsertKeyPadTextIntoTextBox(txtTarget, "5")
    End Sub

    Private Sub xcmdSix_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdSix.Click
        InsertKeyPadTextIntoTextBox(txtTarget, "6")

    End Sub

    Private Sub xcmdSeven_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdSeven.Click
        InsertKeyPadTextIntoTextBox(txtTarget, "7")

    End Sub

    Private Sub xcmdEight_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdEight.Click
        InsertKeyPadTextIntoTextBox(txtTarget, "8")
    End Sub

    Private Sub xcmdNine_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdNine.Click
        InsertKeyPadTextIntoTextBox(txtTarget, "9")

    End Sub

    Private Sub xcmdZero_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdZero.Click
        InsertKeyPadTextIntoTextBox(txtTarget, "0")
    End Sub

    ''' <summary>
    ''' Keypad input does not pass through the KeyPress filter of txtNumber, so a point can reach
    ''' it. SubmitOrderDetail then rounds such a value through CInt.
    ''' </summary>
    Private Sub xcmdPoint_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdPoint.Click
        InsertKeyPadTextIntoTextBox(txtTarget, ".")

    End Sub

    ''' <summary>
    ''' Empties the whole target box in one step.
    ''' </summary>
    Private Sub xcmdKeyPadClear_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdKeyPadClear.Click
        txtTarget.Text = ""

    End Sub

    ''' <summary>
    ''' Deletes the last character. Pressed on an already empty box, it moves back one field
    ''' instead: number to book number, book number to password or staff code depending on mode,
    ''' password to staff code. Example: "123" becomes "12", and an empty txtNumber selects
    ''' txtBookNumber.
    ''' </summary>
    Private Sub xcmdKeyPadBack_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdKeyPadBack.Click

        If txtTarget.Text <> "" Then
            txtTarget.Text = Mid(txtTarget.Text, 1, Len(txtTarget.Text) - 1)

        ElseIf txtTarget.Text = "" Then
            If txtTarget Is txtNumber Then
                txtBookNumber.Select()
                txtTarget = txtBookNumber
            ElseIf txtTarget Is txtBookNumber Then
                Select Case POSShopProperty("InsertStaffWhenSubmitOrder")
                    Case INSERTSTAFF_STAFFCODE
                        txtStaffCode.Select()
                        txtTarget = txtStaffCode
                    Case INSERTSTAFF_STAFFCODEPASSWORD
                        txtStaffPassword.Select()
                        txtTarget = txtStaffPassword
                End Select
            ElseIf txtTarget Is txtStaffPassword Then
                txtStaffCode.Select()
                txtTarget = txtStaffCode
            End If

        End If

    End Sub

    ''' <summary>
    ''' Keypad counterpart to Enter, routed by the current target. Staff code goes to the password
    ''' in code-and-password mode, otherwise to the book number or submit. Password goes to the book
    ''' number or submit, and book number goes to number. Number submits with the button disabled
    ''' during the call. A combined "^" entry still goes to the password box here.
    ''' </summary>
    Private Sub xcmdKeyPadOK_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdKeyPadOK.Click
        If txtTarget Is txtStaffCode Then
            Select Case POSShopProperty("InsertStaffWhenSubmitOrder")
                Case INSERTSTAFF_STAFFCODEPASSWORD

                    ' staff code and pwd
                    txtStaffPassword.Select()
                    txtTarget = txtStaffPassword
                Case Else
                    If POSComputerProperty("RecordInOrderBook") = 1 Then
                        ' user can input book number
                        txtBookNumber.Select()
                        txtTarget = txtBookNumber
                    Else
                        ' submit the result
                        SubmitOrderDetail()
                    End If
            End Select
        ElseIf txtTarget Is txtStaffPassword Then
            If POSComputerProperty("RecordInOrderBook") = 1 Then
                ' user can input book number
                txtBookNumber.Select()
                txtTarget = txtBookNumber
            Else
                ' submit the result
                SubmitOrderDetail()
            End If
        ElseIf txtTarget Is txtBookNumber Then
            txtNumber.Select()
            txtTarget = txtNumber
        ElseIf txtTarget Is txtNumber Then
            xcmdKeyPadOK.Enabled = False
            SubmitOrderDetail()
            xcmdKeyPadOK.Enabled = True

        End If
    End Sub

    ''' <summary>
    ''' Runs after the constructor. Setting _clickCancel to True makes the window's close box count
    ''' as a cancel. Initial focus goes to the first enabled input: staff code when any staff mode
    ''' is positive, else the book number, else none.
    ''' </summary>
    Private Sub frmInsertSubmitOrderDetail_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' this is used to set for click cancel button or exit the form

        _clickCancel = True
        If POSShopProperty("InsertStaffWhenSubmitOrder") > 0 Then
            txtTarget = txtStaffCode
            txtStaffCode.Select()
        ElseIf POSComputerProperty("RecordInOrderBook") = 1 Then
            txtTarget = txtBookNumber
            txtBookNumber.Select()
        Else
            txtTarget = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Covers all four input boxes, so the staff boxes also become keypad targets when focused by
    ''' mouse or Tab.
    ''' </summary>
    Private Sub txtData_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStaffCode.Enter, txtStaffPassword.Enter, txtNumber.Enter, txtBookNumber.Enter
        txtTarget = sender
    End Sub
End Class
