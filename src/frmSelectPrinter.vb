' Shows a dialog that lets the user pick one printer for a list of products, with the printers as
' a grid of buttons and the products in a list view. On load it fetches the printer table, resets
' the chosen ID to -1 and fills the buttons starting from the first printer. Clicking a printer
' button copies that row's ID, name and device name into the public properties and closes the
' form. The caller must set ProductListDataTable before showing the form and read the Select
' properties after it closes; an ID of -1 means no printer button was clicked. When there are more
' printers than buttons, the list is paged ten at a time with previous and next buttons.
Imports FrontUtil
Imports clsAdjustFormAndControl

Friend Class frmSelectPrinter

#Region "Private Member"
    Private clsVariable As ClassGlobalVariable
    Private Const FORM_WIDTH As Integer = 433
    Private Const FORM_HEIGHT As Integer = 440

    Private dtPrinterName As DataTable
    ''' <summary>
    ''' Number of printer buttons on the panel; up to this many printers are shown at once without
    ''' paging.
    ''' </summary>
    Private Const NUMBERBUTTON_OF_PRINTERNAME As Integer = 12

    Private _dtProductList As DataTable

    ''' <summary>
    ''' Color reapplied to each printer slot whenever the buttons are refilled.
    ''' </summary>
    Private selectPrinterButtonColor As System.Drawing.Color
#End Region

#Region "Public Property"
    Public Property ProductListDataTable() As DataTable
        Get
            Return _dtProductList
        End Get
        Set(ByVal Value As DataTable)
            _dtProductList = Value
        End Set
    End Property

    'ถ้าเลือกยกเลิก เลือกเครื่องพิมพ์จะคืนค่า = -1
    'ถ้ากด OK จะคืนค่า  PrinterID
    Private _selectPrinterID As Integer
    Public Property SelectPrinterID() As Integer
        Get
            Return _selectPrinterID
        End Get
        Set(ByVal Value As Integer)
            _selectPrinterID = Value
        End Set
    End Property

    Private _selectPrinterName As String
    Public Property SelectPrinterName() As String
        Get
            Return _selectPrinterName
        End Get
        Set(ByVal Value As String)
            _selectPrinterName = Value
        End Set
    End Property

    Private _selectPrinterDeviceName As String
    Public Property SelectPrinterDeviceName() As String
        Get
            Return _selectPrinterDeviceName
        End Get
        Set(ByVal Value As String)
            _selectPrinterDeviceName = Value
        End Set
    End Property

#End Region

#Region "New Instant From Class"

    ''' <summary>
    ''' Stores the shared global variable used later for the database call in Load and sets the
    ''' localized texts. It then scales the form from its 433 by 440 design size, and its controls,
    ''' panel and list columns, to the current screen resolution.
    ''' </summary>
    Public Sub New(ByVal jobOrderVariable As ClassGlobalVariable)
        MyBase.New()
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        clsVariable = jobOrderVariable
        SetTextInControl()

        'สำหรับตั้งขนาด Form ใหม่
        Me.Size = AdjustForm.AdjustSizeByScreenResolution(New System.Drawing.Size(FORM_WIDTH, FORM_HEIGHT))

        'จัดตำแหน่งขึ้นอยู่กับ ScreenResolution
        AdjustForm.AdjustControlByScreenResolution(Me)

        'ให้ Control ที่เป็น pnl จัดตามจอด้วย
        AdjustForm.AdjustControlByScreenResolution(pnlPrinterName)

        AdjustForm.AdjustColumnInListviewByScreenResolution(lvwProductToPrint)

    End Sub

#End Region


    Private Sub cmdPrinterName_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles cmdPrinterName1.Click, cmdPrinterName2.Click, cmdPrinterName3.Click, _
                   cmdPrinterName4.Click, cmdPrinterName5.Click, cmdPrinterName6.Click, _
                   cmdPrinterName7.Click, cmdPrinterName8.Click, cmdPrinterName9.Click, _
                   cmdPrinterName10.Click, cmdPrinterName11.Click, cmdPrinterName12.Click

        ' Tag holds the row index of dtPrinterName written by LoadPrinterNameButton, so the button
        ' maps straight back to its printer row; blank slots carry -1 but are disabled and cannot
        ' be clicked.
        _selectPrinterID = dtPrinterName.Rows(sender.Tag).Item("PrinterID")
        _selectPrinterName = dtPrinterName.Rows(sender.Tag).Item("PrinterName")
        _selectPrinterDeviceName = dtPrinterName.Rows(sender.Tag).Item("PrinterDeviceName")
        Me.Close()
    End Sub

    Private Sub frmSelectPrinter_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The returned table must have PrinterName for the button texts, plus PrinterID and
        ' PrinterDeviceName for the click handler.
        dtPrinterName = JobOrderSQL.GetPrinterList(clsVariable.POSDBUtil, clsVariable.POSConn, -99)
        ' Set before any button is pressed, so closing the form without a choice leaves -1.
        _selectPrinterID = -1

        'กำหนดที่เลือกไว้คือ Printer แรก
        LoadPrinterNameButton(0)

        LoadProductList()
    End Sub

    ''' <summary>
    ''' Adds one row per product, leaving the item's own text empty so the name and formatted amount
    ''' go into the second and third columns. Reads _dtProductList directly, so the property must be
    ''' set before Load runs.
    ''' </summary>
    Private Sub LoadProductList()
        lvwProductToPrint.Items.Clear()
        Dim lvItem As ListViewItem

        For rowIndex As Integer = 0 To _dtProductList.Rows.Count - 1
            lvItem = New ListViewItem
            lvItem.SubItems.Add(_dtProductList.Rows(rowIndex).Item("ProductName"))
            lvItem.SubItems.Add(Format(_dtProductList.Rows(rowIndex).Item("ProductAmount"), FrontUtil.clsUtilData.StringFormat_Amount))
            lvwProductToPrint.Items.Add(lvItem)
        Next
    End Sub

    Private Sub LoadPrinterNameButton(ByVal startIndex As Integer)
        '======================================================================================================
        '  สำหรับ Load Printer มาแสดงดูในโปรแกรม  แสดง 10 Button หรือแสดง 12 Button
        '   ถ้าจำนวน Printer มากกว่า 12 จะแสดง Next and Previous ด้วย ถ้าไม่เกิน 12 จะไม่แสดง Next Previous
        '
        '======================================================================================================

        Dim numButtonLoop As Integer
        Dim bt As Button
        Dim blnEnableNext As Boolean
        Dim i As Integer

        blnEnableNext = False

        ' With twelve printers or fewer every button is used and no paging is needed. Buttons are
        ' visited through GetNextControl, so the panel's control order decides which button gets
        ' which printer.
        If dtPrinterName.Rows.Count <= NUMBERBUTTON_OF_PRINTERNAME Then
            cmdPreviousPrinterName.Visible = False
            cmdNextPrinterName.Visible = False

            bt = cmdPrinterName1
            bt.BackColor = selectPrinterButtonColor

            For i = 0 To dtPrinterName.Rows.Count - 1
                bt.Visible = True
                bt.Enabled = True
                bt.BackColor = selectPrinterButtonColor
                bt.Text = dtPrinterName.Rows(i).Item("PrinterName")
                'เอา Index ของ PrinterName มาเก็บไว้ใน Tag เพื่อให้รู้ว่าคลิ๊กปุ๋มไหน จะไปดึงค่า PrinterName จาก Index ของ Tag
                bt.Tag = i
                bt = pnlPrinterName.GetNextControl(bt, True)
            Next

            ' Fills the rest of the twelve slots as visible but disabled blanks; for example, with
            ' 7 printers the last 5 buttons get empty text and Tag -1.
            For i = dtPrinterName.Rows.Count To NUMBERBUTTON_OF_PRINTERNAME - 1
                bt.Visible = True
                bt.Enabled = False
                bt.BackColor = selectPrinterButtonColor
                bt.Text = ""
                bt.Tag = -1

                bt = pnlPrinterName.GetNextControl(bt, True)
            Next
            Exit Sub
        End If

        cmdPreviousPrinterName.Visible = True
        cmdNextPrinterName.Visible = True

        ' In paging mode buttons 9 and 12 are hidden, leaving ten slots for printers.
        cmdPrinterName9.Visible = False
        cmdPrinterName12.Visible = False

        If startIndex > 0 Then
            cmdPreviousPrinterName.Enabled = True
            ' Previous goes back one page of ten; for example, startIndex 10 gives Tag 0.
            cmdPreviousPrinterName.Tag = startIndex - 10
        Else
            cmdPreviousPrinterName.Enabled = False
        End If

        'ตัวแปรนี้ใช้นับปุ่ม Printer
        numButtonLoop = 1
        bt = cmdPrinterName1

        bt.BackColor = selectPrinterButtonColor

        ' Fills at most ten buttons from startIndex. When an eleventh printer is reached the loop
        ' stops, Next is enabled, and i becomes the next page's start.
        For i = startIndex To dtPrinterName.Rows.Count - 1
            If numButtonLoop > 10 Then
                If i < dtPrinterName.Rows.Count Then
                    blnEnableNext = True
                Else
                    blnEnableNext = False
                End If
                Exit For
            End If
            bt.Enabled = True
            bt.Visible = True
            bt.BackColor = selectPrinterButtonColor
            bt.Text = dtPrinterName.Rows(i).Item("PrinterName")
            'เอา index  ของ PrinterName มาเก็บไว้ใน Tag เพื่อให้รู้ว่าคลิ๊กปุ๋มไหน จะไปดึงค่า PrinterName จาก Index ของ Tag
            bt.Tag = i
            bt = pnlPrinterName.GetNextControl(bt, True)
            numButtonLoop += 1
            ' After eight buttons are filled, the walk jumps to button 10 so the hidden button 9
            ' is skipped.
            If numButtonLoop = 9 Then
                bt = cmdPrinterName10
            End If
        Next

        ' Example with 15 printers: page 0 shows rows 0 to 9 and sets Next's Tag to 10. Page 10
        ' shows rows 10 to 14, the loop ends on its own, Next is disabled and slots 6 to 10 are
        ' blanked. If exactly ten rows remain, numButtonLoop ends at 11, so nothing is blanked and
        ' Next is disabled.
        If blnEnableNext Then
            cmdNextPrinterName.Enabled = True
            cmdNextPrinterName.Tag = i
        Else
            cmdNextPrinterName.Enabled = False
            'ถ้าไม่มี Printer ถัดไป ให้ปิด Button ที่เหลือ
            For i2 As Integer = numButtonLoop To 10
                If i2 = 9 Then
                    bt = cmdPrinterName10
                End If
                bt.Enabled = False
                bt.Text = ""
                bt.Tag = -1
                bt.BackColor = selectPrinterButtonColor
                bt = pnlPrinterName.GetNextControl(bt, True)
            Next
        End If
    End Sub

    Private Sub cmdMovePrinterName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPreviousPrinterName.Click, cmdNextPrinterName.Click
        ' The paging button's Tag holds the start row of the page to show, set by the last call to
        ' LoadPrinterNameButton.
        LoadPrinterNameButton(sender.Tag)

    End Sub

    Private Sub SetTextInControl()

        cmdNextPrinterName.Text = ">>"
        cmdPreviousPrinterName.Text = "<<"


        ' Each text is looked up by two numeric keys, with the Thai text passed along as the
        ' default.
        Me.lblHeader.Text = POSLanguageFunction.GetLanguageText(26, 16, "กรุณาเลือกเครื่องพิมพ์")
        Me.chdProductName.Text = POSLanguageFunction.GetLanguageText(26, 17, "                       ชื่อสินค้า")
        Me.chdAmount.Text = POSLanguageFunction.GetLanguageText(26, 18, "จำนวน     ")
        Me.lblProductForThisPrinter.Text = POSLanguageFunction.GetLanguageText(26, 19, "รายชื่อสินค้าที่ต้องเลือกเครื่องพิมพ์")
        Me.Text = POSLanguageFunction.GetLanguageText(26, 20, "เลือกเครื่องพิมพ์ที่ต้องการส่งสินค้าที่ต้องเลือกเครื่องพิมพ์ไปพิมพ์")

    End Sub

End Class
