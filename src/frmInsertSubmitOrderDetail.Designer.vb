Partial Class frmInsertSubmitOrderDetail
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents txtNumber As System.Windows.Forms.TextBox
    Friend WithEvents txtBookNumber As System.Windows.Forms.TextBox
    Friend WithEvents lblBookNumber As System.Windows.Forms.Label
    Friend WithEvents lblNothing As System.Windows.Forms.Label
    Friend WithEvents lblNothing2 As System.Windows.Forms.Label
    Friend WithEvents xcmdOk As MyXPButton.MyXPButton
    Friend WithEvents xcmdCancel As MyXPButton.MyXPButton
    Friend WithEvents lblNumber As System.Windows.Forms.Label
    Friend WithEvents pnlNumberKeyPad As System.Windows.Forms.Panel
    Friend WithEvents xcmdNine As MyXPButton.MyXPButton
    Friend WithEvents xcmdEight As MyXPButton.MyXPButton
    Friend WithEvents xcmdKeyPadBack As MyXPButton.MyXPButton
    Friend WithEvents xcmdThree As MyXPButton.MyXPButton
    Friend WithEvents xcmdSix As MyXPButton.MyXPButton
    Friend WithEvents xcmdFive As MyXPButton.MyXPButton
    Friend WithEvents xcmdTwo As MyXPButton.MyXPButton
    Friend WithEvents xcmdKeyPadClear As MyXPButton.MyXPButton
    Friend WithEvents xcmdFour As MyXPButton.MyXPButton
    Friend WithEvents xcmdSeven As MyXPButton.MyXPButton
    Friend WithEvents xcmdOne As MyXPButton.MyXPButton
    Friend WithEvents xcmdZero As MyXPButton.MyXPButton
    Friend WithEvents xcmdKeyPadOK As MyXPButton.MyXPButton
    Friend WithEvents xcmdPoint As MyXPButton.MyXPButton
    Friend WithEvents xcmdKeyPadCancel As MyXPButton.MyXPButton
    Friend WithEvents grbOrderStaff As System.Windows.Forms.GroupBox
    Friend WithEvents grbOrderBookRecord As System.Windows.Forms.GroupBox
    Friend WithEvents pnlSubmitOrderDetail As System.Windows.Forms.Panel
    Friend WithEvents pnlOkCancel As System.Windows.Forms.Panel
    Friend WithEvents txtStaffCode As System.Windows.Forms.TextBox
    Friend WithEvents lblStaffCode As System.Windows.Forms.Label
    Friend WithEvents txtStaffPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblStaffPassword As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtNumber = New System.Windows.Forms.TextBox
        Me.txtBookNumber = New System.Windows.Forms.TextBox
        Me.lblNumber = New System.Windows.Forms.Label
        Me.lblBookNumber = New System.Windows.Forms.Label
        Me.lblNothing = New System.Windows.Forms.Label
        Me.lblNothing2 = New System.Windows.Forms.Label
        Me.xcmdOk = New MyXPButton.MyXPButton
        Me.xcmdCancel = New MyXPButton.MyXPButton
        Me.pnlNumberKeyPad = New System.Windows.Forms.Panel
        Me.xcmdKeyPadCancel = New MyXPButton.MyXPButton
        Me.xcmdNine = New MyXPButton.MyXPButton
        Me.xcmdEight = New MyXPButton.MyXPButton
        Me.xcmdKeyPadBack = New MyXPButton.MyXPButton
        Me.xcmdThree = New MyXPButton.MyXPButton
        Me.xcmdSix = New MyXPButton.MyXPButton
        Me.xcmdFive = New MyXPButton.MyXPButton
        Me.xcmdTwo = New MyXPButton.MyXPButton
        Me.xcmdKeyPadClear = New MyXPButton.MyXPButton
        Me.xcmdFour = New MyXPButton.MyXPButton
        Me.xcmdSeven = New MyXPButton.MyXPButton
        Me.xcmdOne = New MyXPButton.MyXPButton
        Me.xcmdZero = New MyXPButton.MyXPButton
        Me.xcmdKeyPadOK = New MyXPButton.MyXPButton
        Me.xcmdPoint = New MyXPButton.MyXPButton
        Me.txtStaffCode = New System.Windows.Forms.TextBox
        Me.lblStaffCode = New System.Windows.Forms.Label
        Me.grbOrderStaff = New System.Windows.Forms.GroupBox
        Me.txtStaffPassword = New System.Windows.Forms.TextBox
        Me.lblStaffPassword = New System.Windows.Forms.Label
        Me.grbOrderBookRecord = New System.Windows.Forms.GroupBox
        Me.pnlSubmitOrderDetail = New System.Windows.Forms.Panel
        Me.pnlOkCancel = New System.Windows.Forms.Panel
        Me.pnlNumberKeyPad.SuspendLayout()
        Me.grbOrderStaff.SuspendLayout()
        Me.grbOrderBookRecord.SuspendLayout()
        Me.pnlSubmitOrderDetail.SuspendLayout()
        Me.pnlOkCancel.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtNumber
        '
        Me.txtNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtNumber.Location = New System.Drawing.Point(168, 48)
        Me.txtNumber.MaxLength = 7
        Me.txtNumber.Name = "txtNumber"
        Me.txtNumber.Size = New System.Drawing.Size(128, 26)
        Me.txtNumber.TabIndex = 1
        '
        'txtBookNumber
        '
        Me.txtBookNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtBookNumber.Location = New System.Drawing.Point(16, 48)
        Me.txtBookNumber.Name = "txtBookNumber"
        Me.txtBookNumber.Size = New System.Drawing.Size(128, 26)
        Me.txtBookNumber.TabIndex = 0
        '
        'lblNumber
        '
        Me.lblNumber.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNumber.Location = New System.Drawing.Point(168, 24)
        Me.lblNumber.Name = "lblNumber"
        Me.lblNumber.Size = New System.Drawing.Size(128, 24)
        Me.lblNumber.TabIndex = 13
        Me.lblNumber.Text = "เลขที่รายการ"
        '
        'lblBookNumber
        '
        Me.lblBookNumber.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBookNumber.Location = New System.Drawing.Point(16, 24)
        Me.lblBookNumber.Name = "lblBookNumber"
        Me.lblBookNumber.Size = New System.Drawing.Size(64, 24)
        Me.lblBookNumber.TabIndex = 14
        Me.lblBookNumber.Text = "เลขที่เล่ม"
        '
        'lblNothing
        '
        Me.lblNothing.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNothing.Location = New System.Drawing.Point(152, 48)
        Me.lblNothing.Name = "lblNothing"
        Me.lblNothing.Size = New System.Drawing.Size(16, 24)
        Me.lblNothing.TabIndex = 15
        Me.lblNothing.Text = "/"
        '
        'lblNothing2
        '
        Me.lblNothing2.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNothing2.Location = New System.Drawing.Point(152, 24)
        Me.lblNothing2.Name = "lblNothing2"
        Me.lblNothing2.Size = New System.Drawing.Size(12, 24)
        Me.lblNothing2.TabIndex = 16
        Me.lblNothing2.Text = "/"
        '
        'xcmdOk
        '
        Me.xcmdOk.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdOk.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdOk.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdOk.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdOk.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdOk.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdOk.ForeColor = System.Drawing.Color.Navy
        Me.xcmdOk.Location = New System.Drawing.Point(8, 8)
        Me.xcmdOk.Name = "xcmdOk"
        Me.xcmdOk.Size = New System.Drawing.Size(101, 41)
        Me.xcmdOk.TabIndex = 0
        Me.xcmdOk.Text = "ตกลง"
        '
        'xcmdCancel
        '
        Me.xcmdCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdCancel.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdCancel.ForeColor = System.Drawing.Color.Navy
        Me.xcmdCancel.Location = New System.Drawing.Point(152, 8)
        Me.xcmdCancel.Name = "xcmdCancel"
        Me.xcmdCancel.Size = New System.Drawing.Size(101, 41)
        Me.xcmdCancel.TabIndex = 1
        Me.xcmdCancel.Text = "ยกเลิก"
        '
        'pnlNumberKeyPad
        '
        Me.pnlNumberKeyPad.BackColor = System.Drawing.Color.Lavender
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdKeyPadCancel)
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdNine)
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdEight)
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdKeyPadBack)
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdThree)
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdSix)
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdFive)
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdTwo)
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdKeyPadClear)
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdFour)
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdSeven)
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdOne)
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdZero)
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdKeyPadOK)
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdPoint)
        Me.pnlNumberKeyPad.Location = New System.Drawing.Point(0, 0)
        Me.pnlNumberKeyPad.Name = "pnlNumberKeyPad"
        Me.pnlNumberKeyPad.Size = New System.Drawing.Size(264, 264)
        Me.pnlNumberKeyPad.TabIndex = 1
        Me.pnlNumberKeyPad.Visible = False
        '
        'xcmdKeyPadCancel
        '
        Me.xcmdKeyPadCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdKeyPadCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdKeyPadCancel.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdKeyPadCancel.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdKeyPadCancel.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdKeyPadCancel.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdKeyPadCancel.ForeColor = System.Drawing.Color.Navy
        Me.xcmdKeyPadCancel.Location = New System.Drawing.Point(200, 8)
        Me.xcmdKeyPadCancel.Name = "xcmdKeyPadCancel"
        Me.xcmdKeyPadCancel.Size = New System.Drawing.Size(56, 56)
        Me.xcmdKeyPadCancel.TabIndex = 70
        Me.xcmdKeyPadCancel.Text = "ยกเลิก"
        '
        'xcmdNine
        '
        Me.xcmdNine.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdNine.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdNine.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdNine.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdNine.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdNine.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdNine.ForeColor = System.Drawing.Color.Navy
        Me.xcmdNine.Location = New System.Drawing.Point(136, 8)
        Me.xcmdNine.Name = "xcmdNine"
        Me.xcmdNine.Size = New System.Drawing.Size(56, 56)
        Me.xcmdNine.TabIndex = 9
        Me.xcmdNine.Text = "9"
        '
        'xcmdEight
        '
        Me.xcmdEight.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdEight.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdEight.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdEight.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdEight.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdEight.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdEight.ForeColor = System.Drawing.Color.Navy
        Me.xcmdEight.Location = New System.Drawing.Point(72, 8)
        Me.xcmdEight.Name = "xcmdEight"
        Me.xcmdEight.Size = New System.Drawing.Size(56, 56)
        Me.xcmdEight.TabIndex = 8
        Me.xcmdEight.Text = "8"
        '
        'xcmdKeyPadBack
        '
        Me.xcmdKeyPadBack.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdKeyPadBack.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdKeyPadBack.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdKeyPadBack.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdKeyPadBack.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdKeyPadBack.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdKeyPadBack.ForeColor = System.Drawing.Color.Navy
        Me.xcmdKeyPadBack.Location = New System.Drawing.Point(200, 136)
        Me.xcmdKeyPadBack.Name = "xcmdKeyPadBack"
        Me.xcmdKeyPadBack.Size = New System.Drawing.Size(56, 56)
        Me.xcmdKeyPadBack.TabIndex = 12
        Me.xcmdKeyPadBack.Text = "<<"
        '
        'xcmdThree
        '
        Me.xcmdThree.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdThree.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdThree.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdThree.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdThree.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdThree.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdThree.ForeColor = System.Drawing.Color.Navy
        Me.xcmdThree.Location = New System.Drawing.Point(136, 136)
        Me.xcmdThree.Name = "xcmdThree"
        Me.xcmdThree.Size = New System.Drawing.Size(56, 56)
        Me.xcmdThree.TabIndex = 3
        Me.xcmdThree.Text = "3"
        '
        'xcmdSix
        '
        Me.xcmdSix.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdSix.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdSix.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdSix.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdSix.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdSix.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdSix.ForeColor = System.Drawing.Color.Navy
        Me.xcmdSix.Location = New System.Drawing.Point(136, 72)
        Me.xcmdSix.Name = "xcmdSix"
        Me.xcmdSix.Size = New System.Drawing.Size(56, 56)
        Me.xcmdSix.TabIndex = 6
        Me.xcmdSix.Text = "6"
        '
        'xcmdFive
        '
        Me.xcmdFive.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdFive.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdFive.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdFive.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdFive.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdFive.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdFive.ForeColor = System.Drawing.Color.Navy
        Me.xcmdFive.Location = New System.Drawing.Point(72, 72)
        Me.xcmdFive.Name = "xcmdFive"
        Me.xcmdFive.Size = New System.Drawing.Size(56, 56)
        Me.xcmdFive.TabIndex = 5
        Me.xcmdFive.Text = "5"
        '
        'xcmdTwo
        '
        Me.xcmdTwo.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdTwo.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdTwo.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdTwo.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdTwo.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdTwo.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdTwo.ForeColor = System.Drawing.Color.Navy
        Me.xcmdTwo.Location = New System.Drawing.Point(72, 136)
        Me.xcmdTwo.Name = "xcmdTwo"
        Me.xcmdTwo.Size = New System.Drawing.Size(56, 56)
        Me.xcmdTwo.TabIndex = 2
        Me.xcmdTwo.Text = "2"
        '
        'xcmdKeyPadClear
        '
        Me.xcmdKeyPadClear.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdKeyPadClear.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdKeyPadClear.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdKeyPadClear.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdKeyPadClear.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdKeyPadClear.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdKeyPadClear.ForeColor = System.Drawing.Color.Navy
        Me.xcmdKeyPadClear.Location = New System.Drawing.Point(200, 72)
        Me.xcmdKeyPadClear.Name = "xcmdKeyPadClear"
        Me.xcmdKeyPadClear.Size = New System.Drawing.Size(56, 56)
        Me.xcmdKeyPadClear.TabIndex = 13
        Me.xcmdKeyPadClear.Text = "C"
        '
        'xcmdFour
        '
        Me.xcmdFour.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdFour.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdFour.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdFour.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdFour.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdFour.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdFour.ForeColor = System.Drawing.Color.Navy
        Me.xcmdFour.Location = New System.Drawing.Point(8, 72)
        Me.xcmdFour.Name = "xcmdFour"
        Me.xcmdFour.Size = New System.Drawing.Size(56, 56)
        Me.xcmdFour.TabIndex = 4
        Me.xcmdFour.Text = "4"
        '
        'xcmdSeven
        '
        Me.xcmdSeven.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdSeven.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdSeven.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdSeven.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdSeven.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdSeven.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdSeven.ForeColor = System.Drawing.Color.Navy
        Me.xcmdSeven.Location = New System.Drawing.Point(8, 8)
        Me.xcmdSeven.Name = "xcmdSeven"
        Me.xcmdSeven.Size = New System.Drawing.Size(56, 56)
        Me.xcmdSeven.TabIndex = 7
        Me.xcmdSeven.Text = "7"
        '
        'xcmdOne
        '
        Me.xcmdOne.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdOne.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdOne.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdOne.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdOne.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdOne.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdOne.ForeColor = System.Drawing.Color.Navy
        Me.xcmdOne.Location = New System.Drawing.Point(8, 136)
        Me.xcmdOne.Name = "xcmdOne"
        Me.xcmdOne.Size = New System.Drawing.Size(56, 56)
        Me.xcmdOne.TabIndex = 1
        Me.xcmdOne.Text = "1"
        '
        'xcmdZero
        '
        Me.xcmdZero.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdZero.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdZero.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdZero.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdZero.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdZero.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdZero.ForeColor = System.Drawing.Color.Navy
        Me.xcmdZero.Location = New System.Drawing.Point(8, 200)
        Me.xcmdZero.Name = "xcmdZero"
        Me.xcmdZero.Size = New System.Drawing.Size(56, 56)
        Me.xcmdZero.TabIndex = 0
        Me.xcmdZero.Text = "0"
        '
        'xcmdKeyPadOK
        '
        Me.xcmdKeyPadOK.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdKeyPadOK.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdKeyPadOK.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdKeyPadOK.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdKeyPadOK.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdKeyPadOK.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdKeyPadOK.ForeColor = System.Drawing.Color.Navy
        Me.xcmdKeyPadOK.Location = New System.Drawing.Point(136, 200)
        Me.xcmdKeyPadOK.Name = "xcmdKeyPadOK"
        Me.xcmdKeyPadOK.Size = New System.Drawing.Size(120, 56)
        Me.xcmdKeyPadOK.TabIndex = 11
        Me.xcmdKeyPadOK.Text = "Ok"
        '
        'xcmdPoint
        '
        Me.xcmdPoint.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdPoint.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdPoint.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdPoint.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdPoint.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdPoint.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdPoint.ForeColor = System.Drawing.Color.Navy
        Me.xcmdPoint.Location = New System.Drawing.Point(72, 200)
        Me.xcmdPoint.Name = "xcmdPoint"
        Me.xcmdPoint.Size = New System.Drawing.Size(56, 56)
        Me.xcmdPoint.TabIndex = 10
        Me.xcmdPoint.Text = "."
        '
        'txtStaffCode
        '
        Me.txtStaffCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtStaffCode.Location = New System.Drawing.Point(128, 24)
        Me.txtStaffCode.Name = "txtStaffCode"
        Me.txtStaffCode.Size = New System.Drawing.Size(167, 26)
        Me.txtStaffCode.TabIndex = 0
        '
        'lblStaffCode
        '
        Me.lblStaffCode.BackColor = System.Drawing.Color.Transparent
        Me.lblStaffCode.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStaffCode.Location = New System.Drawing.Point(16, 24)
        Me.lblStaffCode.Name = "lblStaffCode"
        Me.lblStaffCode.Size = New System.Drawing.Size(112, 24)
        Me.lblStaffCode.TabIndex = 19
        Me.lblStaffCode.Text = "รหัสพนักงาน"
        '
        'grbOrderStaff
        '
        Me.grbOrderStaff.Controls.Add(Me.txtStaffPassword)
        Me.grbOrderStaff.Controls.Add(Me.lblStaffPassword)
        Me.grbOrderStaff.Controls.Add(Me.txtStaffCode)
        Me.grbOrderStaff.Controls.Add(Me.lblStaffCode)
        Me.grbOrderStaff.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.grbOrderStaff.ForeColor = System.Drawing.Color.Navy
        Me.grbOrderStaff.Location = New System.Drawing.Point(8, 8)
        Me.grbOrderStaff.Name = "grbOrderStaff"
        Me.grbOrderStaff.Size = New System.Drawing.Size(312, 96)
        Me.grbOrderStaff.TabIndex = 0
        Me.grbOrderStaff.TabStop = False
        Me.grbOrderStaff.Text = "พนักงานผู้สั่ง"
        '
        'txtStaffPassword
        '
        Me.txtStaffPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtStaffPassword.Location = New System.Drawing.Point(128, 56)
        Me.txtStaffPassword.Name = "txtStaffPassword"
        Me.txtStaffPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtStaffPassword.Size = New System.Drawing.Size(167, 26)
        Me.txtStaffPassword.TabIndex = 20
        '
        'lblStaffPassword
        '
        Me.lblStaffPassword.BackColor = System.Drawing.Color.Transparent
        Me.lblStaffPassword.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStaffPassword.Location = New System.Drawing.Point(16, 56)
        Me.lblStaffPassword.Name = "lblStaffPassword"
        Me.lblStaffPassword.Size = New System.Drawing.Size(112, 24)
        Me.lblStaffPassword.TabIndex = 21
        Me.lblStaffPassword.Text = "Password"
        '
        'grbOrderBookRecord
        '
        Me.grbOrderBookRecord.Controls.Add(Me.txtBookNumber)
        Me.grbOrderBookRecord.Controls.Add(Me.lblNumber)
        Me.grbOrderBookRecord.Controls.Add(Me.lblBookNumber)
        Me.grbOrderBookRecord.Controls.Add(Me.lblNothing)
        Me.grbOrderBookRecord.Controls.Add(Me.txtNumber)
        Me.grbOrderBookRecord.Controls.Add(Me.lblNothing2)
        Me.grbOrderBookRecord.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.grbOrderBookRecord.ForeColor = System.Drawing.Color.Navy
        Me.grbOrderBookRecord.Location = New System.Drawing.Point(8, 104)
        Me.grbOrderBookRecord.Name = "grbOrderBookRecord"
        Me.grbOrderBookRecord.Size = New System.Drawing.Size(312, 88)
        Me.grbOrderBookRecord.TabIndex = 1
        Me.grbOrderBookRecord.TabStop = False
        Me.grbOrderBookRecord.Text = "กรุณาใส่หมายเลขของรายการ"
        '
        'pnlSubmitOrderDetail
        '
        Me.pnlSubmitOrderDetail.Controls.Add(Me.pnlNumberKeyPad)
        Me.pnlSubmitOrderDetail.Controls.Add(Me.pnlOkCancel)
        Me.pnlSubmitOrderDetail.Location = New System.Drawing.Point(29, 192)
        Me.pnlSubmitOrderDetail.Name = "pnlSubmitOrderDetail"
        Me.pnlSubmitOrderDetail.Size = New System.Drawing.Size(272, 272)
        Me.pnlSubmitOrderDetail.TabIndex = 2
        '
        'pnlOkCancel
        '
        Me.pnlOkCancel.Controls.Add(Me.xcmdOk)
        Me.pnlOkCancel.Controls.Add(Me.xcmdCancel)
        Me.pnlOkCancel.Location = New System.Drawing.Point(0, 0)
        Me.pnlOkCancel.Name = "pnlOkCancel"
        Me.pnlOkCancel.Size = New System.Drawing.Size(264, 64)
        Me.pnlOkCancel.TabIndex = 0
        '
        'frmInsertSubmitOrderDetail
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(330, 472)
        Me.Controls.Add(Me.grbOrderBookRecord)
        Me.Controls.Add(Me.grbOrderStaff)
        Me.Controls.Add(Me.pnlSubmitOrderDetail)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInsertSubmitOrderDetail"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "รายละเอียดของการสั่งรายการ"
        Me.pnlNumberKeyPad.ResumeLayout(False)
        Me.grbOrderStaff.ResumeLayout(False)
        Me.grbOrderStaff.PerformLayout()
        Me.grbOrderBookRecord.ResumeLayout(False)
        Me.grbOrderBookRecord.PerformLayout()
        Me.pnlSubmitOrderDetail.ResumeLayout(False)
        Me.pnlOkCancel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
