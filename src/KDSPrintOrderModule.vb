' Prints KDS order slips onto a Graphics surface by moving a running y position down through
' PritUtilNET helpers, each of which either returns or updates that position. KDS_PrintOrder finds
' the first list entry's sale mode in POSKDSSaleModeProperty to pick a layout and decide on
' order-number barcodes. It then hands the list to one of two layout routines. The InOut layout
' prints either one summary slip for the whole list or one block per entry, with a name column
' beside a logo and time column. The other layout prints a centred table heading followed by every
' product. Both layouts share the comment and barcode helpers. A separate routine removes rows
' with certain KDSStatus values from a DataTable in place.
Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Data.SqlClient
Imports PrintUtilNET
Imports PrintUtilNET.PritUtilNET
Imports POSDBSQLFront.POSDBSQLClass
Imports FrontUtil.clsUtilData
Imports pRoMiSeUtil.pRoMiSeUtil
Imports POSDBSQLFront.POSUtilSQL
Imports POSTypeClass.POSJobOrderTypeClass
Imports POSOrderProcessSQL.JobOrderSQL

Module KDSPrintOrderModule

    ''' <summary>
    ''' Only the first entry's SaleMode is looked up, and the whole list is printed with the layout
    ''' chosen for it.
    ''' </summary>
    Public Sub KDS_PrintOrder(ByVal clsVariable As ClassGlobalVariable, _
                              ByVal e As Graphics, _
                              ByVal marginLeft As Integer, _
                              ByVal marginRight As Integer, _
                              ByVal jobOrderProperty As JobOrderProperty_Data, _
                              ByVal kdsPrintOrderList As List(Of KDSDetailForPrint_Data))

        ' Returning here keeps the lookup below from indexing element 0 of an empty list.
        If kdsPrintOrderList.Count = 0 Then Exit Sub

        ' Both defaults are 0. With no matching sale-mode row, or a failed read, the InOut layout
        ' is used and no barcodes are printed.
        Dim isPrintKDSOrderNo As Integer = 0
        Dim kdsPrintForm As Integer = 0
        Dim i As Integer
        For i = 0 To POSKDSSaleModeProperty.Rows.Count - 1
            ' The first row whose SaleMode matches decides the settings, because the Exit For
            ' inside the Try stops the search.
            If POSKDSSaleModeProperty.Rows(i)("SaleMode") = kdsPrintOrderList(0).SaleMode Then
                ' If a cast throws, for example on a DBNull cell, the error is swallowed and Exit
                ' For is skipped. The loop then keeps looking at later rows, and any value already
                ' assigned stays.
                Try
                    kdsPrintForm = POSKDSSaleModeProperty.Rows(i)("KDSPrintForm")
                    ' The column check lets a sale-mode table without IsPrintKDSOrderNo still
                    ' work, and barcode printing stays off.
                    If POSKDSSaleModeProperty.Columns.Contains("IsPrintKDSOrderNo") Then
                        isPrintKDSOrderNo = POSKDSSaleModeProperty.Rows(i)("IsPrintKDSOrderNo")
                    End If
                    Exit For
                Catch ex As Exception
                End Try
            End If
        Next

        ' Only the value 1 selects the table-and-product layout. Zero and every other value fall
        ' through to the InOut layout.
        Select Case kdsPrintForm
            Case 1
                KDS_PrintOrder_OnlyTableAndProductNameForm(clsVariable, e, marginLeft, marginRight, jobOrderProperty, isPrintKDSOrderNo, kdsPrintOrderList)

            Case Else
                KDS_PrintOrder_InOutForm(clsVariable, e, marginLeft, marginRight, jobOrderProperty, isPrintKDSOrderNo, kdsPrintOrderList)
        End Select

    End Sub

    ''' <summary>
    ''' Prints either one summary slip, when the first entry has IsForPrintSummary set, or one
    ''' stacked block per entry. The local y starts at 0, so drawing begins at the top of the
    ''' Graphics surface.
    ''' </summary>
    Public Sub KDS_PrintOrder_InOutForm(ByVal clsVariable As ClassGlobalVariable, _
                              ByVal e As Graphics, _
                              ByVal marginLeft As Integer, _
                              ByVal marginRight As Integer, _
                              ByVal jobOrderProperty As JobOrderProperty_Data, _
                              ByVal isPrintKDSOrderNo As Integer, _
                              ByVal kdsPrintOrderList As List(Of KDSDetailForPrint_Data))

        ' With this flag False, the summary header's name column spans the full width, and the
        ' IN/OUT/KT time block is printed only in the per-entry branch.
        Dim isPrintKDSForm As Boolean = False 'C2958.out.in.kt.config
        ' With this flag True, each product is printed as amount plus name on one line rather than
        ' through CreateStringForPrintProductNameToKitchen.
        Dim isShowFullProductNameInOrderList As Boolean = True 'C8779 Show full product name

        ' Repeats the empty-list guard for callers that reach this layout directly rather than
        ' through KDS_PrintOrder.
        If kdsPrintOrderList.Count = 0 Then Exit Sub

        Dim timeStartXPos As Single
        Dim x2 As Single
        Dim marginLeftForOutIn As Single

        Dim isImageAvail As Boolean

        Dim productName, seatname, strLine As String
        Dim strFirstLine As String
        Dim currentDateTime As Date

        Dim x, y, y1 As Single
        Dim i, j As Integer

        Dim kdsOrder As KDSDetailForPrint_Data
        Dim leftColumnBottomY As Single
        Dim imgFile As String
        Dim logoImage As Image
        Dim drKDSSaleMode() As DataRow
        Dim isPrintBySaleModeType As Boolean

        ' The left 3/5 holds the names and the rest the logo and times; the labels fill the next
        ' 1/6. With margins 0 and 300: 180 here, timeStartXPos = 180 + 50 = 230, times from 230 to 300.
        marginLeftForOutIn = (3 * (marginRight - marginLeft) / 5)
        ' The time values start one sixth of the page width to the right of the name column,
        ' leaving that band for the IN, OUT and KT labels.
        timeStartXPos = marginLeftForOutIn + (marginRight - marginLeft) / 6
        ' Reprints get a right-aligned header stamped with the server's clock rather than the
        ' local machine's, so every terminal shows the same time source.
        If kdsPrintOrderList(0).ForPrintType = KDSDetailForPrint_Data.KDSPrintType.RePrintKDS Or _
            kdsPrintOrderList(0).ForPrintType = KDSDetailForPrint_Data.KDSPrintType.RePrintSummary Then
            currentDateTime = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
            strLine = Format(currentDateTime, StringFormat_PrintReceiptTime)
            strLine = "Reprint Order " & strLine
            PritUtilNET.PrintRight(e, POSJobOrderDetailFont, strLine, marginRight, marginRight - marginLeft, y)
            y = PritUtilNET.NextLine(e, POSJobOrderDetailFont, y)
        End If

        ' In the summary slip, the header fields come from the first entry and the product lines
        ' come from every entry in the list.
        If kdsPrintOrderList(0).IsForPrintSummary Then
            x = marginLeft
            x2 = marginRight
            kdsOrder = kdsPrintOrderList(0)

            'Find summary

            strLine = "### Summary ###"
            PritUtilNET.PrintInCenter(e, POSJobOrderDetailFont, strLine, x, x2, y)
            ' y1 records the top of the header band, so the right-hand logo column can be rewound
            ' to the same height as the left-hand name column.
            y1 = PritUtilNET.NextLine(e, POSJobOrderDetailFont, y)
            y = y1

            x = marginLeft
            If isPrintKDSForm = False Then
                x2 = marginRight
            Else
                x2 = marginLeftForOutIn
            End If
            strLine = kdsOrder.SaleModeName
            PritUtilNET.PrintLeft(e, POSJobOrderDetailFont, strLine, x, x2 - x, y)
            y = PritUtilNET.NextLine(e, POSJobOrderDetailFont, y)

            isPrintBySaleModeType = False
            If isPrintBySaleModeType = False Then
                strLine = kdsOrder.DisplayTableName
                ' The process ID is appended only when the column exists, the sale-mode row has
                ' DisplayProcessIDInHeader = 1, and the ID is above 1. For example, table "T5"
                ' with process 2 prints "T5 - 2".
                If POSKDSSaleModeProperty.Columns.Contains("DisplayProcessIDInHeader") Then
                    drKDSSaleMode = POSKDSSaleModeProperty.Select("SaleMode = " & kdsOrder.SaleMode)
                    If drKDSSaleMode.Length > 0 AndAlso drKDSSaleMode(0)("DisplayProcessIDInHeader") = 1 AndAlso kdsOrder.KDSProcessID > 1 Then
                        strLine = strLine & " - " & kdsOrder.KDSProcessID
                    End If
                End If
                PritUtilNET.PrintLeft(e, POSJobOrderTransactionNameFont, strLine, x, x2 - x, y)
                y = PritUtilNET.NextLine(e, POSJobOrderTransactionNameFont, y)
                'S45241
                strLine = GetTransactionNameForPrintKDS(clsVariable.POSDBUtil, clsVariable.POSConn, kdsOrder.TransactionID, kdsOrder.ComputerID)

                ' The name is skipped when it equals the table name already printed or is blank.
                ' Otherwise only the first non-blank part is printed; for example, " : Smith : x"
                ' prints "Smith".
                If strLine <> kdsOrder.DisplayTableName Then
                    If Trim(strLine) <> "" Then

                        Dim tmpArray() As String = Split(strLine, ":")
                        For i = 0 To tmpArray.Length - 1
                            strLine = Trim(tmpArray(i))
                            If strLine <> "" Then
                                PritUtilNET.PrintLeft(e, POSJobOrderDetailFont, strLine, x, x2 - x, y)
                                y = NextLine(e, POSJobOrderDetailFont, y)
                                Exit For
                            End If
                        Next
                    End If
                End If

            Else
                ' Sale modes 2, 3 and 5 print the table name in the detail font, then the first
                ' non-blank transaction-name part. Other modes leave a header-height gap and print
                ' the table name in the transaction-name font.
                Select Case kdsOrder.SaleMode
                    Case 2, 3, 5
                        strLine = kdsOrder.DisplayTableName
                        PritUtilNET.PrintLeft(e, POSJobOrderDetailFont, strLine, x, x2 - x, y)
                        y = PritUtilNET.NextLine(e, POSJobOrderDetailFont, y)
                        'S45241
                        strLine = GetTransactionNameForPrintKDS(clsVariable.POSDBUtil, clsVariable.POSConn, kdsOrder.TransactionID, kdsOrder.ComputerID)

                        Dim tmpArray() As String = Split(strLine, ":")
                        For i = 0 To tmpArray.Length - 1
                            strLine = Trim(tmpArray(i))
                            If strLine <> "" Then
                                PritUtilNET.PrintLeft(e, POSJobOrderDetailFont, strLine, x, x2 - x, y)
                                y = NextLine(e, POSJobOrderDetailFont, y)
                                ' The jump leaves the loop after the first printed part, in the
                                ' same way as the Exit For used in the other branches.
                                GoTo EndOfTransactionName
                            End If
                        Next
EndOfTransactionName:

                    Case Else
                        y = NextLine(e, POSJobOrderHeaderFont, y)

                        strLine = kdsOrder.DisplayTableName
                        PritUtilNET.PrintLeft(e, POSJobOrderTransactionNameFont, strLine, x, x2 - x, y)
                        y = NextLine(e, POSJobOrderTransactionNameFont, y)
                End Select


            End If

            ' Saves where the name column ended, then rewinds to y1 so the logo is drawn beside
            ' the names instead of below them.
            leftColumnBottomY = y
            y = y1

            x = marginLeftForOutIn
            x2 = marginRight

            'Printing image
            'Check with print logo or not
            isImageAvail = False
            ' The logo file is picked by sale mode, for example KDSSaleMode2.png, with a .jpg of
            ' the same name as the fallback when no .png exists.
            imgFile = Application.StartupPath & Path.DirectorySeparatorChar & "Resources\JobOrderAndKDS" & Path.DirectorySeparatorChar & "KDSSaleMode" & kdsOrder.SaleMode & ".png"
            If Not IO.File.Exists(imgFile) Then
                imgFile = Application.StartupPath & Path.DirectorySeparatorChar & "Resources\JobOrderAndKDS" & Path.DirectorySeparatorChar & "KDSSaleMode" & kdsOrder.SaleMode & ".jpg"
            End If

            If IO.File.Exists(imgFile) Then
                ' An unreadable or corrupt image file is treated the same as a missing one, and
                ' the slip falls back to blank lines.
                Try
                    logoImage = Image.FromFile(imgFile)
                    isImageAvail = True
                Catch ex As Exception
                    isImageAvail = False
                    logoImage = Nothing
                End Try
            Else
                isImageAvail = False
                logoImage = Nothing
            End If
            If isImageAvail Then
                ' The logo is fitted between y and y + 20. It is disposed right after drawing
                ' because Image.FromFile keeps the file open until the image is disposed.
                y = PritUtilNET.PrintImage(e, x, x2, y, y + 20, logoImage)
                logoImage.Dispose()
            Else
                ' Without a logo, two header-font lines hold the space, so the sections below
                ' start at a similar height.
                y = PritUtilNET.NextLine(e, POSJobOrderHeaderFont, y)
                y = PritUtilNET.NextLine(e, POSJobOrderHeaderFont, y)
            End If

            ' Labels go in the band from marginLeftForOutIn to timeStartXPos. y is then rewound to
            ' y1 so each value prints on the same line as its label, from timeStartXPos to the
            ' right margin.
            If isPrintKDSForm Then
                x = marginLeftForOutIn
                x2 = timeStartXPos
                y1 = y
                strLine = "IN"
                PritUtilNET.PrintLeft(e, POSJobOrderHeaderFont, strLine, x, x2 - x, y)
                y = PritUtilNET.NextLine(e, POSJobOrderHeaderFont, y)
                strLine = "OUT"
                PritUtilNET.PrintLeft(e, POSJobOrderHeaderFont, strLine, x, x2 - x, y)
                y = PritUtilNET.NextLine(e, POSJobOrderHeaderFont, y)
                strLine = "KT"
                PritUtilNET.PrintLeft(e, POSJobOrderHeaderFont, strLine, x, x2 - x, y)
                y = PritUtilNET.NextLine(e, POSJobOrderHeaderFont, y)
                y = y1

                x = x2
                x2 = marginRight
                ' A Date compared with Nothing matches its default value, so a start time that was
                ' never set prints as "--".
                If kdsOrder.KDSStartTime = Nothing Then
                    strLine = "--"
                Else
                    strLine = Format(kdsOrder.KDSStartTime, StringFormat_Time)
                End If
                PritUtilNET.PrintLeft(e, POSJobOrderDetailFont, strLine, x, x2 - x, y)
                y = PritUtilNET.NextLine(e, POSJobOrderDetailFont, y)


                If kdsOrder.KDSFinishTime = Nothing Then
                    strLine = "--"
                Else
                    strLine = Format(kdsOrder.KDSFinishTime, StringFormat_Time)
                End If
                PritUtilNET.PrintLeft(e, POSJobOrderDetailFont, strLine, x, x2 - x, y)
                y = PritUtilNET.NextLine(e, POSJobOrderDetailFont, y)


                ' -1 marks a missing processing time and prints "--". Otherwise the value is
                ' printed with two quote marks appended; for example, 12 prints as 12''.
                If kdsOrder.ProcessMinute = -1 Then
                    strLine = "--"
                Else
                    strLine = kdsOrder.ProcessMinute & "''"
                End If
                PritUtilNET.PrintLeft(e, POSJobOrderDetailFont, strLine, x, x2 - x, y)
                y = PritUtilNET.NextLine(e, POSJobOrderDetailFont, y, 0.5)

            End If

            x = marginLeft
            x2 = marginRight

            ' The dotted rule must clear the lower of the two columns, whether that is the names
            ' on the left or the logo and times on the right.
            If leftColumnBottomY > y Then
                y = leftColumnBottomY
            End If
            y = PritUtilNET.PrintDotLineAcrossPage(e, POSJobOrderDetailFont, x, x2, y)

            strFirstLine = ""
            j = 0
            ' The For Each reuses kdsOrder, so after the loop it holds the last entry, which
            ' supplies the staff name and date in the footer.
            For Each kdsOrder In kdsPrintOrderList
                If kdsOrder.ProductHeader <> "" Then
                    ' A header line is printed whenever ProductHeader or OrderLinkID differs from
                    ' the previous printed header. For example, headers A, A, B on one link print
                    ' A once and B once, while the same header on a new link is printed again. j
                    ' starts at 0.
                    If strFirstLine <> kdsOrder.ProductHeader Or j <> kdsOrder.OrderLinkID Then
                        strLine = kdsOrder.ProductHeader
                        PritUtilNET.PrintLeft(e, POSJobOrderDetailFont, strLine, x, x2 - x, y)
                        y = NextLine(e, POSJobOrderDetailFont, y)

                        strFirstLine = kdsOrder.ProductHeader
                        j = kdsOrder.OrderLinkID
                    End If
                End If

                'C8779 Show full product name
                If isShowFullProductNameInOrderList = False Then
                    ' In this path the amount and the name (with seat) are handed to
                    ' CreateStringForPrintProductNameToKitchen. Each line it returns is printed
                    ' with wrapping.
                    productName = Format(kdsOrder.Amount, StringFormat_Amount)

                    Select Case kdsOrder.ProductSetType
                        ' Products whose ProductSetType is -6 or -1 are indented by three spaces.
                        Case -6, -1
                            productName = "   " & productName
                    End Select

                    seatname = kdsOrder.ProductName
                    If kdsOrder.SeatNo <> "" Then
                        seatname = seatname & "(" & kdsOrder.SeatNo & ")"
                    End If


                    Dim prStr() As String
                    ReDim prStr(-1)
                    prStr = CreateStringForPrintProductNameToKitchen(productName, seatname)
                    For i = 0 To prStr.Length - 1
                        y = PritUtilNET.PrintAcrossPage(e, POSJobOrderDetailFont, prStr(i), x, x2, y)
                    Next
                Else
                    ' The single-line form is the formatted amount, two spaces, then the product
                    ' name.
                    productName = Format(kdsOrder.Amount, StringFormat_Amount) & "  " & kdsOrder.ProductName

                    Select Case kdsOrder.ProductSetType
                        Case -6, -1
                            productName = "   " & productName
                    End Select

                    If kdsOrder.SeatNo <> "" Then
                        seatname = "(" & kdsOrder.SeatNo & ")"
                        ' PrintLeftRight does not return a position, so the NextLine call after it
                        ' advances exactly one line. Unlike the AcrossPage calls, this does not
                        ' move down further for text that runs past the width.
                        PritUtilNET.PrintLeftRight(e, POSJobOrderDetailFont, productName, seatname, x, x2, y)
                    Else
                        seatname = ""
                        PritUtilNET.PrintLeft(e, POSJobOrderDetailFont, productName, x, x2 - x, y)
                    End If

                    y = PritUtilNET.NextLine(e, POSJobOrderDetailFont, y)
                End If

                If kdsOrder.ProductComment <> "" Then
                    ' y is passed ByRef, so each printed comment line moves the shared position
                    ' down.
                    KDS_PrintCommentOrder(clsVariable, e, kdsOrder.ProductComment, x, x2, y)
                End If
            Next
            y = PritUtilNET.PrintDotLineAcrossPage(e, POSJobOrderDetailFont, x, x2, y)

            ' The footer pairs the staff name with the KDS date, taken from the last entry of the
            ' loop above.
            productName = kdsOrder.PrintStaffName
            seatname = Format(kdsOrder.KDSDate, StringFormat_PrintReceiptDate)
            PritUtilNET.PrintLeftRight(e, POSJobOrderDetailFont, productName, seatname, x, x2, y)
            y = NextLine(e, POSJobOrderDetailFont, y)
        Else
            'Sale mode
            y1 = y
            ' Each entry becomes its own block, and y1 carries the top of the current block from
            ' one iteration to the next.
            For j = 0 To kdsPrintOrderList.Count - 1
                kdsOrder = kdsPrintOrderList(j)

                y = y1

                x = marginLeft
                x2 = marginLeftForOutIn

                ' A blank line separates each block from the one above it; the first block has no
                ' gap.
                If j > 0 Then
                    y = PritUtilNET.NextLine(e, POSJobOrderDetailFont, y)
                End If

                strLine = kdsOrder.SaleModeName
                PritUtilNET.PrintLeft(e, POSJobOrderDetailFont, strLine, x, x2 - x, y)
                y = PritUtilNET.NextLine(e, POSJobOrderDetailFont, y)

                ' Here only sale modes 2 and 3 print the transaction-name part, while the summary
                ' header also includes mode 5.
                Select Case kdsOrder.SaleMode
                    Case 2, 3

                        strLine = kdsOrder.DisplayTableName
                        PritUtilNET.PrintLeft(e, POSJobOrderDetailFont, strLine, x, x2 - x, y)
                        y = PritUtilNET.NextLine(e, POSJobOrderDetailFont, y)
                        'S45241
                        strLine = GetTransactionNameForPrintKDS(clsVariable.POSDBUtil, clsVariable.POSConn, kdsOrder.TransactionID, kdsOrder.ComputerID)

                        Dim tmpArray() As String = Split(strLine, ":")
                        For i = 0 To tmpArray.Length - 1
                            strLine = Trim(tmpArray(i))
                            If strLine <> "" Then
                                PritUtilNET.PrintLeft(e, POSJobOrderDetailFont, strLine, x, x2 - x, y)
                                y = PritUtilNET.NextLine(e, POSJobOrderDetailFont, y)
                                Exit For
                            End If
                        Next

                    Case Else
                        y = PritUtilNET.NextLine(e, POSJobOrderHeaderFont, y)

                        strLine = kdsOrder.DisplayTableName
                        PritUtilNET.PrintLeft(e, POSJobOrderTransactionNameFont, strLine, x, x2 - x, y)
                        y = PritUtilNET.NextLine(e, POSJobOrderTransactionNameFont, y)
                End Select

                ' Rewinds to the block's top so the logo and times are drawn to the right of the
                ' sale-mode and table lines.
                y = y1
                x = marginLeftForOutIn
                x2 = marginRight

                'Printing image
                'Check with print logo or not
                isImageAvail = False
                imgFile = Application.StartupPath & Path.DirectorySeparatorChar & "Resources\JobOrderAndKDS" & Path.DirectorySeparatorChar & "KDSSaleMode" & kdsOrder.SaleMode & ".png"
                If Not IO.File.Exists(imgFile) Then
                    imgFile = Application.StartupPath & Path.DirectorySeparatorChar & "Resources\JobOrderAndKDS" & Path.DirectorySeparatorChar & "KDSSaleMode" & kdsOrder.SaleMode & ".jpg"
                End If
                If IO.File.Exists(imgFile) Then
                    Try
                        logoImage = Image.FromFile(imgFile)
                        isImageAvail = True
                    Catch ex As Exception
                        isImageAvail = False
                        logoImage = Nothing
                    End Try
                Else
                    isImageAvail = False
                    logoImage = Nothing
                End If
                If isImageAvail Then
                    y = PritUtilNET.PrintImage(e, x, x2, y, y + 20, logoImage)
                    logoImage.Dispose()
                Else
                    y = PritUtilNET.NextLine(e, POSJobOrderHeaderFont, y)
                    y = PritUtilNET.NextLine(e, POSJobOrderHeaderFont, y)
                End If


                x = marginLeftForOutIn
                x2 = timeStartXPos
                y1 = y
                strLine = "IN"
                PritUtilNET.PrintLeft(e, POSJobOrderHeaderFont, strLine, x, x2 - x, y)
                y = PritUtilNET.NextLine(e, POSJobOrderHeaderFont, y)
                strLine = "OUT"
                PritUtilNET.PrintLeft(e, POSJobOrderHeaderFont, strLine, x, x2 - x, y)
                y = PritUtilNET.NextLine(e, POSJobOrderHeaderFont, y)
                strLine = "KT"
                PritUtilNET.PrintLeft(e, POSJobOrderHeaderFont, strLine, x, x2 - x, y)
                y = PritUtilNET.NextLine(e, POSJobOrderHeaderFont, y)
                y = y1

                x = x2
                x2 = marginRight
                ' This per-entry branch shows ProcessStartTime as IN, whereas the summary slip
                ' uses KDSStartTime.
                If kdsOrder.ProcessStartTime = Nothing Then
                    strLine = "--"
                Else
                    strLine = Format(kdsOrder.ProcessStartTime, StringFormat_Time)
                End If
                PritUtilNET.PrintLeft(e, POSJobOrderDetailFont, strLine, x, x2 - x, y)
                y = PritUtilNET.NextLine(e, POSJobOrderDetailFont, y)


                If kdsOrder.KDSFinishTime = Nothing Then
                    strLine = "--"
                Else
                    strLine = Format(kdsOrder.KDSFinishTime, StringFormat_Time)
                End If
                PritUtilNET.PrintLeft(e, POSJobOrderDetailFont, strLine, x, x2 - x, y)
                y = PritUtilNET.NextLine(e, POSJobOrderDetailFont, y)


                If kdsOrder.ProcessMinute = -1 Then
                    strLine = "--"
                Else
                    strLine = kdsOrder.ProcessMinute & "''"
                End If
                PritUtilNET.PrintLeft(e, POSJobOrderDetailFont, strLine, x, x2 - x, y)
                y = PritUtilNET.NextLine(e, POSJobOrderDetailFont, y, 0.5)


                x = marginLeft
                x2 = marginRight


                ' The product line in this branch uses the AcrossPage helpers, which return the
                ' position after any wrapped text.
                y = PritUtilNET.PrintDotLineAcrossPage(e, POSJobOrderDetailFont, x, x2, y)
                'Line by line
                If isShowFullProductNameInOrderList = False Then
                    productName = Format(kdsOrder.Amount, StringFormat_Amount)
                    seatname = kdsOrder.ProductName
                    If kdsOrder.SeatNo <> "" Then
                        seatname = seatname & "(" & kdsOrder.SeatNo & ")"
                    End If

                    Dim prStr() As String
                    ReDim prStr(-1)

                    prStr = CreateStringForPrintProductNameToKitchen(productName, seatname)
                    For i = 0 To prStr.Length - 1
                        y = PritUtilNET.PrintAcrossPage(e, POSJobOrderDetailFont, prStr(i), x, x2, y)
                    Next
                Else
                    productName = Format(kdsOrder.Amount, StringFormat_Amount) & "  " & kdsOrder.ProductName
                    If kdsOrder.SeatNo <> "" Then

                        seatname = "(" & kdsOrder.SeatNo & ")"
                        y = PritUtilNET.PrintLeftRightAcrossPage(e, POSJobOrderDetailFont, productName, seatname, x, x2, y)
                    Else
                        seatname = ""
                        y = PritUtilNET.PrintAcrossPage(e, POSJobOrderDetailFont, productName, x, x2, y)

                    End If
                End If

                If kdsOrder.ProductComment <> "" Then
                    KDS_PrintCommentOrder(clsVariable, e, kdsOrder.ProductComment, x, x2, y)
                End If
                y = PritUtilNET.PrintDotLineAcrossPage(e, POSJobOrderDetailFont, x, x2, y)

                productName = kdsOrder.PrintStaffName
                seatname = Format(kdsOrder.KDSDate, StringFormat_PrintReceiptDate)
                PritUtilNET.PrintLeftRight(e, POSJobOrderDetailFont, productName, seatname, x, x2, y)
                y = NextLine(e, POSJobOrderDetailFont, y)

                ' The barcode prints only when the sale mode enables it and the entry has a
                ' positive order number.
                If isPrintKDSOrderNo <> 0 And kdsOrder.KDSOrderNo > 0 Then
                    y = PrintBarCodeForKDSOrderNo(e, marginLeft, marginRight, y, kdsOrder.KDSOrderNo)
                End If

                ' The next block starts below everything drawn for this entry, including the
                ' footer and any barcode.
                y1 = y
            Next
        End If
    End Sub

    ''' <summary>
    ''' Prints the logo across the full width, an optional summary banner, then a centred table
    ''' name. It then prints every entry's product line and comments, with a barcode after each
    ''' entry when enabled. All header data comes from the first entry.
    ''' </summary>
    Public Sub KDS_PrintOrder_OnlyTableAndProductNameForm(ByVal clsVariable As ClassGlobalVariable, _
                              ByVal e As Graphics, _
                              ByVal marginLeft As Integer, _
                              ByVal marginRight As Integer, _
                              ByVal jobOrderProperty As JobOrderProperty_Data, _
                              ByVal isPrintKDSOrderNo As Integer, _
                              ByVal kdsPrintOrderList As List(Of KDSDetailForPrint_Data))

        Dim isShowFullProductNameInOrderList As Boolean = True 'C8779 Show full product name

        Dim x2 As Single

        Dim isImageAvail As Boolean

        Dim productName, seatname, strLine As String
        Dim currentDateTime As Date

        Dim x, y As Single
        Dim i As Integer

        Dim kdsOrder As KDSDetailForPrint_Data
        Dim imgFile As String
        Dim logoImage As Image

        'C5264
        If kdsPrintOrderList.Count = 0 Then Exit Sub

        ' Same reprint header as the InOut layout: server time, right-aligned at the top.
        If kdsPrintOrderList(0).ForPrintType = KDSDetailForPrint_Data.KDSPrintType.RePrintKDS Or _
            kdsPrintOrderList(0).ForPrintType = KDSDetailForPrint_Data.KDSPrintType.RePrintSummary Then
            currentDateTime = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
            strLine = Format(currentDateTime, StringFormat_PrintReceiptTime)
            strLine = "Reprint Order " & strLine
            PritUtilNET.PrintRight(e, POSJobOrderDetailFont, strLine, marginRight, marginRight - marginLeft, y)
            y = PritUtilNET.NextLine(e, POSJobOrderDetailFont, y)
        End If


        ' The first entry supplies the logo, sale mode, table name and transaction. The product
        ' loop below reassigns this variable.
        kdsOrder = kdsPrintOrderList(0)

        x = marginLeft
        x2 = marginRight

        'Printing image

        isImageAvail = False

        imgFile = Application.StartupPath & Path.DirectorySeparatorChar & "Resources\JobOrderAndKDS" & Path.DirectorySeparatorChar & "KDSSaleMode" & kdsOrder.SaleMode & ".png"
        If Not IO.File.Exists(imgFile) Then
            imgFile = Application.StartupPath & Path.DirectorySeparatorChar & "Resources\JobOrderAndKDS" & Path.DirectorySeparatorChar & "KDSSaleMode" & kdsOrder.SaleMode & ".jpg"
        End If

        If IO.File.Exists(imgFile) Then
            Try
                logoImage = Image.FromFile(imgFile)
                isImageAvail = True
            Catch ex As Exception
                isImageAvail = False
                logoImage = Nothing
            End Try
        Else
            isImageAvail = False
            logoImage = Nothing
        End If
        If isImageAvail Then
            ' The logo spans the full margin width here, not a right-hand column.
            y = PritUtilNET.PrintImage(e, x, x2, y, y + 20, logoImage)
            logoImage.Dispose()
        Else
            y = PritUtilNET.NextLine(e, POSJobOrderHeaderFont, y)
            y = PritUtilNET.NextLine(e, POSJobOrderHeaderFont, y)
        End If

        If kdsPrintOrderList(0).IsForPrintSummary Then
            'Find summary

            strLine = "### Summary ###"
            PritUtilNET.PrintInCenter(e, POSJobOrderDetailFont, strLine, x, x2, y)
            y = PritUtilNET.NextLine(e, POSJobOrderDetailFont, y)
            ' isPrintKDSOrderNo is passed ByVal, so clearing it turns off barcodes only for this
            ' summary slip and does not change the caller's value.
            isPrintKDSOrderNo = 0
        End If


        x = marginLeft
        x2 = marginRight

        strLine = kdsOrder.SaleModeName

        Select Case kdsOrder.SaleMode
            Case 2, 3
                strLine = strLine & " - " & kdsOrder.DisplayTableName
                strLine = kdsOrder.DisplayTableName
                ' Only the table name is printed, centred, in the detail font for sale modes 2 and
                ' 3.
                PritUtilNET.PrintInCenter(e, POSJobOrderDetailFont, strLine, x, x2, y)
                y = PritUtilNET.NextLine(e, POSJobOrderDetailFont, y)

                strLine = GetTransactionNameForPrintKDS(clsVariable.POSDBUtil, clsVariable.POSConn, kdsOrder.TransactionID, kdsOrder.ComputerID)

                ' Unlike the InOut layout, every non-blank colon-separated part is printed on its
                ' own line; for example, "A : B" prints two lines.
                Dim tmpArray() As String = Split(strLine, ":")
                For i = 0 To tmpArray.Length - 1
                    strLine = Trim(tmpArray(i))
                    If strLine <> "" Then
                        PritUtilNET.PrintLeft(e, POSJobOrderDetailFont, strLine, x, x2 - x, y)
                        y = NextLine(e, POSJobOrderDetailFont, y)
                    End If
                Next

            Case Else
                strLine = strLine & " - " & kdsOrder.DisplayTableName
                strLine = kdsOrder.DisplayTableName
                ' Other sale modes print the centred table name in the transaction-name font, with
                ' no transaction parts.
                PritUtilNET.PrintInCenter(e, POSJobOrderTransactionNameFont, strLine, x, x2, y)
                y = PritUtilNET.NextLine(e, POSJobOrderTransactionNameFont, y)
        End Select

        y = PritUtilNET.PrintDotLineAcrossPage(e, POSJobOrderDetailFont, x, x2, y)

        For Each kdsOrder In kdsPrintOrderList

            'C8779 Show full product name
            If isShowFullProductNameInOrderList = False Then
                productName = Format(kdsOrder.Amount, StringFormat_Amount)

                seatname = kdsOrder.ProductName
                If kdsOrder.SeatNo <> "" Then
                    seatname = seatname & "(" & kdsOrder.SeatNo & ")"
                End If


                Dim prStr() As String
                ReDim prStr(-1)
                prStr = CreateStringForPrintProductNameToKitchen(productName, seatname)
                For i = 0 To prStr.Length - 1
                    y = PritUtilNET.PrintAcrossPage(e, POSJobOrderDetailFont, prStr(i), x, x2, y)
                Next
            Else
                productName = Format(kdsOrder.Amount, StringFormat_Amount) & "  " & kdsOrder.ProductName
                If kdsOrder.SeatNo <> "" Then

                    seatname = "(" & kdsOrder.SeatNo & ")"
                    y = PritUtilNET.PrintLeftRightAcrossPage(e, POSJobOrderDetailFont, productName, seatname, x, x2, y)

                Else
                    seatname = ""

                    y = PritUtilNET.PrintAcrossPage(e, POSJobOrderDetailFont, productName, x, x2, y)

                End If
            End If

            If kdsOrder.ProductComment <> "" Then
                KDS_PrintCommentOrder(clsVariable, e, kdsOrder.ProductComment, x, x2, y)
            End If

            ' The barcode check runs inside the loop, so each qualifying entry gets its own
            ' barcode right after its product and comments.
            If isPrintKDSOrderNo <> 0 And kdsOrder.KDSOrderNo > 0 Then
                y = PrintBarCodeForKDSOrderNo(e, marginLeft, marginRight, y, kdsOrder.KDSOrderNo)
            End If
        Next
        y = PritUtilNET.PrintDotLineAcrossPage(e, POSJobOrderDetailFont, x, x2, y)
    End Sub

    ''' <summary>
    ''' Removes, in place, every row whose KDSStatus is 99, 89, 98 or 88. All other rows keep their
    ''' order.
    ''' </summary>
    Public Sub KDS_RemoveNotPrintStatusFromKDSOrderForPrint(ByRef dtKDSOrderForPrint As DataTable)
        Dim i As Integer

        ' The upper bound is fixed when the loop starts, so after removals i can pass the last
        ' row. The check that follows exits before indexing past the end.
        For i = 0 To dtKDSOrderForPrint.Rows.Count - 1

            If i >= dtKDSOrderForPrint.Rows.Count Then
                Exit For
            End If

            Dim kdsStatus As Object = dtKDSOrderForPrint.Rows(i).Item("KDSStatus")
            If kdsStatus = 99 OrElse kdsStatus = 89 OrElse _
                kdsStatus = 98 OrElse kdsStatus = 88 Then
                dtKDSOrderForPrint.Rows.RemoveAt(i)
                ' After RemoveAt, the next row moves into slot i. Stepping back makes the loop
                ' recheck that slot. For example, statuses [99, 1]: row 0 is removed and i becomes
                ' -1, then i = 0 checks the 1, and i = 1 exits.
                i = i - 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' CRLF is changed to "|" so that both line breaks and pipes split the comment. Each non-blank
    ''' part is printed as an indented "- " bullet with wrapping, and the caller's y is moved down
    ''' through the ByRef parameter. For example, "No ice|Extra lemon" prints two bullets.
    ''' </summary>
    Private Sub KDS_PrintCommentOrder(ByVal clsVariable As ClassGlobalVariable, _
                              ByVal e As Graphics, _
                              ByVal comment As String, _
                              ByVal startXPos As Single, _
                              ByVal endXPos As Single, _
                              ByRef currentYPos As Single)


        comment = Replace(comment, vbCrLf, "|")

        Dim tempArray() As String = Split(comment, "|")
        Dim tmpStr As String
        Dim i As Integer

        For i = 0 To tempArray.Length - 1
            If Trim(tempArray(i)) <> "" Then
                tmpStr = "    - " & tempArray(i)
                currentYPos = PritUtilNET.PrintAcrossPage(e, POSJobOrderDetailFont, tmpStr, startXPos, endXPos, currentYPos)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Prints a centred barcode of the order number, with a blank line above and below, and returns
    ''' the new y. currentYPos is an Integer, so the incoming y and each returned position are
    ''' rounded to whole units.
    ''' </summary>
    Private Function PrintBarCodeForKDSOrderNo(ByVal e As Graphics, _
                              ByVal marginLeft As Integer, _
                              ByVal marginRight As Integer, _
                              ByVal currentYPos As Integer, _
                              ByVal kdsOrderNo As Integer _
                            ) As Single

        Dim bc As New C1.Win.C1BarCode.C1BarCode
        Dim prBarCodeImage As Image
        Dim kdsOrderNoStr As String = kdsOrderNo
        Dim imageWidth As Single
        Dim prXPos As Single


        ' Left-pads with zeros to at least three characters; for example, 7 becomes "007" and 1234
        ' stays "1234".
        Do While Len(kdsOrderNoStr) < 3
            kdsOrderNoStr = "0" & kdsOrderNoStr
        Loop
        bc.CodeType = CType(2, C1.Win.C1BarCode.CodeTypeEnum)
        bc.Text = kdsOrderNoStr
        bc.ShowText = True

        If Len(bc.Text) <= 2 Then
            prBarCodeImage = New Bitmap(bc.Image, bc.Image.Width, bc.Image.Height)
        Else
            prBarCodeImage = bc.Image
        End If

        ' The image width is converted to millimetres and compared with the margin span, which
        ' therefore has to be in the same unit. A barcode that is too wide is resampled to the
        ' span's pixel width at its original height.
        imageWidth = ConvertImageWidthFromPixelToMillimeter(prBarCodeImage)
        If imageWidth > marginRight - marginLeft Then
            prBarCodeImage = New Bitmap(bc.Image, ConvertWidthMilimeterToPixelForNewImage( _
                                        bc.Image, marginRight - marginLeft), bc.Image.Height)
            imageWidth = ConvertImageWidthFromPixelToMillimeter(prBarCodeImage)
        End If
        ' Centres the image between the margins; for example, margins 0 and 70 with a 30-wide
        ' image give x = 20. If the image is still wider than the span, the result is clamped to
        ' the left margin.
        prXPos = marginLeft + ((marginRight - marginLeft - imageWidth) / 2)

        If prXPos < marginLeft Then
            prXPos = marginLeft
        End If

        currentYPos = PritUtilNET.NextLine(e, POSJobOrderDetailFont, currentYPos)

        ' The barcode is fitted between the current y and 25 units below it. Both the image and
        ' the barcode control are disposed once drawing is finished.
        currentYPos = PritUtilNET.PrintImage(e, prXPos, marginRight, currentYPos, currentYPos + 25, prBarCodeImage)
        prBarCodeImage.Dispose()
        bc.Dispose()

        currentYPos = PritUtilNET.NextLine(e, POSJobOrderDetailFont, currentYPos)

        PrintBarCodeForKDSOrderNo = currentYPos
    End Function
End Module
