' Builds and prints hospital meal slips for one sale transaction. PrepareJobOrderHospitalDetail
' reads the transaction, room and zone, member and order rows from the database. It groups them
' into a list of meals, each with its own printer and its own wrapped order lines.
' PrintJobOrderHospitalToPrinter keeps that list in module fields and, for each copy, walks the
' meals, switching printer when PrinterID changes and calling Print. The PrintPage handler draws
' pages through the horizontal or vertical layout, and each layout advances the shared meal and
' order cursor by reference, so paging state lives in module fields between events. When asked,
' the printed rows are then moved in a serializable transaction with retries.
Imports POSMySQL.POSControl
Imports pRoMiSeUtil.pRoMiSeUtil
Imports pRoMiSeProgramProperty.ProgramPropertyFunction
Imports PrintUtilNET.PritUtilNET
Imports MySql.Data.MySqlClient
Imports FrontUtil

Module JobOrderModuleForHospital

    ''' <summary>
    ''' Shared by every print run. The printer name is reassigned per meal group, and its PrintPage
    ''' event is handled at the end of this module.
    ''' </summary>
    Private WithEvents pdocJobOrderHospital As New Printing.PrintDocument
    ''' <summary>
    ''' Set at the start of PrintJobOrderHospitalToPrinter from program property 140. NoCopy and
    ''' PaperAlignment are read from it during printing, so it must be set before Print is called.
    ''' </summary>
    Private hospitalPrintProperty As JobOrderHospitalPrintProperty_Data

    ''' <summary>
    ''' Horizontal layout x positions, in millimetres because the page handler sets PageUnit to
    ''' Millimeter. The vertical layout reuses these same constants, shifted by fixed offsets when
    ''' bolUseAdjustLen is True.
    ''' </summary>
    Public Const HOSPITAL_STARTHEADER_XPOS As Single = 10
    Public Const HOSPITAL_ENDHEADER_XPOS As Single = 205
    Public Const HOSPITAL_HEADER_COLUMN1_XPOS As Single = 28
    Public Const HOSPITAL_HEADER_COLUMN1DETAIL_XPOS As Single = 40
    Public Const HOSPITAL_HEADER_COLUMN2_XPOS As Single = 80
    Public Const HOSPITAL_HEADER_COLUMN2DETAIL_XPOS As Single = 98
    Public Const HOSPITAL_HEADER_COLUMN3_XPOS As Single = 140
    Public Const HOSPITAL_HEADER_COLUMN3DETAIL_XPOS As Single = 162
    Public Const HOSPITAL_HEADER_CUSTOMER_XPOS As Single = 60
    Public Const HOSPITAL_HEADER_CUSTOMERDETAIL_XPOS As Single = 68
    Public Const HOSPITAL_HEADER_DOB_XPOS As Single = 160
    Public Const HOSPITAL_HEADER_DOBDETAIL_XPOS As Single = 170

    Public Const HOSPITAL_STARTBODY_XPOS As Single = 10
    Public Const HOSPITAL_ENDBODY_XPOS As Single = 205
    Public Const HOSPITAL_BODY_MENU_XPOS As Single = 28

    Public Const HOSPITAL_BODY_START_AMOUNT_XPOS As Single = 40
    Public Const HOSPITAL_BODY_START_PRODUCTNAME_XPOS As Single = 45

    Public Const HOSPITAL_FOOTER_REMARK_STARTXPOS As Single = 28
    Public Const HOSPITAL_FOOTER_REMARKDETAIL_STARTXPOS As Single = 35
    Public Const HOSPITAL_FOOTER_LF_STARTXPOS As Single = 125
    Public Const HOSPITAL_FOOTER_LFDETAIL_XPOS As Single = 135

    Public Const HOSPITAL_FOOTER_PRINTDATE_XPOS As Single = 160

    ''' <summary>
    ''' Horizontal layout bands: the header runs from 0 to 25, the item body from 26 to 60, the
    ''' footer from 60 to 72, and the printed date starts at 65.
    ''' </summary>
    Public Const HOSPITAL_STARTHEADER_YPOS As Single = 0.0!
    Public Const HOSPITAL_HEADER_FIRSTCOLUMN_YPOS As Single = 5.0!
    Public Const HOSPITAL_ENDHEADER_YPOS As Single = 25.0!
    Public Const HOSPITAL_STARTBODY_YPOS As Single = 26
    Public Const HOSPITAL_BODY_DETAIL_YPOS As Single = 30
    Public Const HOSPITAL_ENDBODY_YPOS As Single = 60
    Public Const HOSPITAL_STARTFOOTER_YPOS As Single = 60
    Public Const HOSPITAL_ENDFOOTER_YPOS As Single = 72
    Public Const HOSPITAL_PRINTDATE_YPOS As Single = 65.0!

    ''' <summary>
    ''' Left strip between x 3 and 28 where centred text such as the zone name is printed. The
    ''' layouts pass these x bounds and use matching literal y values.
    ''' </summary>
    Public Const HOSPITAL_ZONEROOM__STARTXPOS As Single = 3
    Public Const HOSPITAL_ZONEROOM__ENDXPOS As Single = 28
    Public Const HOSPITAL_ZONE_YPOS As Single = 25
    Public Const HOSPITAL_ROOM_YPOS As Single = 55

    ''' <summary>
    ''' Order lines per page. This drives both the page count and how far the order cursor steps per
    ''' page; for example, 12 lines print as pages of 5, 5 and 2.
    ''' </summary>
    Public Const HOSPITAL_DEFAULT_NOLINEPERPAGE As Integer = 5

    ''' <summary>
    ''' The vertical form's width, 75, is the base from which the vertical layout's separator x
    ''' positions are computed. STARTRIGHT is the y used for the reprint header in that layout.
    ''' </summary>
    Public Const HOSPITAL_VERTICALFORM_HEIGH As Single = 205.0!
    Public Const HOSPITAL_VERTICALFORM_WIDTH As Single = 75.0!
    Public Const HOSPITAL_VERTICALFORM_STARTRIGHT As Single = 69
    ''' <summary>
    ''' Filled by PrintJobOrderHospitalToPrinter and read by the PrintPage handler, which passes it
    ''' to whichever layout draws the page.
    ''' </summary>
    Friend printJobOrderHospitalData As JobOrderHospital_Data
    ''' <summary>
    ''' Page cursor: the meal being printed and the index of its first order line on the next page.
    ''' It is reset per copy, and the layout methods advance it through their ByRef parameters.
    ''' </summary>
    Friend hospital_currentPrintMealIndex, hospital_currentPrintOrderIndex As Integer
    ''' <summary>
    ''' Printer of the meal group now printing. It is set to -1 at the start of each copy so the
    ''' first meal always selects a printer, and the horizontal page handler stops paging when the
    ''' next meal's PrinterID differs from it.
    ''' </summary>
    Friend hospital_currentPrinterID As Integer

    ''' <summary>
    ''' When True, the vertical layout and its form lines shift most positions by fixed millimetre
    ''' offsets. Only the vertical code reads it.
    ''' </summary>
    Friend bolUseAdjustLen As Boolean = True

    ''' <summary>
    ''' Line-step factor passed to PreviousLine and PrintAcrossPageVerticalAlignment for body and
    ''' footer rows in the vertical layout.
    ''' </summary>
    Friend previousNumberLine As Single = 0.68

    ''' <summary>
    ''' Draws the horizontal form's rules with a 0.1 mm pen. A vertical line at x 28 runs from the
    ''' top to the footer end (y 72) and separates the zone strip. Two horizontal lines run from x
    ''' 28 to 205: one just under the header and one at the footer's top.
    ''' </summary>
    Sub DrawFormLineForHospitalForm(ByVal e1 As Graphics, ByVal lineColor As Color)
        Dim pen As New Pen(lineColor, 0.1)

        e1.DrawLine(pen, HOSPITAL_HEADER_COLUMN1_XPOS, HOSPITAL_STARTHEADER_YPOS, HOSPITAL_HEADER_COLUMN1_XPOS, HOSPITAL_ENDFOOTER_YPOS)

        'Header
        Dim ypos As Single
        ' Half a millimetre below the header band, so the rule is at y 25.5.
        ypos = HOSPITAL_ENDHEADER_YPOS + 0.5
        e1.DrawLine(pen, HOSPITAL_HEADER_COLUMN1_XPOS, ypos, 205, ypos)

        ' The footer's top separates the item lines from the remark footer.
        ypos = HOSPITAL_STARTFOOTER_YPOS

        e1.DrawLine(pen, HOSPITAL_HEADER_COLUMN1_XPOS, ypos, 205, ypos)
        ' A new pen is created on each call, so it is disposed here.
        pen.Dispose()

    End Sub
    ''' <summary>
    ''' Draws one horizontal page for MealList(mealIndex), printing up to five order lines from
    ''' startOrderPageIndex. It then advances the ByRef cursor to the next page of the same meal, or
    ''' to the next meal. The caller must guarantee mealIndex &lt; MealList.Count; the print loop
    ''' and the page handler's HasMorePages checks do this.
    ''' </summary>
    Private Sub PrintJobOrderFormHospital(ByVal e1 As Drawing.Graphics, ByVal hospitalOrder As JobOrderHospital_Data, ByRef mealIndex As Integer, ByRef startOrderPageIndex As Integer)

        'PrintZoneTable and LineNo
        'PrintHeaderAndMenuName

        Dim lastIndex As Integer
        Dim xpos As Single
        Dim ypos As Single

        Dim textFont As Font
        Dim numberFont As Font

        Dim totalPage As Integer
        Dim curPage As Integer

        numberFont = clsUtilData.POSJobOrderDetailFont

        Dim headerFont As Font = clsUtilData.POSJobOrderHeaderFont
        Dim menuNameFont As Font = clsUtilData.POSJobOrderTransactionNameFont

        Dim commentFont As Font = clsUtilData.POSJobOrderCommentFont
        Dim componentFont As Font = clsUtilData.POSJobOrderComponentFont

        Dim i As Integer
        Dim l As Integer
        Dim text As String

        ' The reprint header is printed, centred between x 28 and 205 at the very top, only when
        ' it is non-empty.
        If hospitalOrder.ReprintHeader <> "" Then

            'Print Reprint Header
            ypos = 0
            xpos = HOSPITAL_HEADER_COLUMN1_XPOS
            text = hospitalOrder.ReprintHeader
            PrintInCenter(e1, commentFont, text, xpos, HOSPITAL_ENDHEADER_XPOS, ypos)
        End If


        ' Three header rows follow: room, HN and DOB; then date, age and religion; then meal, meal
        ' type and menu group.
        ypos = HOSPITAL_HEADER_FIRSTCOLUMN_YPOS


        'Column 1

        xpos = HOSPITAL_HEADER_COLUMN1_XPOS
        text = "Room"
        PrintLeft(e1, headerFont, text, xpos, ypos)

        xpos = HOSPITAL_HEADER_COLUMN1DETAIL_XPOS
        text = hospitalOrder.RoomName
        PrintLeft(e1, menuNameFont, text, xpos, ypos)


        xpos = HOSPITAL_HEADER_CUSTOMER_XPOS
        text = "HN."

        PrintLeft(e1, headerFont, text, xpos, ypos)

        xpos = HOSPITAL_HEADER_CUSTOMERDETAIL_XPOS
        Dim endXPos As Single = HOSPITAL_HEADER_DOB_XPOS
        ' Trim drops outer spaces left by empty parts; for example, an empty code with names "A"
        ' and "B" gives " A B", which becomes "A B".
        text = Trim(hospitalOrder.MemberCode & " " & hospitalOrder.MemberFirstName & " " & hospitalOrder.MemberLastName)

        ' The width argument stops the name before the DOB label: 160 - 68 = 92 mm.
        PrintLeft(e1, menuNameFont, text, xpos, endXPos - xpos, ypos)

        xpos = HOSPITAL_HEADER_DOB_XPOS
        text = "DOB"
        PrintLeft(e1, headerFont, text, xpos, ypos)

        xpos = HOSPITAL_HEADER_DOBDETAIL_XPOS
        ' Prepare stores Nothing, which is the default Date, when there is no member or no
        ' birthday, so "-" is printed in that case.
        If hospitalOrder.MemberBirthDay = Nothing Then
            text = "-"
        Else
            text = Format(hospitalOrder.MemberBirthDay, clsUtilData.StringFormat_PrintReceiptDate)
        End If
        PrintLeft(e1, menuNameFont, text, xpos, ypos)

        ' Moves down to the second header row, with 0.95 passed through as NextLine's factor.
        ypos = NextLine(e1, headerFont, ypos, 0.95)

        xpos = HOSPITAL_HEADER_COLUMN1_XPOS
        text = "Date"
        PrintLeft(e1, headerFont, text, xpos, ypos)

        xpos = HOSPITAL_HEADER_COLUMN1DETAIL_XPOS
        text = Format(hospitalOrder.SaleDate, clsUtilData.StringFormat_PrintReceiptDate)
        PrintLeft(e1, menuNameFont, text, xpos, ypos)


        xpos = HOSPITAL_HEADER_COLUMN2_XPOS
        text = "Age"
        PrintLeft(e1, headerFont, text, xpos, ypos)
        xpos = HOSPITAL_HEADER_COLUMN2DETAIL_XPOS
        text = hospitalOrder.MemberAge
        PrintLeft(e1, menuNameFont, text, xpos, ypos)

        xpos = HOSPITAL_HEADER_COLUMN3_XPOS
        text = "Religion :"
        PrintLeft(e1, headerFont, text, xpos, ypos)
        xpos = HOSPITAL_HEADER_COLUMN3DETAIL_XPOS
        text = hospitalOrder.MemberReligion
        PrintLeft(e1, menuNameFont, text, xpos, ypos)

        ypos = NextLine(e1, headerFont, ypos, 0.95)
        xpos = HOSPITAL_HEADER_COLUMN1_XPOS
        text = "Meal"
        PrintLeft(e1, headerFont, text, xpos, ypos)

        xpos = HOSPITAL_HEADER_COLUMN1DETAIL_XPOS
        text = hospitalOrder.MealList(mealIndex).Meal
        PrintLeft(e1, menuNameFont, text, xpos, ypos)


        xpos = HOSPITAL_HEADER_COLUMN2_XPOS
        text = "Meal Type"
        PrintLeft(e1, headerFont, text, xpos, ypos)

        xpos = HOSPITAL_HEADER_COLUMN2DETAIL_XPOS
        text = hospitalOrder.MealList(mealIndex).MealType
        PrintLeft(e1, menuNameFont, text, xpos, ypos)


        xpos = HOSPITAL_HEADER_COLUMN3_XPOS
        text = "Menu Group :"
        PrintLeft(e1, headerFont, text, xpos, ypos)
        xpos = HOSPITAL_HEADER_COLUMN3DETAIL_XPOS
        text = hospitalOrder.MealList(mealIndex).MenuGroup
        PrintLeft(e1, menuNameFont, text, xpos, ypos)


        ypos = NextLine(e1, headerFont, ypos)

        '**Middle of TopLine
        ypos = 25
        text = ""
        PrintInCenter(e1, commentFont, text, HOSPITAL_ZONEROOM__STARTXPOS, HOSPITAL_HEADER_COLUMN1_XPOS, ypos)

        'Middle of Hospital Order
        ypos = 55
        ' The zone name is centred in the left strip, between x 3 and 28, at y 55.
        text = hospitalOrder.ZoneName

        PrintInCenter(e1, commentFont, text, HOSPITAL_ZONEROOM__STARTXPOS, HOSPITAL_HEADER_COLUMN1_XPOS, ypos)

        ' The body starts at y 26 with the "Menu" title, which gains a page counter when the meal
        ' needs more than one page.
        ypos = HOSPITAL_STARTBODY_YPOS

        xpos = HOSPITAL_BODY_MENU_XPOS
        text = "Menu"

        ' totalPage is the ceiling of count / 5. For example, 12 lines gives 12 \ 5 = 2, and since
        ' 12 Mod 5 = 2 one more page is added, making 3.
        If hospitalOrder.MealList(mealIndex).OrderList.Count > HOSPITAL_DEFAULT_NOLINEPERPAGE Then

            totalPage = hospitalOrder.MealList(mealIndex).OrderList.Count \ HOSPITAL_DEFAULT_NOLINEPERPAGE
            If hospitalOrder.MealList(mealIndex).OrderList.Count Mod HOSPITAL_DEFAULT_NOLINEPERPAGE <> 0 Then
                totalPage += 1
            End If

            ' startOrderPageIndex is only ever 0 or a multiple of 5, so this division is exact.
            ' For example, start 10 gives 10 / 5 + 1 = 3, and the title reads "Menu   (3 / 3)".
            curPage = (startOrderPageIndex / HOSPITAL_DEFAULT_NOLINEPERPAGE) + 1
            text = text & "   (" & curPage & " / " & totalPage & ")"

        End If


        PrintLeft(e1, menuNameFont, text, xpos, ypos)

        '#FormatProductDetail
        ypos = HOSPITAL_BODY_DETAIL_YPOS

        ' lastIndex is an exclusive end, and the loop exits early at the list end. With 12 lines
        ' and start 10, only indexes 10 and 11 are printed.
        lastIndex = startOrderPageIndex + HOSPITAL_DEFAULT_NOLINEPERPAGE
        For i = startOrderPageIndex To lastIndex - 1
            If i >= hospitalOrder.MealList(mealIndex).OrderList.Count Then
                Exit For
            End If

            xpos = HOSPITAL_BODY_START_AMOUNT_XPOS
            ' -99 marks a continuation line of a wrapped product name created in Prepare, so the
            ' amount column is left blank for it.
            If hospitalOrder.MealList(mealIndex).OrderList(i).Amount = -99 Then
                text = ""
            Else
                text = Format(hospitalOrder.MealList(mealIndex).OrderList(i).Amount, clsUtilData.StringFormat_Amount)
            End If
            ' The amount is right-aligned to end at x 40, and the product name starts at x 45.
            PrintRight(e1, numberFont, text, xpos, ypos)

            xpos = HOSPITAL_BODY_START_PRODUCTNAME_XPOS
            text = hospitalOrder.MealList(mealIndex).OrderList(i).ProductName
            PrintLeft(e1, numberFont, text, xpos, ypos)

            ypos = NextLine(e1, numberFont, ypos)

        Next i

        '#End Remark
        ypos = HOSPITAL_STARTFOOTER_YPOS

        'PrintFooter
        xpos = HOSPITAL_FOOTER_REMARK_STARTXPOS
        ' The footer starts at y 60, with "Remark" on the left and total calories at x 125.
        text = "Remark"
        PrintLeft(e1, headerFont, text, xpos, ypos)

        '#Print Total Calories

        xpos = HOSPITAL_FOOTER_LF_STARTXPOS
        text = "Total Calories : "
        ' -1 means no option rows were found for any component of the meal, so "-" is shown
        ' instead of a number.
        If hospitalOrder.MealList(mealIndex).TotalCalorie = -1 Then
            text = text & "-"
        Else
            text = text & Format(hospitalOrder.MealList(mealIndex).TotalCalorie, clsUtilData.StringFormat_Amount)
        End If
        PrintLeft(e1, menuNameFont, text, xpos, ypos)


        ypos = NextLine(e1, headerFont, ypos)
        '#Print Remark
        xpos = HOSPITAL_FOOTER_REMARKDETAIL_STARTXPOS
        endXPos = HOSPITAL_FOOTER_PRINTDATE_XPOS
        text = hospitalOrder.MealList(mealIndex).Remark
        ' The remark wraps between x 35 and the printed-date column at x 160.
        ypos = PrintAcrossPage(e1, menuNameFont, text, xpos, endXPos, ypos)

        ' The printed date is placed at a fixed y of 65, whatever the remark used, as a label line
        ' followed by the date and time.
        ypos = HOSPITAL_PRINTDATE_YPOS

        xpos = HOSPITAL_FOOTER_PRINTDATE_XPOS
        text = "Printed Date"
        PrintLeft(e1, componentFont, text, xpos, ypos)


        ypos = NextLine(e1, componentFont, ypos)

        text = Format(hospitalOrder.PrintDateTime, clsUtilData.StringFormat_PrintReceiptDateTime)
        PrintLeft(e1, componentFont, text, xpos, ypos)


        ' Cursor advance, for example with 12 lines: start 0 becomes 5, start 5 becomes 10, and
        ' start 10 gives lastIndex 15 >= 12, so the next meal begins at 0. A meal with exactly 5
        ' lines, or with none, moves on after a single page.
        lastIndex = startOrderPageIndex + HOSPITAL_DEFAULT_NOLINEPERPAGE

        If lastIndex >= hospitalOrder.MealList(mealIndex).OrderList.Count Then
            mealIndex += 1
            startOrderPageIndex = 0
        Else
            startOrderPageIndex = (lastIndex)
        End If

    End Sub
    ''' <summary>
    ''' Draws the vertical form's rules. The first is a horizontal line at y 28 from x 75 to 3 (60
    ''' to 5 when adjusted). Two vertical lines run from y 28 to 205 (195 when adjusted): one at x
    ''' 75 - 25.5 = 49.5 (43.5 adjusted) and one at 75 - 60 = 15 (20 adjusted).
    ''' </summary>
    Sub DrawFormLineForHospitalForm_VerticalPaper(ByVal e1 As Graphics, ByVal lineColor As Color)
        Dim pen As New Pen(lineColor, 0.1)

        Dim xpos, ypos As Single
        xpos = HOSPITAL_VERTICALFORM_WIDTH
        ypos = HOSPITAL_HEADER_COLUMN1_XPOS

        Dim endY As Single = HOSPITAL_HEADER_COLUMN1_XPOS

        Dim adjustPosX As Single = 3.0
        If bolUseAdjustLen Then
            xpos = xpos - 15
            adjustPosX = adjustPosX + 2
        End If

        e1.DrawLine(pen, xpos, ypos, adjustPosX, endY)

        'Header
        Dim ySpace As Single
        ySpace = 25.5
        xpos = HOSPITAL_VERTICALFORM_WIDTH - ySpace
        ypos = HOSPITAL_VERTICALFORM_WIDTH - ySpace
        endY = HOSPITAL_HEADER_COLUMN1_XPOS
        Dim endX As Single = 205
        If bolUseAdjustLen Then
            xpos = xpos - 6
            ypos = ypos - 6
            endX = endX - 10
        End If


        ' xpos equals ypos here, so this is a vertical line; the variable names are reused as x
        ' values.
        e1.DrawLine(pen, xpos, endY, ypos, endX)

        ySpace = 60
        xpos = HOSPITAL_VERTICALFORM_WIDTH - ySpace

        ypos = HOSPITAL_VERTICALFORM_WIDTH - ySpace
        endY = HOSPITAL_HEADER_COLUMN1_XPOS


        endX = 205
        If bolUseAdjustLen Then
            xpos = xpos + 5
            ypos = ypos + 5
            endX = endX - 10
        End If

        e1.DrawLine(pen, xpos, endY, ypos, endX)
        pen.Dispose()


    End Sub
    ''' <summary>
    ''' Vertical counterpart of PrintJobOrderFormHospital, with the same content, page counter and
    ''' cursor advance. It draws through the VerticalAlignment helpers, which take the row position
    ''' before the column position, and steps rows with PreviousLine. Dates here use
    ''' FormatDateTimeForDisplay with the current culture string instead of Format.
    ''' </summary>
    Private Sub PrintJobOrderFormHospital_VerticalPaper(ByVal e1 As Drawing.Graphics, ByVal hospitalOrder As JobOrderHospital_Data, ByRef mealIndex As Integer, ByRef startOrderPageIndex As Integer)

        'PrintZoneTable and LineNo
        'PrintHeaderAndMenuName

        Dim lastIndex As Integer
        Dim xpos As Single
        Dim ypos As Single

        Dim textFont As Font
        Dim numberFont As Font

        Dim totalPage As Integer
        Dim curPage As Integer

        numberFont = clsUtilData.POSJobOrderDetailFont

        Dim headerFont As Font = clsUtilData.POSJobOrderHeaderFont
        Dim menuNameFont As Font = clsUtilData.POSJobOrderTransactionNameFont

        Dim commentFont As Font = clsUtilData.POSJobOrderCommentFont
        Dim componentFont As Font = clsUtilData.POSJobOrderComponentFont

        Dim i As Integer
        Dim l As Integer
        Dim text As String

        ' The reprint header uses y 69 (STARTRIGHT) in this layout.
        If hospitalOrder.ReprintHeader <> "" Then

            'Print Reprint Header
            ypos = HOSPITAL_VERTICALFORM_STARTRIGHT
            xpos = HOSPITAL_HEADER_COLUMN1_XPOS
            text = hospitalOrder.ReprintHeader
            PrintInCenterVerticalAlignment(e1, commentFont, text, xpos, HOSPITAL_ENDHEADER_XPOS, ypos, Brushes.Black)
        End If

        'Print Zone & RoomName

        ypos = 64
        ' The first header row is at 64, or 52 when adjusted.
        If bolUseAdjustLen Then
            ypos = ypos - 12
        End If


        'Column 1

        xpos = HOSPITAL_HEADER_COLUMN1_XPOS
        text = "Room"
        PrintLeftVerticalAlignment(e1, headerFont, text, ypos, xpos, 0, Brushes.Black)

        xpos = HOSPITAL_HEADER_COLUMN1DETAIL_XPOS
        ' When adjusted, each header column is pulled left by its own offset. The room detail
        ' moves 2, HN moves 8, the name moves 10 and DOB moves 42. In the next rows, the column 1
        ' detail moves 5, column 2 moves 20 with its detail 25, and column 3 moves 38 with its
        ' detail 42.
        If bolUseAdjustLen Then
            xpos = xpos - 2
        End If
        text = hospitalOrder.RoomName
        PrintLeftVerticalAlignment(e1, menuNameFont, text, ypos, xpos, 0, Brushes.Black)


        xpos = HOSPITAL_HEADER_CUSTOMER_XPOS
        If bolUseAdjustLen Then
            xpos = xpos - 8
        End If
        text = "HN."

        PrintLeftVerticalAlignment(e1, headerFont, text, ypos, xpos, 0, Brushes.Black)

        xpos = HOSPITAL_HEADER_CUSTOMERDETAIL_XPOS

        Dim endXPos As Single = HOSPITAL_HEADER_DOB_XPOS
        ' When adjusted, the name spans x 58 to 145, a width of 87 mm.
        If bolUseAdjustLen Then
            xpos = xpos - 10
            endXPos = endXPos - 15
        End If
        text = Trim(hospitalOrder.MemberCode & " " & hospitalOrder.MemberFirstName & " " & hospitalOrder.MemberLastName)

        PrintLeftVerticalAlignment(e1, menuNameFont, text, ypos, xpos, endXPos - xpos, Brushes.Black)

        xpos = HOSPITAL_HEADER_DOB_XPOS
        If bolUseAdjustLen Then
            xpos = xpos - 42
        End If
        text = "DOB"
        PrintLeftVerticalAlignment(e1, headerFont, text, ypos, xpos, 0, Brushes.Black)

        xpos = HOSPITAL_HEADER_DOBDETAIL_XPOS
        If bolUseAdjustLen Then
            xpos = xpos - 42
        End If
        If hospitalOrder.MemberBirthDay = Nothing Then
            text = "-"
        Else
            text = FormatDateTimeForDisplay(hospitalOrder.MemberBirthDay, clsUtilData.StringFormat_PrintReceiptDate, clsUtilData.CurrentCultureString)
        End If
        PrintLeftVerticalAlignment(e1, menuNameFont, text, ypos, xpos, 0, Brushes.Black)

        ' Steps to the second header row, passing 0.75 as PreviousLine's factor.
        ypos = PreviousLine(e1, headerFont, ypos, 0.75)

        xpos = HOSPITAL_HEADER_COLUMN1_XPOS
        text = "Date"
        PrintLeftVerticalAlignment(e1, headerFont, text, ypos, xpos, 0, Brushes.Black)

        xpos = HOSPITAL_HEADER_COLUMN1DETAIL_XPOS
        If bolUseAdjustLen Then
            xpos = xpos - 5
        End If
        text = FormatDateTimeForDisplay(hospitalOrder.SaleDate, clsUtilData.StringFormat_PrintReceiptDate, clsUtilData.CurrentCultureString)
        PrintLeftVerticalAlignment(e1, menuNameFont, text, ypos, xpos, 0, Brushes.Black)

        xpos = HOSPITAL_HEADER_COLUMN2_XPOS
        If bolUseAdjustLen Then
            xpos = xpos - 20
        End If
        text = "Age"
        PrintLeftVerticalAlignment(e1, headerFont, text, ypos, xpos, 0, Brushes.Black)

        xpos = HOSPITAL_HEADER_COLUMN2DETAIL_XPOS
        If bolUseAdjustLen Then
            xpos = xpos - 25
        End If
        text = hospitalOrder.MemberAge
        PrintLeftVerticalAlignment(e1, menuNameFont, text, ypos, xpos, 0, Brushes.Black)

        xpos = HOSPITAL_HEADER_COLUMN3_XPOS
        If bolUseAdjustLen Then
            xpos = xpos - 38
        End If
        text = "Religion :"
        PrintLeftVerticalAlignment(e1, headerFont, text, ypos, xpos, 0, Brushes.Black)
        xpos = HOSPITAL_HEADER_COLUMN3DETAIL_XPOS
        If bolUseAdjustLen Then
            xpos = xpos - 42
        End If
        text = hospitalOrder.MemberReligion
        PrintLeftVerticalAlignment(e1, menuNameFont, text, ypos, xpos, 0, Brushes.Black)

        ypos = PreviousLine(e1, headerFont, ypos, 0.75)
        xpos = HOSPITAL_HEADER_COLUMN1_XPOS
        text = "Meal"
        PrintLeftVerticalAlignment(e1, headerFont, text, ypos, xpos, 0, Brushes.Black)

        xpos = HOSPITAL_HEADER_COLUMN1DETAIL_XPOS
        If bolUseAdjustLen Then
            xpos = xpos - 5
        End If
        text = hospitalOrder.MealList(mealIndex).Meal
        PrintLeftVerticalAlignment(e1, menuNameFont, text, ypos, xpos, 0, Brushes.Black)


        xpos = HOSPITAL_HEADER_COLUMN2_XPOS
        If bolUseAdjustLen Then
            xpos = xpos - 20
        End If
        text = "Meal Type"
        PrintLeftVerticalAlignment(e1, headerFont, text, ypos, xpos, 0, Brushes.Black)

        xpos = HOSPITAL_HEADER_COLUMN2DETAIL_XPOS
        If bolUseAdjustLen Then
            xpos = xpos - 25
        End If
        text = hospitalOrder.MealList(mealIndex).MealType
        PrintLeftVerticalAlignment(e1, menuNameFont, text, ypos, xpos, 0, Brushes.Black)


        xpos = HOSPITAL_HEADER_COLUMN3_XPOS
        If bolUseAdjustLen Then
            xpos = xpos - 38
        End If
        text = "Menu Group :"
        PrintLeftVerticalAlignment(e1, headerFont, text, ypos, xpos, 0, Brushes.Black)
        xpos = HOSPITAL_HEADER_COLUMN3DETAIL_XPOS
        If bolUseAdjustLen Then
            xpos = xpos - 42
        End If
        text = hospitalOrder.MealList(mealIndex).MenuGroup
        PrintLeftVerticalAlignment(e1, menuNameFont, text, ypos, xpos, 0, Brushes.Black)


        ypos = PreviousLine(e1, headerFont, ypos)

        '**Middle of TopLine
        ypos = 44
        text = ""
        ' The empty text and the zone name below are centred in the strip between 3 and 28, at y
        ' 44 and y 14.
        PrintInCenterVerticalAlignment(e1, commentFont, text, HOSPITAL_ZONEROOM__STARTXPOS, HOSPITAL_HEADER_COLUMN1_XPOS, ypos, Brushes.Black)

        'Middle of Hospital Order
        ypos = 14
        text = hospitalOrder.ZoneName

        PrintInCenterVerticalAlignment(e1, commentFont, text, HOSPITAL_ZONEROOM__STARTXPOS, HOSPITAL_HEADER_COLUMN1_XPOS, ypos, Brushes.Black)

        ' The "Menu" title sits at y 43, or 40 when adjusted.
        ypos = 43
        xpos = HOSPITAL_BODY_MENU_XPOS
        If bolUseAdjustLen Then
            ypos = ypos - 3
            xpos = xpos - 0
        End If
        text = "Menu"

        If hospitalOrder.MealList(mealIndex).OrderList.Count > HOSPITAL_DEFAULT_NOLINEPERPAGE Then

            totalPage = hospitalOrder.MealList(mealIndex).OrderList.Count \ HOSPITAL_DEFAULT_NOLINEPERPAGE
            If hospitalOrder.MealList(mealIndex).OrderList.Count Mod HOSPITAL_DEFAULT_NOLINEPERPAGE <> 0 Then
                totalPage += 1
            End If

            curPage = (startOrderPageIndex / HOSPITAL_DEFAULT_NOLINEPERPAGE) + 1
            text = text & "   (" & curPage & " / " & totalPage & ")"

        End If


        PrintLeftVerticalAlignment(e1, menuNameFont, text, ypos, xpos, 0, Brushes.Black)

        '#FormatProductDetail
        ypos = 39
        ' Item rows start at y 39, or 36 when adjusted. Amounts end at x 40 and names start at x
        ' 45, each 3 less when adjusted.
        If bolUseAdjustLen Then
            ypos = ypos - 3
        End If
        lastIndex = startOrderPageIndex + HOSPITAL_DEFAULT_NOLINEPERPAGE
        For i = startOrderPageIndex To lastIndex - 1
            If i >= hospitalOrder.MealList(mealIndex).OrderList.Count Then
                Exit For
            End If

            xpos = HOSPITAL_BODY_START_AMOUNT_XPOS
            If bolUseAdjustLen Then
                xpos = xpos - 3
            End If
            If hospitalOrder.MealList(mealIndex).OrderList(i).Amount = -99 Then
                text = ""
            Else
                text = Format(hospitalOrder.MealList(mealIndex).OrderList(i).Amount, clsUtilData.StringFormat_Amount)
            End If
            PrintRightVerticalAlign(e1, numberFont, text, ypos, xpos, 0, Brushes.Black)

            xpos = HOSPITAL_BODY_START_PRODUCTNAME_XPOS
            If bolUseAdjustLen Then
                xpos = xpos - 3
            End If
            text = hospitalOrder.MealList(mealIndex).OrderList(i).ProductName
            PrintLeftVerticalAlignment(e1, numberFont, text, ypos, xpos, 0, Brushes.Black)

            ' Each row is stepped using previousNumberLine (0.68) as the factor.
            ypos = PreviousLine(e1, numberFont, ypos, previousNumberLine)

        Next i

        '#End Remark
        ypos = 9
        ' The footer row is at y 9, or 15 when adjusted. Total calories are at x 125, or 105 when
        ' adjusted.
        xpos = HOSPITAL_FOOTER_REMARK_STARTXPOS
        If bolUseAdjustLen Then
            ypos = ypos + 6
            xpos = xpos - 0
        End If
        'PrintFooter
        text = "Remark"
        PrintLeftVerticalAlignment(e1, headerFont, text, ypos, xpos, 0, Brushes.Black)

        '#Print Total Calories

        xpos = HOSPITAL_FOOTER_LF_STARTXPOS
        If bolUseAdjustLen Then
            xpos = xpos - 20
        End If
        text = "Total Calories : "
        If hospitalOrder.MealList(mealIndex).TotalCalorie = -1 Then
            text = text & "-"
        Else
            text = text & Format(hospitalOrder.MealList(mealIndex).TotalCalorie, clsUtilData.StringFormat_Amount)
        End If
        PrintLeftVerticalAlignment(e1, menuNameFont, text, ypos, xpos, 0, Brushes.Black)

        ' The remark starts one row on from the Remark label and wraps between x 35 and 160. When
        ' adjusted it wraps between 32 and 150.
        ypos = PreviousLine(e1, headerFont, ypos, previousNumberLine)

        '#Print Remark
        xpos = HOSPITAL_FOOTER_REMARKDETAIL_STARTXPOS
        endXPos = HOSPITAL_FOOTER_PRINTDATE_XPOS
        If bolUseAdjustLen Then
            xpos = xpos - 3
            endXPos = endXPos - 10
        End If
        text = hospitalOrder.MealList(mealIndex).Remark
        ypos = PrintAcrossPageVerticalAlignment(e1, menuNameFont, text, ypos, xpos, endXPos, Brushes.Black, 0, previousNumberLine, True)

        ' The printed date is at a fixed y of 4 and x 160, or at y 10 and x 120 when adjusted.
        ypos = 4

        xpos = HOSPITAL_FOOTER_PRINTDATE_XPOS
        If bolUseAdjustLen Then
            ypos = ypos + 6
            xpos = xpos - 40
        End If
        text = "Printed Date"
        PrintLeftVerticalAlignment(e1, componentFont, text, ypos, xpos, 0, Brushes.Black)

        ypos = PreviousLine(e1, componentFont, ypos, previousNumberLine)

        text = FormatDateTimeForDisplay(hospitalOrder.PrintDateTime, clsUtilData.StringFormat_PrintReceiptDateTime, clsUtilData.CurrentCultureString)
        PrintLeftVerticalAlignment(e1, componentFont, text, ypos, xpos, 0, Brushes.Black)


        ' Same cursor advance as the horizontal layout: the next five lines of this meal, or the
        ' first line of the next meal.
        lastIndex = startOrderPageIndex + HOSPITAL_DEFAULT_NOLINEPERPAGE

        If lastIndex >= hospitalOrder.MealList(mealIndex).OrderList.Count Then
            mealIndex += 1
            startOrderPageIndex = 0
        Else
            startOrderPageIndex = (lastIndex)
        End If

    End Sub

    ''' <summary>
    ''' Builds the print data for a transaction and its order group. First it points the shared
    ''' document at the default printer. If the transaction has no detail rows, it returns an object
    ''' with an empty MealList, so nothing prints. Otherwise it fills room, zone, member, age and
    ''' religion. It then turns flexible product sets into meals and puts leftover plain items into
    ''' one "Other" meal.
    ''' </summary>
    Friend Function PrepareJobOrderHospitalDetail(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByVal groupOfOrderID As String, ByVal reprintHeader As String, ByVal isFrontTable As Boolean, ByVal printDateTime As Date) As JobOrderHospital_Data
        ' Point the document at the default printer first.
        pdocJobOrderHospital.PrinterSettings.PrinterName = PrintUtilNET.PritUtilNET.PrintDocumentDefaultPrinter(pdocJobOrderHospital.PrinterSettings)

        Dim hospitalOrderData As New JobOrderHospital_Data
        Dim dtZoneName As DataTable
        Dim dtMenuGroup As DataTable
        Dim dtResult As DataTable
        Dim dtAmount As DataTable
        Dim dtComponent As DataTable
        Dim dtUdOption As DataTable
        Dim dtProductSet As DataTable
        Dim dtMemberDiscount As DataTable
        Dim dtGenderCoupon As DataTable
        Dim dtMemberFamilyDetail As DataTable

        Dim dtTransDetail = POSDBSQLFront.POSManageTransaction.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, isFrontTable)

        If dtTransDetail.Rows.Count = 0 Then
            Return hospitalOrderData
        End If

        ' A MemberDiscountID of 0 means no member. An empty table then leads to the defaults
        ' below: blank names, no birthday and "N/A" religion.
        If dtTransDetail.Rows(0)("MemberDiscountID") <> 0 Then
            dtMemberDiscount = POSDBSQLFront.POSMemberStaff.GetMemberDetail(clsVariable.POSDBUtil, clsVariable.POSConn, dtTransDetail.Rows(0)("MemberDiscountID"))
        Else
            dtMemberDiscount = New DataTable
        End If


        dtZoneName = JobOrderSQL.GetTableZoneAndName(clsVariable.POSDBUtil, clsVariable.POSConn, dtTransDetail.Rows(0)("TableID"))


        hospitalOrderData.PrintDateTime = printDateTime
        hospitalOrderData.SaleDate = dtTransDetail.Rows(0)("SaleDate")
        hospitalOrderData.ReprintHeader = reprintHeader

        If dtZoneName.Rows.Count = 0 Then
            hospitalOrderData.RoomName = ""
            hospitalOrderData.ZoneName = ""
        Else
            ' DBNull is replaced in the row itself before assignment, because converting DBNull to
            ' String throws.
            If IsDBNull(dtZoneName.Rows(0)("TableName")) Then
                dtZoneName.Rows(0)("TableName") = ""
            End If
            If IsDBNull(dtZoneName.Rows(0)("ZoneName")) Then
                dtZoneName.Rows(0)("ZoneName") = ""
            End If

            hospitalOrderData.RoomName = dtZoneName.Rows(0)("TableName")
            hospitalOrderData.ZoneName = dtZoneName.Rows(0)("ZoneName")
        End If

        If dtMemberDiscount.Rows.Count = 0 Then
            hospitalOrderData.MemberCode = ""
            hospitalOrderData.MemberFirstName = ""
            hospitalOrderData.MemberLastName = ""
            hospitalOrderData.MemberBirthDay = Nothing
            hospitalOrderData.MemberReligion = "N/A"

        Else
            If IsDBNull(dtMemberDiscount.Rows(0)("MemberCode")) Then
                dtMemberDiscount.Rows(0)("MemberCode") = ""
            End If
            If IsDBNull(dtMemberDiscount.Rows(0)("MemberFirstName")) Then
                dtMemberDiscount.Rows(0)("MemberFirstName") = ""
            End If
            If IsDBNull(dtMemberDiscount.Rows(0)("MemberLastName")) Then
                dtMemberDiscount.Rows(0)("MemberLastName") = ""
            End If

            hospitalOrderData.MemberCode = dtMemberDiscount.Rows(0)("MemberCode")
            hospitalOrderData.MemberFirstName = dtMemberDiscount.Rows(0)("MemberFirstName")
            hospitalOrderData.MemberLastName = dtMemberDiscount.Rows(0)("MemberLastName")

            If Not IsDBNull(dtMemberDiscount.Rows(0)("MemberBirthDay")) Then
                hospitalOrderData.MemberBirthDay = dtMemberDiscount.Rows(0)("MemberBirthDay")
            Else
                hospitalOrderData.MemberBirthDay = Nothing
            End If


            ' Age is measured at the sale date, not the print date. CalculateAgeFromBirthDay fills
            ' intY, intM and intD, giving text such as "34 Y 2 M 5 D".
            If hospitalOrderData.MemberBirthDay = Nothing Then
                hospitalOrderData.MemberAge = "-"
            Else
                Dim intD, intM, intY As Integer
                CalculateAgeFromBirthDay(hospitalOrderData.SaleDate, hospitalOrderData.MemberBirthDay, intY, intM, intD)
                hospitalOrderData.MemberAge = intY & " Y " & intM & " M " & intD & " D"
            End If


            ' The dtZoneName variable is reused here to hold the member's religion rows.
            dtZoneName = JobOrderSQL.GetMemberReligionForHospital(clsVariable.POSDBUtil, clsVariable.POSConn, dtTransDetail.Rows(0)("MemberDiscountID"))

            If dtZoneName.Rows.Count = 0 Then
                hospitalOrderData.MemberReligion = ""

            Else
                If IsDBNull(dtZoneName.Rows(0)("OptionName")) Then
                    dtZoneName.Rows(0)("OptionName") = ""
                End If

                hospitalOrderData.MemberReligion = dtZoneName.Rows(0)("OptionName")

            End If

            ' An empty religion, whether from no rows or an empty OptionName, becomes "N/A", the
            ' same as when there is no member.
            If hospitalOrderData.MemberReligion = "" Then
                hospitalOrderData.MemberReligion = "N/A"
            End If

        End If

        dtComponent = New DataTable
        dtUdOption = New DataTable

        ' Gets the order rows. dtComponent and dtUdOption are passed as empty tables, and the
        ' Select calls below read their rows.
        dtResult = JobOrderSQL.GetOrderForPrintToHospital(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, groupOfOrderID, isFrontTable, dtComponent, dtUdOption)

        Dim i, j, k, l As Integer
        Dim hospitalMealOrder As JobOrderHospitalMeal_Data
        Dim rowComponent(), rowOrder() As DataRow
        Dim productSetName, productSetDesp, deptName As String
        Dim wordSeperateByLine() As String
        Dim keyValueOfMealDetail As String

        Dim totalCaloriesForMeal As Decimal
        Dim hasTotalCaloriesOfMeal As Boolean

        ' First pass. Each unprocessed flexible product-set row becomes one meal. Its components
        ' are the dtComponent rows whose OrderLinkID equals the set row's OrderDetailID. Each
        ' component's unprocessed dtResult rows become that meal's order lines.
        For i = 0 To dtResult.Rows.Count - 1
            If (dtResult.Rows(i)("ProductSetType") = ProductSetType.Flexible) And dtResult.Rows(i)("AlreadyProcess") = 0 Then
                'DataRow in Meal

                dtProductSet = JobOrderSQL.GetProductSetFromFlexibleProductForHospital(clsVariable.POSDBUtil, clsVariable.POSConn, dtResult.Rows(i)("ProductID"))
                ' The set name comes from the set lookup, or is empty when that lookup returns no
                ' row.
                If dtProductSet.Rows.Count <> 0 Then
                    productSetName = dtProductSet.Rows(0)("ProductName")
                Else
                    productSetName = ""
                End If

                If IsDBNull(dtResult.Rows(i)("ProductDesp")) Then
                    dtResult.Rows(i)("ProductDesp") = ""
                End If

                productSetDesp = dtResult.Rows(i)("ProductDesp")

                deptName = dtResult.Rows(i)("ProductDeptName")

                If IsDBNull(dtResult.Rows(i)("Comment")) Then
                    dtResult.Rows(i)("Comment") = ""
                End If

                If IsDBNull(dtResult.Rows(i)("PrinterName")) Then
                    dtResult.Rows(i)("PrinterName") = ""
                End If

                hospitalMealOrder = JobOrderHospitalMeal_Data.NewHospitalMealDetail(dtResult.Rows(i)("PrinterID"), dtResult.Rows(i)("PrinterName"), productSetName, productSetDesp, deptName, dtResult.Rows(i)("Comment"))

                ' The calorie sum and its flag are reset for each meal.
                totalCaloriesForMeal = 0.0!
                hasTotalCaloriesOfMeal = False

                ' The numeric ids are concatenated into a DataTable.Select filter expression.
                keyValueOfMealDetail = _
                    "TransactionID = " & transID & " AND ComputerID = " & transComID & " AND OrderLinkID = " & dtResult.Rows(i)("OrderDetailID")
                rowComponent = dtComponent.Select(keyValueOfMealDetail)
                For j = 0 To rowComponent.Length - 1
                    'Component Based on PrintingOrder
                    keyValueOfMealDetail = _
                        "TransactionID = " & transID & " AND ComputerID = " & transComID & " AND OrderDetailID = " & rowComponent(j)("OrderDetailID") & " AND AlreadyProcess = 0 "
                    ' Filtering on AlreadyProcess = 0 means a row reached through more than one
                    ' component is added only once.
                    rowOrder = dtResult.Select(keyValueOfMealDetail)
                    For k = 0 To rowOrder.Length - 1

                        'Move LongWord to Next Line
                        If IsDBNull(rowOrder(k)("ProductName")) Then
                            ' """" is a one-character string holding a double quote, so a null
                            ' name prints as that single character.
                            rowOrder(k)("ProductName") = """"
                        End If

                        ' Wraps the name with a throwaway 1x1 bitmap's Graphics for measuring, to
                        ' the same span the body uses (x 45 to 205). Every wrapped piece counts
                        ' toward the five-lines-per-page limit.
                        wordSeperateByLine = PrintUtilNET.PritUtilNET.TextArrayForMultilpleLine(Graphics.FromImage(New Bitmap(1, 1)), clsUtilData.POSJobOrderDetailFont, rowOrder(k)("ProductName"), HOSPITAL_BODY_START_PRODUCTNAME_XPOS, HOSPITAL_ENDBODY_XPOS)
                        'Print using Array that store from previous step
                        For l = 0 To wordSeperateByLine.Length - 1
                            ' Only the first piece carries the amount; the rest get -99 so the
                            ' layouts leave amount blank. A name wrapping into two pieces with
                            ' amount 2 gives ("part1", 2) and ("part2", -99).
                            If l = 0 Then
                                hospitalMealOrder.OrderList.Add(JobOrderHospitalOrder_Data.NewHospitalOrder(wordSeperateByLine(l), rowOrder(k)("Amount")))
                            Else
                                hospitalMealOrder.OrderList.Add(JobOrderHospitalOrder_Data.NewHospitalOrder(wordSeperateByLine(l), -99))
                            End If
                        Next

                        ' The row is marked processed so neither a later meal nor the "Other" pass
                        ' adds it again.
                        rowOrder(k)("AlreadyProcess") = 1

                    Next

                    'Find Calories
                    keyValueOfMealDetail = _
                    "TransactionID = " & transID & " AND ComputerID = " & transComID & " AND OrderDetailID = " & rowComponent(j)("OrderDetailID")

                    ' The meal's calories are the sum of TotalCalorie over the option rows of all
                    ' its components. The flag is set when any row exists, so a real total of 0
                    ' still prints 0 rather than "-".
                    rowOrder = dtUdOption.Select(keyValueOfMealDetail)

                    If rowOrder.Length > 0 Then
                        hasTotalCaloriesOfMeal = True
                    End If
                    For k = 0 To rowOrder.Length - 1
                        totalCaloriesForMeal += rowOrder(k)("TotalCalorie")
                    Next

                Next

                If hasTotalCaloriesOfMeal Then
                    hospitalMealOrder.TotalCalorie = totalCaloriesForMeal
                Else
                    ' -1 is the sentinel that both layouts print as "-".
                    hospitalMealOrder.TotalCalorie = -1
                End If
                ' The set row itself is marked processed so the loop does not start a second meal
                ' from it.
                dtResult.Rows(i)("AlreadyProcess") = 1

                hospitalOrderData.MealList.Add(hospitalMealOrder)
            End If
        Next


        '#For Other Option
        productSetName = "Other"
        productSetDesp = ""
        deptName = "Other"

        ' Second pass. Unprocessed rows with ProductSetType 0 go into a single "Other" meal, one
        ' unwrapped line each. Each matching row overwrites PrinterID and PrinterName, so the last
        ' such row decides the printer.
        hospitalMealOrder = JobOrderHospitalMeal_Data.NewHospitalMealDetail(0, "", productSetName, productSetDesp, deptName, "")
        For i = 0 To dtResult.Rows.Count - 1
            If (dtResult.Rows(i)("ProductSetType") = 0) And dtResult.Rows(i)("AlreadyProcess") = 0 Then
                If IsDBNull(dtResult.Rows(i)("ProductName")) Then
                    dtResult.Rows(i)("ProductName") = """"
                End If

                hospitalMealOrder.OrderList.Add(JobOrderHospitalOrder_Data.NewHospitalOrder(dtResult.Rows(i)("ProductName"), dtResult.Rows(i)("Amount")))
                If IsDBNull(dtResult.Rows(i)("PrinterName")) Then
                    dtResult.Rows(i)("PrinterName") = ""
                End If

                hospitalMealOrder.PrinterID = dtResult.Rows(i)("PrinterID")
                hospitalMealOrder.PrinterName = dtResult.Rows(i)("PrinterName")

                dtResult.Rows(i)("AlreadyProcess") = 1
            End If
        Next

        ' The "Other" meal is added only when it has lines, so it never prints an empty page.
        If hospitalMealOrder.OrderList.Count > 0 Then
            hospitalOrderData.MealList.Add(hospitalMealOrder)
        End If

        Return hospitalOrderData
    End Function
    ''' <summary>
    ''' Prints the slips and, when fromJobOrderInDB is True, moves the print rows to their final
    ''' table. It returns False if printing throws, or if the move fails on its fourth attempt;
    ''' otherwise it returns True.
    ''' </summary>
    Public Function PrintJobOrderHospitalToPrinter(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByVal groupOfOrderID As String, ByVal isFrontTable As Boolean, ByVal printDateTime As Date, ByVal reprintHeader As String, ByVal groupOfPrintNoForPrintJobOrderInDB As String, ByVal fromJobOrderInDB As Boolean) As Boolean
        hospitalPrintProperty = JobOrderHospitalPrintProperty_Data.SetJobOrderHospitalFormProperty(GetProgramPropertyTextValue(FrontUtil.clsUtilData.POSProgramPropertyList, 140, ""))

        ' Stored in the module field so the PrintPage handler can read it.
        printJobOrderHospitalData = PrepareJobOrderHospitalDetail(clsVariable, transID, transComID, groupOfOrderID, reprintHeader, isFrontTable, printDateTime)

        Dim tran As MySql.Data.MySqlClient.MySqlTransaction
        Dim hospitalMealOrderData As JobOrderHospitalMeal_Data

        Dim intMoveJobOrderDetailToRealTableRetry As Integer
        Dim currentDateTimeForMySQL As String
        Dim bolRetryMoveData As Boolean
        Dim strLogForMoveJobOrderDetailToRealTable As String
        Dim sqlExp As Exception

        Dim hasAlreadyPrint As Boolean

        Dim strError As String

        Dim currentPrinterName As String = ""

        Try

            ' Each copy restarts the cursor and sets the printer ID to -1, so the first meal
            ' always goes through printer selection.
            For iPrintCopy = 0 To hospitalPrintProperty.NoCopy - 1

                '#NoCopy
                hospital_currentPrinterID = -1
                hospital_currentPrintMealIndex = 0
                hospital_currentPrintOrderIndex = 0
                currentPrinterName = ""

                hasAlreadyPrint = False
                ' Each Print call runs page events until HasMorePages is False. Vertical paper
                ' prints one page per call, while horizontal paper continues through consecutive
                ' meals on the same printer. The loop ends once the cursor passes the last meal.
                Do While hospital_currentPrintMealIndex < printJobOrderHospitalData.MealList.Count
                    '#LoopProductSet (Group Only Not Infinitely )
                    hospitalMealOrderData = printJobOrderHospitalData.MealList(hospital_currentPrintMealIndex)

                    ' A printer switch happens only when this meal's PrinterID differs from the
                    ' previous group's. Meals are taken in list order.
                    If hospital_currentPrinterID <> hospitalMealOrderData.PrinterID Then
                        currentPrinterName = hospitalMealOrderData.PrinterName
                        pdocJobOrderHospital.PrinterSettings.PrinterName = currentPrinterName
                        ' If the named printer is invalid, the message is shown unless the run
                        ' came from the print manager. The error is logged to the database and the
                        ' log file, and printing falls back to the default printer.
                        If pdocJobOrderHospital.PrinterSettings.IsValid = False Then
                            '#CheckPrinter
                            strError = FrontUtil.POSLanguageFunction.GetLanguageText(25, 2, "ไม่สามารถพิมพ์รายการไปยังเครื่อง ") & " " & currentPrinterName & " " & FrontUtil.POSLanguageFunction.GetLanguageText(25, 5, "ได้ โปรแกรมทำการพิมพ์ผ่านเครื่อง Default")
                            If clsVariable.FromPrintManager = False Then
                                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(strError, FrontUtil.POSLanguageFunction.GetLanguageText(25, 4, "ไม่พบเครื่องพิมพ์"), MessageBoxIcon.Exclamation)
                            End If

                            POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, strError)
                            FrontUtil.clsUtilData.WriteJobOrderToLogFile(strError, "", clsVariable.LogFileExtName)
                            currentPrinterName = PrintUtilNET.PritUtilNET.PrintDocumentDefaultPrinter(pdocJobOrderHospital.PrinterSettings)
                            pdocJobOrderHospital.PrinterSettings.PrinterName = currentPrinterName
                            hasAlreadyPrint = False


                            strError = hospitalMealOrderData.PrinterName & " To " & currentPrinterName
                            clsUtilData.WriteJobOrderToLogFile("Set Printer From " & strError, "", clsVariable.LogFileExtName)

                        Else
                            hasAlreadyPrint = True
                        End If
                        ' The document name is formed as transaction:computer:printer:this POS
                        ' computer ID.
                        pdocJobOrderHospital.DocumentName = transID & ":" & transComID & ":" & hospitalMealOrderData.PrinterID & ":" & clsUtilData.POSComputerID
                        hospital_currentPrinterID = hospitalMealOrderData.PrinterID

                    End If

                    ' StandardPrintController prints without the default printing-status dialog.
                    pdocJobOrderHospital.PrintController = New Drawing.Printing.StandardPrintController
                    ' Print runs the page events before returning, so the cursor has already been
                    ' advanced when the loop condition is tested again.
                    pdocJobOrderHospital.Print()

                Loop

            Next

        Catch ex As Exception
            strError = "Error At PrintJobOrderFromDBToPrinter Function. JobOrderComputerID = " & clsUtilData.POSComputerID & _
                           ", TransactionID = " & transID & ", ComputerID = " & transComID & ", GroupOfOrder IN (" & groupOfOrderID & "), " & _
                           "CurrentPrinterName = " & currentPrinterName & vbLf & ex.ToString
            If clsVariable.FromPrintManager = False Then
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(strError, "POSPrintJobOrder Error", MessageBoxIcon.Error)
            End If

            POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, strError)
            FrontUtil.clsUtilData.WriteJobOrderToLogFile(strError, "", clsVariable.LogFileExtName)

            Return False
        End Try

        ' The server time is read once, so every retry stamps the rows with the same moved time.
        If fromJobOrderInDB = True Then
            currentDateTimeForMySQL = FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))

            bolRetryMoveData = False
            intMoveJobOrderDetailToRealTableRetry = 0
            ' Each failure rolls back, increments the count and logs it. Counts 1 to 3 retry, and
            ' the fourth failure returns False, so at most four attempts are made. Printing has
            ' already finished at this point.
            Do While bolRetryMoveData = False
                ' Serializable isolation keeps the move from interleaving with other sessions
                ' touching the same rows.
                tran = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
                Try

                    JobOrderSQL.MovePrintJobOrderDetailToRealTable(clsVariable.POSDBUtil, clsVariable.POSConn, tran, _
                                                                                   clsVariable.dtPrintJobOrderField, transID, transComID, _
                                                                                   groupOfPrintNoForPrintJobOrderInDB, FormatDateTimeForMySQL(printDateTime), currentDateTimeForMySQL, _
                                                                                   clsUtilData.POSComputerID, PrintJobOrderDetail_Data.ItemPrintStatus.Removed)

                    tran.Commit()
                    bolRetryMoveData = True

                Catch ex As Exception
                    intMoveJobOrderDetailToRealTableRetry += 1

                    tran.Rollback()
                    strLogForMoveJobOrderDetailToRealTable = "Error At Move PrintJobOrder Data To Real Table. JobOrderComputerID = " & clsUtilData.POSComputerID & _
                        ", TransactionID = " & transID & ", ComputerID = " & transComID & ", OrderID IN (" & groupOfOrderID & ") #Retry " & intMoveJobOrderDetailToRealTableRetry & vbLf & ex.ToString
                    POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, strLogForMoveJobOrderDetailToRealTable)

                    If intMoveJobOrderDetailToRealTableRetry > 3 Then
                        Return False
                    End If
                End Try
            Loop
        End If

        Return True
    End Function
    ''' <summary>
    ''' Draws one page from the module's data and cursor. It forces portrait, sets millimetre units,
    ''' and picks the layout from PaperAlignment. It then decides whether the same Print call should
    ''' continue.
    ''' </summary>
    Private Sub pdocJobOrderHospital_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles pdocJobOrderHospital.PrintPage
        Try
            ' Forces the document's default back to portrait; the vertical layout draws its
            ' rotated text on this portrait page.
            If pdocJobOrderHospital.DefaultPageSettings.Landscape = True Then
                '#PR1.DefaultPageSetting
                pdocJobOrderHospital.DefaultPageSettings.Landscape = False
            End If

            ' Millimetre units make every layout constant and literal in this module a distance in
            ' millimetres.
            e.Graphics.PageUnit = GraphicsUnit.Millimeter
            With hospitalPrintProperty
                Select Case .PaperAlignment
                    Case JobOrderHospitalPrintProperty_Data.PaperAlignmentForm.VerticalAlign

                        PrintJobOrderFormHospital_VerticalPaper(e.Graphics, printJobOrderHospitalData, hospital_currentPrintMealIndex, hospital_currentPrintOrderIndex)

                        DrawFormLineForHospitalForm_VerticalPaper(e.Graphics, Color.Black)

                        ' The vertical layout always ends the Print call after one page. The outer
                        ' loop's next Print re-checks the printer for the following meal.
                        e.HasMorePages = False

                    Case Else
                        PrintJobOrderFormHospital(e.Graphics, printJobOrderHospitalData, hospital_currentPrintMealIndex, hospital_currentPrintOrderIndex)

                        DrawFormLineForHospitalForm(e.Graphics, Color.Black)

                        ' Stops when all meals are printed, or when the next meal needs a
                        ' different printer, so that printer switch happens in the outer loop.
                        If hospital_currentPrintMealIndex >= printJobOrderHospitalData.MealList.Count Then
                            '#ChkIsNextMeal
                            e.HasMorePages = False

                        ElseIf printJobOrderHospitalData.MealList(hospital_currentPrintMealIndex).PrinterID <> hospital_currentPrinterID Then
                            '#ChkNextMealIsNeOtherPrinter
                            e.HasMorePages = False
                        Else
                            e.HasMorePages = True

                        End If

                End Select

            End With

        Catch ex As Exception
            ' Rethrown to the Print caller, where PrintJobOrderHospitalToPrinter's Catch logs it
            ' and returns False.
            Throw ex
        End Try

    End Sub

End Module
