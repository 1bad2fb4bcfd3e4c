' Prints a delivery job order on a narrow ticket to a named printer, and can optionally print a
' copy to a second printer. The entry function copies its arguments into module-level fields,
' points the shared PrintDocument at the target printer and calls Print. That call raises the
' PrintPage handler, which reads those same fields and draws every line on a single page in
' millimetres. The fields must therefore be set before each Print call, and the handler sees
' whatever list the latest call stored.
Imports System.Drawing.Printing
Imports PrintUtilNET.PritUtilNET
Imports FrontUtil
Imports POSTypeClass.PrintTypeClass
Imports POSDBSQLFront.POSUtilSQL
Imports POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage

Module JobOrderForZapDelivery

    ''' <summary>
    ''' This holds the caller's list reference rather than a copy, so clearing or appending here
    ''' changes the caller's list too.
    ''' </summary>
    Dim arrayMelnevexOrderToPrint As List(Of PrintJobOrder_Data)
    ''' <summary>
    ''' This is cleared at the start of every call, and a non-empty value is what turns on the
    ''' copy-printer branch.
    ''' </summary>
    Dim jobOrderPrintCopyPrinterName_Melnevex As String
    Dim jobOrderFormat_Melnevex As JobOrderFormat_Data
    Dim jobOrderProperty_Melnevex As JobOrderProperty_Data
    ''' <summary>
    ''' Declared WithEvents so that each Print call on it runs pdocJobOrderDelivery_PrintPage
    ''' through the Handles clause.
    ''' </summary>
    Private WithEvents pdocJobOrderDelivery As New PrintDocument

    ''' <summary>
    ''' These are horizontal limits in millimetres, because the page handler switches PageUnit to
    ''' Millimeter. Text is laid out between 5 and 40 mm.
    ''' </summary>
    Public Const ZAPPDELIVERY_START_XPOS As Single = 5
    Public Const ZAPPDELIVERY_END_XPOS As Single = 40

    ''' <summary>
    ''' The first line starts 45 mm down the page, plus the configured top margin.
    ''' </summary>
    Public Const ZAPPDELIVERY_START_YPOS As Single = 45
    Public Const ZAPPDELIVERY_END_YPOS As Single = 80

    ''' <summary>
    ''' These LineType codes tell the page handler how to lay out each entry in the list.
    ''' </summary>
    Public Const PRINT_MELNEVEX_DELIVERY_HEADER As Integer = 1000
    Public Const PRINT_MELNEVEX_DELIVERY_DETAIL As Integer = 1001
    Public Const PRINT_MELNEVEX_DELIVERY_PRICE As Integer = 1002
    Public Const PRINT_MELNEVEX_DELIVERY_COMMENT As Integer = 1003

    ''' <summary>
    ''' Returns True whenever no exception escapes. A list that is already empty prints nothing but
    ''' can still be cleared when isClearPrintArray is set.
    ''' </summary>
    Friend Function PrintJobOrderForMelnevexDeliveryToPrinter(ByVal clsVariable As ClassGlobalVariable, _
                                                                ByVal skipPrintCopy As Boolean, _
                                                                ByVal isClearPrintArray As Boolean, _
                                                                ByVal jobOrderProperty As JobOrderProperty_Data, _
                                                                ByVal jobOrderFormat As JobOrderFormat_Data, _
                                                                ByVal printerName As String, _
                                                                ByVal printDocumentName As String, _
                                                                ByRef arrayOrderToPrint As List(Of PrintJobOrder_Data) _
                                                                ) As Boolean
        Try
            ' The page handler reads these module fields, so they must be assigned before
            ' pdocJobOrderDelivery.Print is called.
            arrayMelnevexOrderToPrint = arrayOrderToPrint
            jobOrderFormat_Melnevex = jobOrderFormat
            jobOrderProperty_Melnevex = jobOrderProperty
            jobOrderPrintCopyPrinterName_Melnevex = ""

            Dim jobLine As PrintJobOrder_Data


            If arrayMelnevexOrderToPrint.Count <> 0 Then
                If (clsUtilData.POSSaveToLogFile = True) Then
                    clsUtilData.WriteJobOrderToLogFile("Start Print Job Order (Melnevex Delivery)", "", clsVariable.LogFileExtName)
                End If

                pdocJobOrderDelivery.PrinterSettings.PrinterName = printerName
                pdocJobOrderDelivery.DocumentName = printDocumentName
                ' StandardPrintController sends the job to the printer without showing a
                ' printing-progress dialog.
                pdocJobOrderDelivery.PrintController = New StandardPrintController

                ' Print raises PrintPage for this document before returning. HasMorePages is never
                ' set there, so each call produces one page.
                pdocJobOrderDelivery.Print()
                If (clsUtilData.POSSaveToLogFile = True) Then
                    clsUtilData.WriteJobOrderToLogFile("Finish Print Job Order To Printer (Melnevex Delivery)", "", clsVariable.LogFileExtName)
                End If

                If (jobOrderPrintCopyPrinterName_Melnevex <> "" And skipPrintCopy = False) Then
                    If (clsUtilData.POSSaveToLogFile = True) Then
                        clsUtilData.WriteJobOrderToLogFile("Print Order To Copy Printer (Melnevex Delivery)", "", clsVariable.LogFileExtName)
                    End If
                    ' The main printer name is saved so the shared document can be pointed back at
                    ' it after the copy prints.
                    Dim mainPrinterName As String = pdocJobOrderDelivery.PrinterSettings.PrinterName
                    pdocJobOrderDelivery.PrinterSettings.PrinterName = jobOrderPrintCopyPrinterName_Melnevex
                    ' If the copy printer name is not a valid printer, the user is warned, or an
                    ' error row is written when running from the print manager. The copy then goes
                    ' to the default printer instead.
                    If (pdocJobOrderDelivery.PrinterSettings.IsValid = False) Then
                        If (clsVariable.FromPrintManager = False) Then
                            MessageDialog(POSLanguageFunction.GetLanguageText(25, 8, "ไม่สามารถพิมพ์สำเนาของรายการสินค้านี้ไปยังเครื่อง ") & jobOrderPrintCopyPrinterName_Melnevex & POSLanguageFunction.GetLanguageText(25, 9, "ได้ กรุณาตรวจสอบก่อนทำการพิมพ์ใหม่ด้วย"), POSLanguageFunction.GetLanguageText(25, 4, "ไม่พบเครื่องพิมพ์"), MessageBoxIcon.Warning)
                        Else
                            InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, POSLanguageFunction.GetLanguageText(25, 8, "ไม่สามารถพิมพ์สำเนาของรายการสินค้านี้ไปยังเครื่อง ") & jobOrderPrintCopyPrinterName_Melnevex & POSLanguageFunction.GetLanguageText(25, 10, "ได้ เครื่องพิมพ์ออกเครื่อง Default"))
                        End If

                        jobOrderPrintCopyPrinterName_Melnevex = PrintDocumentDefaultPrinter(pdocJobOrderDelivery.PrinterSettings)
                        pdocJobOrderDelivery.PrinterSettings.PrinterName = jobOrderPrintCopyPrinterName_Melnevex
                    End If

                    ' Only the first line of type 5, 6 or 8 is acted on. A type 6 or 8 line is
                    ' retyped to 10, while a type 5 line causes a new type-10 line to be appended
                    ' to the list.
                    For Each jobLine In arrayMelnevexOrderToPrint
                        Select Case jobLine.LineType
                            Case 6, 8
                                jobLine.LineType = 10
                                Exit For

                            Case 5
                                ' Exit For right after Add is required, because a List changed
                                ' during For Each throws on the enumerator's next step.
                                arrayMelnevexOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData("", "", 10, False))
                                Exit For

                        End Select
                    Next
                    pdocJobOrderDelivery.Print()

                    ' The printer name is restored only when the copy actually went to a different
                    ' printer.
                    If (mainPrinterName <> jobOrderPrintCopyPrinterName_Melnevex) Then
                        pdocJobOrderDelivery.PrinterSettings.PrinterName = mainPrinterName
                    End If


                    If (clsUtilData.POSSaveToLogFile = True) Then
                        clsUtilData.WriteJobOrderToLogFile("Finish Print Job Order To Copy Printer (Melnevex Delivery)", "", clsVariable.LogFileExtName)
                    End If
                End If
            End If

            ' Clearing empties the caller's list as well, since both refer to the same object.
            If isClearPrintArray = True Then
                arrayMelnevexOrderToPrint.Clear()
                pdocJobOrderDelivery.DocumentName = JOBORDER_DOCUMENTNAME
            End If


        Catch ex As Exception
            Throw ex
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Draws the lines in list order, moving yPos down by fractions of a line that are passed to
    ''' NextLine. The gaps differ by line type, and the configured SpaceBetweenLine is added after
    ''' most printed lines.
    ''' </summary>
    Private Sub pdocJobOrderDelivery_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles pdocJobOrderDelivery.PrintPage


        Dim groupStart As Boolean

        Dim xPos As Single
        Dim yPos As Single
        Dim headerFont As Font = clsUtilData.POSJobOrderCustomerSummaryFont
        Dim fontBold As New Font(clsUtilData.POSJobOrderCustomerSummaryFont.Name, clsUtilData.POSJobOrderCustomerSummaryFont.Size, FontStyle.Bold)
        Dim commentFont As Font = clsUtilData.POSJobOrderCustomerSummaryFont

        ' When the shared summary font is larger than 12, all three fonts are replaced with Tahoma
        ' 10 so text fits the narrow 35 mm column. The original bold font is disposed first so it
        ' is not leaked.
        If (headerFont.Size > 12) Then
            fontBold.Dispose()
            headerFont = New Font("Tahoma", 10)
            fontBold = New Font("Tahoma", 10, FontStyle.Bold)
            commentFont = New Font("Tahoma", 10, FontStyle.Regular)
        End If

        Dim i As Integer
        Dim j As Integer
        Dim startXPos As Integer = ZAPPDELIVERY_START_XPOS
        Dim endXPos As Integer = ZAPPDELIVERY_END_XPOS
        yPos = 0

        Try
            ' This changes the shared document's default settings, so the change carries over to
            ' later Print calls.
            If pdocJobOrderDelivery.DefaultPageSettings.Landscape = True Then
                pdocJobOrderDelivery.DefaultPageSettings.Landscape = False
            End If

            e.Graphics.PageUnit = GraphicsUnit.Millimeter
            Dim PrintBrush As Brush

            ' get line from array
            Dim jobLine As PrintJobOrder_Data
            ' An empty list cancels the job, so no blank page is sent.
            If (arrayMelnevexOrderToPrint.Count = 0) Then
                e.Cancel = True
                Exit Sub
            End If


            yPos = ZAPPDELIVERY_START_YPOS + jobOrderProperty_Melnevex.TopMargin
            PrintBrush = Brushes.Black
            ' groupStart is set once per page, so only the first comment line on the page gets the
            ' extra 0.4-line gap.
            groupStart = True

            For i = 0 To arrayMelnevexOrderToPrint.Count - 1
                jobLine = arrayMelnevexOrderToPrint(i)
                Select Case jobLine.LineType
                    Case PRINT_MELNEVEX_DELIVERY_HEADER

                        ' The right-hand text starts at a fixed 17 mm (5 + 12) and is not measured
                        ' against the width of the left-hand text.
                        xPos = startXPos
                        PrintLeft(e.Graphics, headerFont, jobLine.PrintAtLeft, xPos, yPos)
                        xPos = startXPos + 12
                        PrintLeft(e.Graphics, headerFont, jobLine.PrintAtRight, xPos, yPos)

                        yPos = NextLine(e.Graphics, headerFont, yPos, 1) + jobOrderProperty_Melnevex.SpaceBetweenLine

                    Case PRINT_MELNEVEX_DELIVERY_DETAIL

                        Dim arrPrintText() As String

                        ' Splits the detail text into pieces that fit between startXPos and
                        ' endXPos in the bold font.
                        arrPrintText = TextArrayForMultilpleLine(e.Graphics, fontBold, jobLine.PrintAtLeft, startXPos, endXPos)

                        ' If the text fits on one line, it is centred with half a line above and
                        ' 0.6 of a line below.
                        If arrPrintText.Length = 1 Then
                            yPos = NextLine(e.Graphics, fontBold, yPos, 0.5)

                            PrintInCenter(e.Graphics, fontBold, jobLine.PrintAtLeft, startXPos, endXPos, yPos)
                            yPos = NextLine(e.Graphics, fontBold, yPos, 0.6) + jobOrderProperty_Melnevex.SpaceBetweenLine
                        Else
                            ' Wrapped text is printed left-aligned with 0.3 of a line above it.
                            ' Inner breaks advance 0.5 of a line and the last piece advances 0.65.
                            yPos = NextLine(e.Graphics, fontBold, yPos, 0.3)
                            For j = 0 To arrPrintText.Length - 1
                                PrintLeft(e.Graphics, fontBold, arrPrintText(j), startXPos, yPos)
                                If j = arrPrintText.Length - 1 Then
                                    yPos = NextLine(e.Graphics, fontBold, yPos, 0.65) + jobOrderProperty_Melnevex.SpaceBetweenLine
                                Else
                                    yPos = NextLine(e.Graphics, fontBold, yPos, 0.5) + jobOrderProperty_Melnevex.SpaceBetweenLine
                                End If
                            Next

                        End If

                    Case PRINT_MELNEVEX_DELIVERY_PRICE

                        ' The price is framed by a rule above and below, and each rule's position
                        ' is returned as the new yPos.
                        yPos = PrintLineAcrossPage(e.Graphics, fontBold, startXPos, endXPos, yPos)
                        yPos = NextLine(e.Graphics, fontBold, yPos, 0.3)

                        PrintInCenter(e.Graphics, fontBold, jobLine.PrintAtLeft, startXPos, endXPos, yPos)
                        yPos = NextLine(e.Graphics, fontBold, yPos, 0.3) + jobOrderProperty_Melnevex.SpaceBetweenLine

                        yPos = PrintLineAcrossPage(e.Graphics, fontBold, startXPos, endXPos, yPos)
                        yPos = NextLine(e.Graphics, fontBold, yPos, 0.55)
                    Case PRINT_MELNEVEX_DELIVERY_COMMENT
                        If groupStart = True Then
                            yPos = NextLine(e.Graphics, commentFont, yPos, 0.4)
                            groupStart = False
                        End If

                        PrintLeft(e.Graphics, commentFont, jobLine.PrintAtLeft, startXPos, yPos)
                        yPos = NextLine(e.Graphics, commentFont, yPos, 1) + jobOrderProperty_Melnevex.SpaceBetweenLine

                End Select
            Next

            ' Adds AfterPrintLine - 1 blank lines and then prints a dot on the last one, which
            ' extends the printed length. For example, AfterPrintLine = 3 gives two blank advances
            ' and then the dot, while 0 adds nothing.
            For i = 0 To jobOrderProperty_Melnevex.AfterPrintLine - 1
                If i <> jobOrderProperty_Melnevex.AfterPrintLine - 1 Then
                    yPos = NextLine(e.Graphics, fontBold, yPos)
                Else
                    ' The dot is printed in the detail font and does not advance yPos.
                    PrintInCenter(e.Graphics, clsUtilData.POSJobOrderDetailFont, " . ", startXPos, endXPos, yPos)
                End If
            Next

        Catch ex As Exception
            Throw ex
        Finally
            ' The fonts made above are let go; the shared summary font stays.
            fontBold.Dispose()
            If clsUtilData.POSJobOrderCustomerSummaryFont.Size > 12 Then
                headerFont.Dispose()
                commentFont.Dispose()
            End If
        End Try
    End Sub

End Module
