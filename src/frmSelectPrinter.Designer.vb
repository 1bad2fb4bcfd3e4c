<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectPrinter
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdPrinterName7 As System.Windows.Forms.Button
    Friend WithEvents cmdPrinterName3 As System.Windows.Forms.Button
    Friend WithEvents cmdPrinterName6 As System.Windows.Forms.Button
    Friend WithEvents cmdPrinterName2 As System.Windows.Forms.Button
    Friend WithEvents cmdPrinterName1 As System.Windows.Forms.Button
    Friend WithEvents cmdPrinterName5 As System.Windows.Forms.Button
    Friend WithEvents cmdPrinterName8 As System.Windows.Forms.Button
    Friend WithEvents cmdPrinterName4 As System.Windows.Forms.Button
    Friend WithEvents cmdPrinterName12 As System.Windows.Forms.Button
    Friend WithEvents cmdPrinterName11 As System.Windows.Forms.Button
    Friend WithEvents cmdPrinterName10 As System.Windows.Forms.Button
    Friend WithEvents cmdPrinterName9 As System.Windows.Forms.Button
    Friend WithEvents cmdNextPrinterName As System.Windows.Forms.Button
    Friend WithEvents cmdPreviousPrinterName As System.Windows.Forms.Button
    Friend WithEvents pnlPrinterName As System.Windows.Forms.Panel
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents chdNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdProductName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdAmount As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwProductToPrint As System.Windows.Forms.ListView
    Friend WithEvents lblProductForThisPrinter As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlPrinterName = New System.Windows.Forms.Panel
        Me.cmdPrinterName11 = New System.Windows.Forms.Button
        Me.cmdPrinterName10 = New System.Windows.Forms.Button
        Me.cmdPrinterName8 = New System.Windows.Forms.Button
        Me.cmdPrinterName4 = New System.Windows.Forms.Button
        Me.cmdPrinterName7 = New System.Windows.Forms.Button
        Me.cmdPrinterName3 = New System.Windows.Forms.Button
        Me.cmdPrinterName6 = New System.Windows.Forms.Button
        Me.cmdPrinterName2 = New System.Windows.Forms.Button
        Me.cmdPrinterName1 = New System.Windows.Forms.Button
        Me.cmdPrinterName5 = New System.Windows.Forms.Button
        Me.cmdNextPrinterName = New System.Windows.Forms.Button
        Me.cmdPreviousPrinterName = New System.Windows.Forms.Button
        Me.cmdPrinterName9 = New System.Windows.Forms.Button
        Me.cmdPrinterName12 = New System.Windows.Forms.Button
        Me.lblHeader = New System.Windows.Forms.Label
        Me.lvwProductToPrint = New System.Windows.Forms.ListView
        Me.chdNo = New System.Windows.Forms.ColumnHeader
        Me.chdProductName = New System.Windows.Forms.ColumnHeader
        Me.chdAmount = New System.Windows.Forms.ColumnHeader
        Me.lblProductForThisPrinter = New System.Windows.Forms.Label
        Me.pnlPrinterName.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlPrinterName
        '
        Me.pnlPrinterName.Controls.Add(Me.cmdPrinterName11)
        Me.pnlPrinterName.Controls.Add(Me.cmdPrinterName10)
        Me.pnlPrinterName.Controls.Add(Me.cmdPrinterName8)
        Me.pnlPrinterName.Controls.Add(Me.cmdPrinterName4)
        Me.pnlPrinterName.Controls.Add(Me.cmdPrinterName7)
        Me.pnlPrinterName.Controls.Add(Me.cmdPrinterName3)
        Me.pnlPrinterName.Controls.Add(Me.cmdPrinterName6)
        Me.pnlPrinterName.Controls.Add(Me.cmdPrinterName2)
        Me.pnlPrinterName.Controls.Add(Me.cmdPrinterName1)
        Me.pnlPrinterName.Controls.Add(Me.cmdPrinterName5)
        Me.pnlPrinterName.Controls.Add(Me.cmdNextPrinterName)
        Me.pnlPrinterName.Controls.Add(Me.cmdPreviousPrinterName)
        Me.pnlPrinterName.Controls.Add(Me.cmdPrinterName9)
        Me.pnlPrinterName.Controls.Add(Me.cmdPrinterName12)
        Me.pnlPrinterName.Location = New System.Drawing.Point(15, 224)
        Me.pnlPrinterName.Name = "pnlPrinterName"
        Me.pnlPrinterName.Size = New System.Drawing.Size(400, 160)
        Me.pnlPrinterName.TabIndex = 52
        '
        'cmdPrinterName11
        '
        Me.cmdPrinterName11.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdPrinterName11.ForeColor = System.Drawing.Color.Navy
        Me.cmdPrinterName11.Location = New System.Drawing.Point(200, 104)
        Me.cmdPrinterName11.Name = "cmdPrinterName11"
        Me.cmdPrinterName11.Size = New System.Drawing.Size(96, 48)
        Me.cmdPrinterName11.TabIndex = 10
        '
        'cmdPrinterName10
        '
        Me.cmdPrinterName10.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdPrinterName10.ForeColor = System.Drawing.Color.Navy
        Me.cmdPrinterName10.Location = New System.Drawing.Point(104, 104)
        Me.cmdPrinterName10.Name = "cmdPrinterName10"
        Me.cmdPrinterName10.Size = New System.Drawing.Size(96, 48)
        Me.cmdPrinterName10.TabIndex = 9
        '
        'cmdPrinterName8
        '
        Me.cmdPrinterName8.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdPrinterName8.ForeColor = System.Drawing.Color.Navy
        Me.cmdPrinterName8.Location = New System.Drawing.Point(296, 56)
        Me.cmdPrinterName8.Name = "cmdPrinterName8"
        Me.cmdPrinterName8.Size = New System.Drawing.Size(96, 48)
        Me.cmdPrinterName8.TabIndex = 7
        '
        'cmdPrinterName4
        '
        Me.cmdPrinterName4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdPrinterName4.ForeColor = System.Drawing.Color.Navy
        Me.cmdPrinterName4.Location = New System.Drawing.Point(296, 8)
        Me.cmdPrinterName4.Name = "cmdPrinterName4"
        Me.cmdPrinterName4.Size = New System.Drawing.Size(96, 48)
        Me.cmdPrinterName4.TabIndex = 3
        '
        'cmdPrinterName7
        '
        Me.cmdPrinterName7.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdPrinterName7.ForeColor = System.Drawing.Color.Navy
        Me.cmdPrinterName7.Location = New System.Drawing.Point(200, 56)
        Me.cmdPrinterName7.Name = "cmdPrinterName7"
        Me.cmdPrinterName7.Size = New System.Drawing.Size(96, 48)
        Me.cmdPrinterName7.TabIndex = 6
        '
        'cmdPrinterName3
        '
        Me.cmdPrinterName3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdPrinterName3.ForeColor = System.Drawing.Color.Navy
        Me.cmdPrinterName3.Location = New System.Drawing.Point(200, 8)
        Me.cmdPrinterName3.Name = "cmdPrinterName3"
        Me.cmdPrinterName3.Size = New System.Drawing.Size(96, 48)
        Me.cmdPrinterName3.TabIndex = 2
        '
        'cmdPrinterName6
        '
        Me.cmdPrinterName6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdPrinterName6.ForeColor = System.Drawing.Color.Navy
        Me.cmdPrinterName6.Location = New System.Drawing.Point(104, 56)
        Me.cmdPrinterName6.Name = "cmdPrinterName6"
        Me.cmdPrinterName6.Size = New System.Drawing.Size(96, 48)
        Me.cmdPrinterName6.TabIndex = 5
        '
        'cmdPrinterName2
        '
        Me.cmdPrinterName2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdPrinterName2.ForeColor = System.Drawing.Color.Navy
        Me.cmdPrinterName2.Location = New System.Drawing.Point(104, 8)
        Me.cmdPrinterName2.Name = "cmdPrinterName2"
        Me.cmdPrinterName2.Size = New System.Drawing.Size(96, 48)
        Me.cmdPrinterName2.TabIndex = 1
        '
        'cmdPrinterName1
        '
        Me.cmdPrinterName1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdPrinterName1.ForeColor = System.Drawing.Color.Navy
        Me.cmdPrinterName1.Location = New System.Drawing.Point(8, 8)
        Me.cmdPrinterName1.Name = "cmdPrinterName1"
        Me.cmdPrinterName1.Size = New System.Drawing.Size(96, 48)
        Me.cmdPrinterName1.TabIndex = 0
        '
        'cmdPrinterName5
        '
        Me.cmdPrinterName5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdPrinterName5.ForeColor = System.Drawing.Color.Navy
        Me.cmdPrinterName5.Location = New System.Drawing.Point(8, 56)
        Me.cmdPrinterName5.Name = "cmdPrinterName5"
        Me.cmdPrinterName5.Size = New System.Drawing.Size(96, 48)
        Me.cmdPrinterName5.TabIndex = 4
        '
        'cmdNextPrinterName
        '
        Me.cmdNextPrinterName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdNextPrinterName.ForeColor = System.Drawing.Color.Navy
        Me.cmdNextPrinterName.Location = New System.Drawing.Point(296, 104)
        Me.cmdNextPrinterName.Name = "cmdNextPrinterName"
        Me.cmdNextPrinterName.Size = New System.Drawing.Size(96, 48)
        Me.cmdNextPrinterName.TabIndex = 13
        Me.cmdNextPrinterName.Text = ">>"
        '
        'cmdPreviousPrinterName
        '
        Me.cmdPreviousPrinterName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdPreviousPrinterName.ForeColor = System.Drawing.Color.Navy
        Me.cmdPreviousPrinterName.Location = New System.Drawing.Point(8, 104)
        Me.cmdPreviousPrinterName.Name = "cmdPreviousPrinterName"
        Me.cmdPreviousPrinterName.Size = New System.Drawing.Size(96, 48)
        Me.cmdPreviousPrinterName.TabIndex = 12
        Me.cmdPreviousPrinterName.Text = "<<"
        '
        'cmdPrinterName9
        '
        Me.cmdPrinterName9.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdPrinterName9.ForeColor = System.Drawing.Color.Navy
        Me.cmdPrinterName9.Location = New System.Drawing.Point(8, 104)
        Me.cmdPrinterName9.Name = "cmdPrinterName9"
        Me.cmdPrinterName9.Size = New System.Drawing.Size(96, 48)
        Me.cmdPrinterName9.TabIndex = 12
        '
        'cmdPrinterName12
        '
        Me.cmdPrinterName12.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdPrinterName12.ForeColor = System.Drawing.Color.Navy
        Me.cmdPrinterName12.Location = New System.Drawing.Point(296, 104)
        Me.cmdPrinterName12.Name = "cmdPrinterName12"
        Me.cmdPrinterName12.Size = New System.Drawing.Size(96, 48)
        Me.cmdPrinterName12.TabIndex = 11
        '
        'lblHeader
        '
        Me.lblHeader.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.Navy
        Me.lblHeader.Location = New System.Drawing.Point(15, 200)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(400, 24)
        Me.lblHeader.TabIndex = 60
        Me.lblHeader.Text = "กรุณาเลือกเครื่องพิมพ์"
        Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lvwProductToPrint
        '
        Me.lvwProductToPrint.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdNo, Me.chdProductName, Me.chdAmount})
        Me.lvwProductToPrint.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lvwProductToPrint.FullRowSelect = True
        Me.lvwProductToPrint.GridLines = True
        Me.lvwProductToPrint.Location = New System.Drawing.Point(31, 32)
        Me.lvwProductToPrint.MultiSelect = False
        Me.lvwProductToPrint.Name = "lvwProductToPrint"
        Me.lvwProductToPrint.Size = New System.Drawing.Size(369, 152)
        Me.lvwProductToPrint.TabIndex = 61
        Me.lvwProductToPrint.UseCompatibleStateImageBehavior = False
        Me.lvwProductToPrint.View = System.Windows.Forms.View.Details
        '
        'chdNo
        '
        Me.chdNo.Text = ""
        Me.chdNo.Width = 20
        '
        'chdProductName
        '
        Me.chdProductName.Text = "                       ชื่อสินค้า"
        Me.chdProductName.Width = 220
        '
        'chdAmount
        '
        Me.chdAmount.Text = "จำนวน     "
        Me.chdAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdAmount.Width = 100
        '
        'lblProductForThisPrinter
        '
        Me.lblProductForThisPrinter.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblProductForThisPrinter.ForeColor = System.Drawing.Color.Navy
        Me.lblProductForThisPrinter.Location = New System.Drawing.Point(11, 8)
        Me.lblProductForThisPrinter.Name = "lblProductForThisPrinter"
        Me.lblProductForThisPrinter.Size = New System.Drawing.Size(400, 24)
        Me.lblProductForThisPrinter.TabIndex = 62
        Me.lblProductForThisPrinter.Text = "รายชื่อสินค้าที่ต้องเลือกเครื่องพิมพ์"
        Me.lblProductForThisPrinter.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmSelectPrinter
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(427, 409)
        Me.Controls.Add(Me.lblProductForThisPrinter)
        Me.Controls.Add(Me.lvwProductToPrint)
        Me.Controls.Add(Me.lblHeader)
        Me.Controls.Add(Me.pnlPrinterName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelectPrinter"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "เลือกเครื่องพิมพ์ที่ต้องการส่งสินค้าที่ต้องเลือกเครื่องพิมพ์ไปพิมพ์"
        Me.pnlPrinterName.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
