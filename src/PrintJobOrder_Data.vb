' Holds the plain records and string parsers used for job-order and KDS printing, plus three
' POSPrintJobOrder helpers that read the shop's printer redirect and build a padded bill receipt
' number. Printer layout, job-order format and summary settings arrive as delimited strings. Each
' shared Set or Create function splits its string and reads entries by position, using the class's
' index constants, and returns constructor defaults when the string is empty. Summary printer
' entries are merged so that printers sharing the same excluded and summary printer-ID sets end up
' in one record. KDS print rows are built by NewKDSDetailForPrint and placed by
' InsertKDSDetailToPrintList, which keeps rows with the same product header and order link next to
' each other.
Imports System.Windows

Partial Public Class POSPrintJobOrder

    ''' <summary>
    ''' Returns True and fills redirectToPrinter from the first row of the redirect query for this
    ''' shop. When the query returns no rows it returns False and still assigns a new empty redirect
    ''' object, so the ByRef argument is never left unassigned after the call.
    ''' </summary>
    Public Function KDS_IsKDSRedirectToPrinter(ByRef redirectToPrinter As POSTypeClass.Data_RedirectPrinterTo) As Boolean
        Dim dt As DataTable = JobOrderSQL.GetPrinterTemperaryReDirectTo(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSShopID, 1, True)

        ' Only row 0 is read. Any further rows returned by the query are ignored.
        If dt.Rows.Count = 0 Then
            redirectToPrinter = New POSTypeClass.Data_RedirectPrinterTo
            Return False
        Else
            ' The three staff text columns may be DBNull, and CStr throws InvalidCastException on
            ' DBNull. Each one is therefore replaced with an empty string in the DataTable before
            ' the CStr calls in the constructor arguments below.
            If IsDBNull(dt.Rows(0)("StaffCode")) Then dt.Rows(0)("StaffCode") = ""
            If IsDBNull(dt.Rows(0)("StaffFirstName")) Then dt.Rows(0)("StaffFirstName") = ""
            If IsDBNull(dt.Rows(0)("StaffLastName")) Then dt.Rows(0)("StaffLastName") = ""
            redirectToPrinter = POSTypeClass.Data_RedirectPrinterTo.NewRedirectPrinter(CInt(dt.Rows(0)("ProductLevelID")), _
                                                                                       CInt(dt.Rows(0)("IsForKDS")), _
                                                                                       CInt(dt.Rows(0)("FromPrinterID")), _
                                                                                       CInt(dt.Rows(0)("ToPrinterID")), _
                                                                                       CStr(dt.Rows(0)("ToPrinterName")), _
                                                                                       CDate(dt.Rows(0)("UpdateDate")), _
                                                                                       CInt(dt.Rows(0)("StaffID")), _
                                                                                       CStr(dt.Rows(0)("StaffCode")), _
                                                                                       CStr(dt.Rows(0)("StaffFirstName")), _
                                                                                       CStr(dt.Rows(0)("StaffLastName")))
            Return True
        End If
    End Function

    ''' <summary>
    ''' Passes the same shop ID and the same leading arguments as the redirect lookup above, and
    ''' returns the query helper's integer result unchanged.
    ''' </summary>
    Public Function KDS_GetLastKDSRedirectToPrinterID() As Integer
        Return JobOrderSQL.GetLastTemperaryReDirectToPrinterID(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSShopID, 1)
    End Function

    ''' <summary>
    ''' Returns the bill's reference number as "#" followed by digits padded to at least five
    ''' characters. If the bill has no reference number yet, one is created first, using the sale
    ''' date formatted by the MySQL date helper.
    ''' </summary>
    Private Function CheckAndGetBillReceiptReferenceNo(ByVal transID As Integer, ByVal transComID As Integer, ByVal saleDate As Date) As String
        Dim billReferenceNo As Integer = POSDBSQLFront.POSManageTransaction.GetBillDetailReferenceNo(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, True)

        ' A stored value of 0 is treated as "not yet assigned". Only in that case is a new
        ' reference number created and saved for this transID and transComID pair.
        If billReferenceNo = 0 Then
            billReferenceNo = POSDBSQLFront.POSManageTransaction.CreateAndUpdateBillDetailReferenceNo(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, FrontUtil.clsUtilData.POSShopID, pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(saleDate))
        End If

        Dim billReceiptNo As String = CStr(billReferenceNo)
        ' Zeros are prepended while the text has four characters or fewer, so the result is at
        ' least five digits. For example, 37 becomes "00037" and then "#00037", while 123456 is
        ' already long enough and becomes "#123456".
        While Len(billReceiptNo) <= 4
            billReceiptNo = "0" & billReceiptNo
        End While

        billReceiptNo = "#" & billReceiptNo
        Return billReceiptNo
    End Function

End Class

''' <summary>
''' Describes one printed line of a job order: text for the left, center and right positions, a line
''' kind taken from the PRINT_ constants, a red-color flag, and a font selector.
''' </summary>
Public Class PrintJobOrder_Data
    Public PrintAtLeft As String
    Public PrintAtRight As String
    Public PrintAtCenter As String
    Public LineType As Integer
    Public IsPrintRedColor As Boolean
    Public UseFontType As Integer

    ''' <summary>
    ''' Values for LineType. Each constant tells the printing code what kind of line the record
    ''' represents.
    ''' </summary>
    Public Const PRINT_HEADER As Integer = 0
    Public Const PRINT_NORMALPRODUCT As Integer = 1
    Public Const PRINT_SPAPRODUCT As Integer = 2
    Public Const PRINT_COMPONENT As Integer = 3
    Public Const PRINT_COMMENT As Integer = 4
    Public Const PRINT_TRANSACTIONNAME As Integer = 5
    Public Const PRINT_TABLENO As Integer = 6
    Public Const PRINT_REPRINTHEADER As Integer = 7
    Public Const PRINT_TABLENO_AND_PRINTNO As Integer = 8
    Public Const PRINT_BARCODE As Integer = 9
    Public Const PRINT_COPYPRINTER_TABLENO_AND_PRINTNO As Integer = 10
    Public Const PRINT_ORDERPRICESUMMARY As Integer = 11
    Public Const PRINT_CHECKOUTITEMDEPOSIT As Integer = 12
    Public Const PRINT_PRINTERNAMEFORHEADER As Integer = 13
    Public Const PRINT_BETWEENORDER As Integer = 14
    Public Const PRINT_ORDERPRICESUMMARY_AMOUNTFIRST As Integer = 15
    Public Const PRINT_JOBORDERHEADER As Integer = 16
    Public Const PRINT_JOBORDERFOOTER As Integer = 17
    Public Const PRINT_PRINTERNAMEFORTOPHEADER As Integer = 18
    Public Const PRINT_PRINTLINE As Integer = 19

    ''' <summary>
    ''' Values for UseFontType. The 4-argument factory passes 0, which matches neither constant.
    ''' </summary>
    Public Const FONTTYPE_CUSTOMERSUMMARY As Integer = 1
    Public Const FONTTYPE_PRICESUMMARY As Integer = 2

    ''' <summary>
    ''' Three component printing modes: do not print, print the name only, or print the name with
    ''' the amount.
    ''' </summary>
    Public Const PRINT_COMPONENT_NOTPRINT As Integer = 0
    Public Const PRINT_COMPONENT_PRINTNAME As Integer = 1
    Public Const PRINT_COMPONENT_PRINTNAMEANDAMOUNT As Integer = 2

    ''' <summary>
    ''' Shorthand for a line with no centered text and font type 0. It forwards to the 6-argument
    ''' overload, and that overload is the only place the fields are assigned.
    ''' </summary>
    Public Shared Function NewPrintOrderData(ByVal textAtLeft As String, ByVal textAtRight As String, ByVal lineType As Integer, ByVal isRedColor As Boolean) As PrintJobOrder_Data
        Return NewPrintOrderData(textAtLeft, "", textAtRight, lineType, isRedColor, 0)
    End Function

    Public Shared Function NewPrintOrderData(ByVal textAtLeft As String, ByVal textAtCenter As String, ByVal textAtRight As String, ByVal lineType As Integer, ByVal isRedColor As Boolean, ByVal useFontType As Integer) As PrintJobOrder_Data
        Dim printOrderData As New PrintJobOrder_Data
        printOrderData.PrintAtLeft = textAtLeft
        printOrderData.PrintAtRight = textAtRight
        printOrderData.PrintAtCenter = textAtCenter
        printOrderData.LineType = lineType
        printOrderData.IsPrintRedColor = isRedColor
        printOrderData.UseFontType = useFontType
        Return printOrderData
    End Function

End Class

''' <summary>
''' Paper and spacing settings for a job-order printer, parsed from one delimited property string.
''' Each PROPERTY_ constant is the position of its value in that string.
''' </summary>
Friend Class JobOrderProperty_Data
    Public PaperWidth As Integer
    Public LeftMargin As Integer
    Public TopMargin As Integer
    Public AfterPrintLine As Integer
    Public SpaceBetweenLine As Integer
    Public SpaceBetweenOrder As Integer
    Public PrinterNameAtHeader As String

    Public Const PROPERTY_PAPERWIDTH As Integer = 0
    Public Const PROPERTY_TOPMARGIN As Integer = 1
    Public Const PROPERTY_NOLINEAFTERPRINT As Integer = 2
    Public Const PROPERTY_LENBETWEENLINE As Integer = 3
    Public Const PROPERTY_PRINTERNAMEHEADER As Integer = 4
    Public Const PROPERTY_LENBETWEENORDER As Integer = 5
    Public Const PROPERTY_LEFTMARGIN As Integer = 6

    ''' <summary>
    ''' Only PaperWidth takes a caller value. Every margin and spacing value starts at 0 and the
    ''' header printer name starts empty, and these are the values returned when the property string
    ''' is empty.
    ''' </summary>
    Public Sub New(ByVal defaultPaperWidth As Integer)
        Me.PaperWidth = defaultPaperWidth
        Me.TopMargin = 0
        Me.LeftMargin = 0
        Me.AfterPrintLine = 0
        Me.SpaceBetweenLine = 0
        Me.SpaceBetweenOrder = 0
        Me.PrinterNameAtHeader = ""
    End Sub

    ''' <summary>
    ''' Splits the printer property string and reads each setting by its position constant, passing
    ''' a default of defaultPaperWidth for the paper width and 0 or "" for the others. Position 4 is
    ''' read with the text helper because it holds a printer name. All other positions are read as
    ''' numbers.
    ''' </summary>
    Public Shared Function SetJobOrderPrinterPropertyForPrint(ByVal defaultPaperWidth As Integer, ByVal printerProperty As String) As JobOrderProperty_Data
        Dim jobOrderProperty As New JobOrderProperty_Data(defaultPaperWidth)
        If printerProperty = "" Then Return jobOrderProperty

        Dim propertySplited() As String
        ' A pipe anywhere in the string makes the pipe the only separator, and commas are then
        ' left inside the entries. For example, "58|2|3" splits into three entries, but "58,2|3"
        ' splits into "58,2" and "3".
        If InStr(printerProperty, "|") > 0 Then
            propertySplited = Split(printerProperty, "|")
        Else
            propertySplited = Split(printerProperty, ",")
        End If

        ' The value at position 0 is read with defaultPaperWidth as its default argument. This is
        ' the same width the constructor already set for an empty string.
        jobOrderProperty.PaperWidth = pRoMiSeProgramProperty.ProgramPropertyFunction.GetPropertyValueFromArray(propertySplited, JobOrderProperty_Data.PROPERTY_PAPERWIDTH, defaultPaperWidth)
        jobOrderProperty.TopMargin = pRoMiSeProgramProperty.ProgramPropertyFunction.GetPropertyValueFromArray(propertySplited, JobOrderProperty_Data.PROPERTY_TOPMARGIN, 0)
        jobOrderProperty.AfterPrintLine = pRoMiSeProgramProperty.ProgramPropertyFunction.GetPropertyValueFromArray(propertySplited, JobOrderProperty_Data.PROPERTY_NOLINEAFTERPRINT, 0)
        jobOrderProperty.SpaceBetweenLine = pRoMiSeProgramProperty.ProgramPropertyFunction.GetPropertyValueFromArray(propertySplited, JobOrderProperty_Data.PROPERTY_LENBETWEENLINE, 0)
        jobOrderProperty.PrinterNameAtHeader = pRoMiSeProgramProperty.ProgramPropertyFunction.GetPropertyTextValueFromArray(propertySplited, JobOrderProperty_Data.PROPERTY_PRINTERNAMEHEADER, "")
        jobOrderProperty.SpaceBetweenOrder = pRoMiSeProgramProperty.ProgramPropertyFunction.GetPropertyValueFromArray(propertySplited, JobOrderProperty_Data.PROPERTY_LENBETWEENORDER, 0)
        jobOrderProperty.LeftMargin = pRoMiSeProgramProperty.ProgramPropertyFunction.GetPropertyValueFromArray(propertySplited, JobOrderProperty_Data.PROPERTY_LEFTMARGIN, 0)
        Return jobOrderProperty
    End Function

End Class

''' <summary>
''' Job-order header and format options, parsed from a delimited string by position. Three boolean
''' flags and one ordering choice between table number, queue number and customer name are stored as
''' fields.
''' </summary>
Friend Class JobOrderFormat_Data
    Public PrintTableNoEndOfHeader As Boolean
    Public NotPrintOrderStaffCode As Boolean
    Public NotPrintNoCustomer As Boolean
    ''' <summary>
    ''' Holds one of the PRINTQUEUENOANDTABLENOORDERING_ values. The parser resets any value above 2
    ''' to 0 before storing it.
    ''' </summary>
    Public PrintQueueNoOrTableNoOrder As Integer
    Public PrintOrderComputer As Boolean

    Public Const PROPERTY_TABLENOATENDOFHEADER As Integer = 0
    Public Const PROPERTY_NOTPRINTORDERSTAFFCODE As Integer = 1
    Public Const PROPERTY_NOTPRINTNOCUSTOMER As Integer = 2
    Public Const PROPERTY_PRINTQUEUENOFROMTABLENO As Integer = 3
    Public Const PROPERTY_PRINTORDERCOMPUTER As Integer = 4

    Public Const PRINTQUEUENOANDTABLENOORDERING_TABLENO As Integer = 0
    Public Const PRINTQUEUENOANDTABLENOORDERING_QUEUENO As Integer = 1
    Public Const PRINTQUEUENOANDTABLENOORDERING_CUSTOMERNAME As Integer = 2

    ''' <summary>
    ''' Every option starts off or at 0. These defaults are returned unchanged when the format text
    ''' is empty.
    ''' </summary>
    Public Sub New()
        Me.PrintTableNoEndOfHeader = False
        Me.NotPrintOrderStaffCode = False
        Me.NotPrintNoCustomer = False
        Me.PrintQueueNoOrTableNoOrder = 0
        Me.PrintOrderComputer = False
    End Sub

    ''' <summary>
    ''' Uses the same separator rule as the printer property parser: pipe if one is present,
    ''' otherwise comma. Each flag becomes True only when its value is exactly 1, so a value such as
    ''' 2 leaves the flag False.
    ''' </summary>
    Public Shared Function SetJobOrderFormatPropertyForPrint(ByVal jobOrderFormatText As String) As JobOrderFormat_Data
        Dim printProperty As New JobOrderFormat_Data
        If jobOrderFormatText = "" Then Return printProperty

        Dim propertySplited() As String
        If InStr(jobOrderFormatText, "|") > 0 Then
            propertySplited = Split(jobOrderFormatText, "|")
        Else
            propertySplited = Split(jobOrderFormatText, ",")
        End If

        Dim propertyValue As Integer = pRoMiSeProgramProperty.ProgramPropertyFunction.GetPropertyValueFromArray(propertySplited, JobOrderFormat_Data.PROPERTY_TABLENOATENDOFHEADER, 0)
        If propertyValue = 1 Then printProperty.PrintTableNoEndOfHeader = True
        propertyValue = pRoMiSeProgramProperty.ProgramPropertyFunction.GetPropertyValueFromArray(propertySplited, JobOrderFormat_Data.PROPERTY_NOTPRINTORDERSTAFFCODE, 0)
        If propertyValue = 1 Then printProperty.NotPrintOrderStaffCode = True
        propertyValue = pRoMiSeProgramProperty.ProgramPropertyFunction.GetPropertyValueFromArray(propertySplited, JobOrderFormat_Data.PROPERTY_NOTPRINTNOCUSTOMER, 0)
        If propertyValue = 1 Then printProperty.NotPrintNoCustomer = True
        propertyValue = pRoMiSeProgramProperty.ProgramPropertyFunction.GetPropertyValueFromArray(propertySplited, JobOrderFormat_Data.PROPERTY_PRINTQUEUENOFROMTABLENO, 0)
        ' Values greater than CUSTOMERNAME (2) are reset to TABLENO (0), and every other value is
        ' stored as it is. For example, 5 becomes 0, 1 stays 1, and a negative value reaches the
        ' Case Else branch and is kept unchanged.
        Select Case propertyValue
            Case Is > JobOrderFormat_Data.PRINTQUEUENOANDTABLENOORDERING_CUSTOMERNAME
                printProperty.PrintQueueNoOrTableNoOrder = JobOrderFormat_Data.PRINTQUEUENOANDTABLENOORDERING_TABLENO
            Case Else
                printProperty.PrintQueueNoOrTableNoOrder = propertyValue
        End Select

        propertyValue = pRoMiSeProgramProperty.ProgramPropertyFunction.GetPropertyValueFromArray(propertySplited, JobOrderFormat_Data.PROPERTY_PRINTORDERCOMPUTER, 0)
        If propertyValue = 1 Then printProperty.PrintOrderComputer = True
        Return printProperty
    End Function

End Class

''' <summary>
''' One summary-print group: the names of the printers that share the same excluded printer-ID list
''' and summary printer-ID list. CreateListOfJobOrderSummaryProperty builds these groups from a
''' configuration string.
''' </summary>
Friend Class JobOrderSummaryPrinterListProperty_Data
    Public PrinterName() As String
    Public NotIncludeOrderForPrinterID As String
    Public SummaryAmountForPrinterID As String
    Public NoCopyForVoidOrder As Integer

    Public Const SUMMARYPROPERTY_NOTINCLUDEPRINTER As Integer = 1
    Public Const SUMMARYPROPERTY_SUMMARYFORPRINTER As Integer = 2
    ''' <summary>
    ''' Entries in the source string are separated by commas, the parts of one entry by pipes, and
    ''' printer IDs inside a part by slashes. After grouping, the slashes in the stored ID lists are
    ''' replaced with commas.
    ''' </summary>
    Public Const DELIMETER_PRINTERNAME As String = ","
    Public Const DELIMETER_PROPERTY As String = "|"
    Public Const DELIMETER_PRINTERID As String = "/"

    Public Sub New()
        ' Starts with an empty name array. The parser replaces it with a one-element array before
        ' adding the name.
        ReDim PrinterName(-1)
        Me.NotIncludeOrderForPrinterID = ""
        Me.SummaryAmountForPrinterID = ""
    End Sub

    ''' <summary>
    ''' Each comma-separated entry has the form name|excludedIDs|summaryIDs. Entries whose two ID
    ''' sets match an earlier group are merged into that group. For example, "A|1/2|3,B|2/1|3"
    ''' yields one record with names A and B, NotInclude "1,2" and Summary "3".
    ''' </summary>
    Public Shared Function CreateListOfJobOrderSummaryProperty(ByVal listOfPrinterName As String) As List(Of JobOrderSummaryPrinterListProperty_Data)
        Dim jobOrderSummaryPrinterList As New List(Of JobOrderSummaryPrinterListProperty_Data)
        ' By the Visual Basic Split rule, an empty input string gives a one-element array holding
        ' "". The loop therefore still produces one record, with an empty printer name.
        Dim jobOrderSummaryPrinterListSplitted() As String = Split(listOfPrinterName, JobOrderSummaryPrinterListProperty_Data.DELIMETER_PRINTERNAME)

        Dim jobOrderSummaryPrinterData As JobOrderSummaryPrinterListProperty_Data
        Dim jobOrderSummaryPrinterDataSplitted() As String
        For i As Integer = 0 To jobOrderSummaryPrinterListSplitted.Length - 1
            jobOrderSummaryPrinterDataSplitted = Split(jobOrderSummaryPrinterListSplitted(i), JobOrderSummaryPrinterListProperty_Data.DELIMETER_PROPERTY)
            jobOrderSummaryPrinterData = New JobOrderSummaryPrinterListProperty_Data
            jobOrderSummaryPrinterData.PrinterName = New String(0) {}
            ' Part 0 is always the printer name. The two ID lists are read from positions 1 and 2,
            ' with "" as the default argument.
            jobOrderSummaryPrinterData.PrinterName(0) = jobOrderSummaryPrinterDataSplitted(0)
            jobOrderSummaryPrinterData.NotIncludeOrderForPrinterID = pRoMiSeProgramProperty.ProgramPropertyFunction.GetPropertyTextValueFromArray(jobOrderSummaryPrinterDataSplitted, JobOrderSummaryPrinterListProperty_Data.SUMMARYPROPERTY_NOTINCLUDEPRINTER, "")
            jobOrderSummaryPrinterData.SummaryAmountForPrinterID = pRoMiSeProgramProperty.ProgramPropertyFunction.GetPropertyTextValueFromArray(jobOrderSummaryPrinterDataSplitted, JobOrderSummaryPrinterListProperty_Data.SUMMARYPROPERTY_SUMMARYFORPRINTER, "")
            ' Comparison happens while the ID lists are still slash-separated, because
            ' IsSamePrinterIDList splits on "/".
            AddOrUpdatePrinterNameInListOfJobOrderSummaryProperty(jobOrderSummaryPrinterData, jobOrderSummaryPrinterList)
        Next

        ' The slash-to-comma conversion runs only after all grouping is done. If commas were put
        ' in earlier, splitting on "/" would leave a single element, and matching would fall back
        ' to exact string equality.
        For Each jobOrderSummaryPrinterData In jobOrderSummaryPrinterList
            jobOrderSummaryPrinterData.NotIncludeOrderForPrinterID = jobOrderSummaryPrinterData.NotIncludeOrderForPrinterID.Replace(JobOrderSummaryPrinterListProperty_Data.DELIMETER_PRINTERID, JobOrderSummaryPrinterListProperty_Data.DELIMETER_PRINTERNAME)
            jobOrderSummaryPrinterData.SummaryAmountForPrinterID = jobOrderSummaryPrinterData.SummaryAmountForPrinterID.Replace(JobOrderSummaryPrinterListProperty_Data.DELIMETER_PRINTERID, JobOrderSummaryPrinterListProperty_Data.DELIMETER_PRINTERNAME)
        Next

        Return jobOrderSummaryPrinterList
    End Function

    ''' <summary>
    ''' Compares two slash-separated ID lists as sets. Order and repeated IDs do not matter, and
    ''' empty items are ignored. For example, "1/2/2" and "2/1" match, but "1/2" and "1" do not.
    ''' </summary>
    Private Shared Function IsSamePrinterIDList(ByVal printerIDList1 As String, ByVal printerIDList2 As String) As Boolean
        ' Identical strings match immediately, which also covers two empty strings.
        If printerIDList1 = printerIDList2 Then Return True
        Dim jobPrinterID1() As String = Split(printerIDList1, JobOrderSummaryPrinterListProperty_Data.DELIMETER_PRINTERID)
        Dim jobPrinterID2() As String = Split(printerIDList2, JobOrderSummaryPrinterListProperty_Data.DELIMETER_PRINTERID)
        ' Blanks out later repeats inside the first list so that each ID is matched only once.
        ' Empty items already count as blank.
        For i As Integer = 0 To jobPrinterID1.Length - 1
            If jobPrinterID1(i) <> "" Then
                For j As Integer = i + 1 To jobPrinterID1.Length - 1
                    If jobPrinterID1(j) = jobPrinterID1(i) Then jobPrinterID1(j) = ""
                Next
            End If
        Next

        Dim findSame As Boolean
        ' For each remaining ID in the first list, every equal item in the second list is blanked,
        ' repeats included, and the ID itself is blanked if any match was found. After this step,
        ' the only non-blank items are IDs that appear in just one of the lists.
        For i As Integer = 0 To jobPrinterID1.Length - 1
            If jobPrinterID1(i) <> "" Then
                findSame = False
                For j As Integer = 0 To jobPrinterID2.Length - 1
                    If jobPrinterID2(j) = jobPrinterID1(i) Then
                        jobPrinterID2(j) = ""
                        findSame = True
                    End If
                Next
                If findSame Then jobPrinterID1(i) = ""
            End If
        Next

        ' Any ID left in the first list is missing from the second list.
        For i As Integer = 0 To jobPrinterID1.Length - 1
            If jobPrinterID1(i) <> "" Then
                Return False
            End If
        Next

        ' Any ID left in the second list is missing from the first list. For example, comparing ""
        ' with "1" leaves "1" here, so the result is False.
        For i As Integer = 0 To jobPrinterID2.Length - 1
            If jobPrinterID2(i) <> "" Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Appends summaryData's names to the first existing record whose excluded and summary ID sets
    ''' both match, then returns. When no record matches, summaryData itself is added to the list. A
    ''' merged record keeps its own ID strings and does not take those of summaryData.
    ''' </summary>
    Private Shared Sub AddOrUpdatePrinterNameInListOfJobOrderSummaryProperty(ByVal summaryData As JobOrderSummaryPrinterListProperty_Data, ByRef printSummaryDataList As List(Of JobOrderSummaryPrinterListProperty_Data))
        Dim canInsertData As Boolean = True

        For Each printSummaryData As JobOrderSummaryPrinterListProperty_Data In printSummaryDataList
            ' And evaluates both comparisons every time. A record counts as a match only when both
            ' ID sets are equal.
            If IsSamePrinterIDList(summaryData.NotIncludeOrderForPrinterID, printSummaryData.NotIncludeOrderForPrinterID) And _
                    IsSamePrinterIDList(summaryData.SummaryAmountForPrinterID, printSummaryData.SummaryAmountForPrinterID) Then
                For i As Integer = 0 To summaryData.PrinterName.Length - 1
                    ' Setting the upper bound to the current length grows the array by exactly one
                    ' slot. The next line then fills that slot.
                    ReDim Preserve printSummaryData.PrinterName(printSummaryData.PrinterName.Length)
                    printSummaryData.PrinterName(printSummaryData.PrinterName.Length - 1) = summaryData.PrinterName(i)
                Next
                ' Returning here means each entry is merged into at most one existing record.
                Return
            End If
        Next

        If canInsertData Then
            printSummaryDataList.Add(summaryData)
        End If
    End Sub

End Class

''' <summary>
''' Options for summary printing, parsed from the third colon-separated part of a setting string:
''' the number of copies for void orders and three on/off flags.
''' </summary>
Friend Class JobOrderSummaryPrintProperty_Data
    Public NoCopyForVoidOrder As Integer
    Public IsPrintReasonForVoidOrder As Boolean
    Public IncludeOrderComment As Boolean
    Public PrintNoSubmitOrderAtQueueHeader As Boolean

    Public Const SUMMARYPROPERTY_NOCOPYFORVOIDORDER As Integer = 0
    Public Const SUMMARYPROPERTY_PRINTREASONFORVOIDORDER As Integer = 1
    Public Const SUMMARYPROPERTY_PRINTORDERCOMMENT As Integer = 2
    Public Const SUMMARYPROPERTY_PRINTNOSUBMITORDERATQUEUEHEADER As Integer = 3

    ''' <summary>
    ''' Every value starts at 0 or False. These defaults are returned for an empty string or for a
    ''' string with fewer than three colon-separated parts.
    ''' </summary>
    Public Sub New()
        Me.NoCopyForVoidOrder = 0
        Me.IsPrintReasonForVoidOrder = False
        Me.IncludeOrderComment = False
        Me.PrintNoSubmitOrderAtQueueHeader = False
    End Sub

    Public Shared Function SetJobOrderSummaryPropertyForPrint(ByVal printSummaryTextValue As String) As JobOrderSummaryPrintProperty_Data
        Dim printProperty As New JobOrderSummaryPrintProperty_Data
        If printSummaryTextValue = "" Then Return printProperty

        ' Only part 2 is used. For "a:b:2|1|0|1" the result is NoCopyForVoidOrder 2,
        ' IsPrintReasonForVoidOrder True, IncludeOrderComment False and
        ' PrintNoSubmitOrderAtQueueHeader True. Any parts after index 2 are ignored.
        Dim propertySplited() As String = Split(printSummaryTextValue, ":")
        If propertySplited.Length <= 2 Then Return printProperty

        ' Part 2 is then split by pipe when it contains one, and by comma otherwise, the same rule
        ' the other parsers use.
        If InStr(propertySplited(2), "|") > 0 Then
            propertySplited = Split(propertySplited(2), "|")
        Else
            propertySplited = Split(propertySplited(2), ",")
        End If

        ' The copy count is stored as read, with 0 as the default argument. The three flags that
        ' follow are True only for the value 1.
        printProperty.NoCopyForVoidOrder = pRoMiSeProgramProperty.ProgramPropertyFunction.GetPropertyValueFromArray(propertySplited, JobOrderSummaryPrintProperty_Data.SUMMARYPROPERTY_NOCOPYFORVOIDORDER, 0)
        Dim propertyValue As Integer = pRoMiSeProgramProperty.ProgramPropertyFunction.GetPropertyValueFromArray(propertySplited, JobOrderSummaryPrintProperty_Data.SUMMARYPROPERTY_PRINTREASONFORVOIDORDER, 0)
        If propertyValue = 1 Then
            printProperty.IsPrintReasonForVoidOrder = True
        Else
            printProperty.IsPrintReasonForVoidOrder = False
        End If

        propertyValue = pRoMiSeProgramProperty.ProgramPropertyFunction.GetPropertyValueFromArray(propertySplited, JobOrderSummaryPrintProperty_Data.SUMMARYPROPERTY_PRINTORDERCOMMENT, 0)
        If propertyValue = 1 Then
            printProperty.IncludeOrderComment = True
        Else
            printProperty.IncludeOrderComment = False
        End If

        propertyValue = pRoMiSeProgramProperty.ProgramPropertyFunction.GetPropertyValueFromArray(propertySplited, JobOrderSummaryPrintProperty_Data.SUMMARYPROPERTY_PRINTNOSUBMITORDERATQUEUEHEADER, 0)
        If propertyValue = 1 Then
            printProperty.PrintNoSubmitOrderAtQueueHeader = True
        Else
            printProperty.PrintNoSubmitOrderAtQueueHeader = False
        End If

        Return printProperty
    End Function

End Class

''' <summary>
''' Identifies one KDS order-detail step for automatic printing by transaction, computer, order
''' detail, process, KDS and step. AlreadyProcess marks whether the entry has been handled.
''' </summary>
Friend Class KDSDetailForAutoPrint_Data
    Public TransactionID As Integer
    Public ComputerID As Integer
    Public OrderDetailID As Integer
    Public KDSProcessID As Integer
    Public KDSID As Integer
    Public KDSStep As Integer
    Public AlreadyProcess As Boolean

    ''' <summary>
    ''' Copies the IDs into a new record and sets AlreadyProcess to False.
    ''' </summary>
    Public Shared Function NewKDSDetailForAutoPrint(ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As Integer, ByVal processID As Integer, ByVal kdsID As Integer, ByVal kdsStep As Integer) As KDSDetailForAutoPrint_Data
        Dim kdsDetailForPrintData As New KDSDetailForAutoPrint_Data
        kdsDetailForPrintData.TransactionID = transID
        kdsDetailForPrintData.ComputerID = transComID
        kdsDetailForPrintData.OrderDetailID = orderID
        kdsDetailForPrintData.KDSProcessID = processID
        kdsDetailForPrintData.KDSID = kdsID
        kdsDetailForPrintData.KDSStep = kdsStep
        kdsDetailForPrintData.AlreadyProcess = False
        Return kdsDetailForPrintData
    End Function

End Class

''' <summary>
''' One row of KDS print output: order and product text, timing values, table and seat, and the
''' print type. IsForPrintSummary is derived from that print type.
''' </summary>
Friend Class KDSDetailForPrint_Data
    Public TransactionID As Integer
    Public ComputerID As Integer
    Public OrderDetailID As Integer
    Public KDSProcessID As Integer
    Public SaleMode As Integer
    Public SaleModeName As String
    Public ProductHeader As String
    Public ProductName As String
    Public ProductComment As String
    Public ProductSetType As Integer
    Public OrderLinkID As Integer
    Public Amount As Decimal
    Public KDSDate As Date
    Public KDSStartTime As Date
    Public KDSFinishTime As Date
    Public ProcessStartTime As Date
    Public ProcessFinishTime As Date
    Public ProcessMinute As Integer
    Public DisplayTableName As String
    Public SeatNo As String
    Public KDSOrderNo As Integer
    Public KDSStatus As Integer
    Public PrintStaffName As String
    Public IsForPrintSummary As Boolean
    Public ForPrintType As KDSPrintType

    ''' <summary>
    ''' The integer codes accepted by NewKDSDetailForPrint. The KDSPrintType enum uses the same
    ''' values, so each code and its enum member share one number.
    ''' </summary>
    Friend Const KDSPRINT_PRINTKDS As Integer = 0
    Friend Const KDSPRINT_PRINTSUMMARY As Integer = 1
    Friend Const KDSPRINT_REPRINTKDS As Integer = 2
    Friend Const KDSPRINT_REPRINTSUMMARY As Integer = 3

    Friend Enum KDSPrintType
        PrintKDS = KDSPRINT_PRINTKDS
        PrintSummary = KDSPRINT_PRINTSUMMARY
        RePrintKDS = KDSPRINT_REPRINTKDS
        RePrintSummary = KDSPRINT_REPRINTSUMMARY
    End Enum

    ''' <summary>
    ''' Copies every argument into a new record, then turns the integer forPrintType into the enum
    ''' and the summary flag.
    ''' </summary>
    Public Shared Function NewKDSDetailForPrint(ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As Integer, ByVal processID As Integer, ByVal saleMode As Integer, ByVal saleModeName As String, _
                                                ByVal productHeader As String, ByVal productName As String, ByVal comment As String, ByVal productSetType As Integer, _
                                                ByVal orderLinkID As Integer, ByVal amount As Decimal, ByVal kdsDate As Date, ByVal startTime As Date, ByVal finishTime As Date, _
                                                ByVal processStartTime As Date, ByVal processFinishTime As Date, ByVal processMinute As Integer, ByVal displayTableName As String, ByVal seatNo As String, _
                                                ByVal kdsOrderNo As Integer, ByVal kdsStatus As Integer, ByVal printStaffName As String, ByVal forPrintType As Integer) As KDSDetailForPrint_Data
        Dim kdsDetailForPrintData As New KDSDetailForPrint_Data
        kdsDetailForPrintData.TransactionID = transID
        kdsDetailForPrintData.ComputerID = transComID
        kdsDetailForPrintData.OrderDetailID = orderID
        kdsDetailForPrintData.KDSProcessID = processID
        kdsDetailForPrintData.SaleMode = saleMode
        kdsDetailForPrintData.SaleModeName = saleModeName
        kdsDetailForPrintData.ProductHeader = productHeader
        kdsDetailForPrintData.ProductName = productName
        kdsDetailForPrintData.ProductComment = comment
        kdsDetailForPrintData.ProductSetType = productSetType
        kdsDetailForPrintData.OrderLinkID = orderLinkID
        kdsDetailForPrintData.Amount = amount
        kdsDetailForPrintData.KDSDate = kdsDate
        kdsDetailForPrintData.KDSStartTime = startTime
        kdsDetailForPrintData.KDSFinishTime = finishTime
        kdsDetailForPrintData.ProcessStartTime = processStartTime
        kdsDetailForPrintData.ProcessFinishTime = processFinishTime
        kdsDetailForPrintData.ProcessMinute = processMinute
        kdsDetailForPrintData.DisplayTableName = displayTableName
        kdsDetailForPrintData.SeatNo = seatNo
        kdsDetailForPrintData.KDSOrderNo = kdsOrderNo
        kdsDetailForPrintData.KDSStatus = kdsStatus
        kdsDetailForPrintData.PrintStaffName = printStaffName
        ' Both summary types, 1 and 3, set IsForPrintSummary to True, and both KDS types, 0 and 2,
        ' set it to False. Any other code, such as 7, falls back to PrintKDS with the flag False.
        Select Case forPrintType
            Case KDSDetailForPrint_Data.KDSPRINT_PRINTKDS
                kdsDetailForPrintData.ForPrintType = KDSDetailForPrint_Data.KDSPrintType.PrintKDS
                kdsDetailForPrintData.IsForPrintSummary = False
            Case KDSDetailForPrint_Data.KDSPRINT_PRINTSUMMARY
                kdsDetailForPrintData.ForPrintType = KDSDetailForPrint_Data.KDSPrintType.PrintSummary
                kdsDetailForPrintData.IsForPrintSummary = True
            Case KDSDetailForPrint_Data.KDSPRINT_REPRINTKDS
                kdsDetailForPrintData.ForPrintType = KDSDetailForPrint_Data.KDSPrintType.RePrintKDS
                kdsDetailForPrintData.IsForPrintSummary = False
            Case KDSDetailForPrint_Data.KDSPRINT_REPRINTSUMMARY
                kdsDetailForPrintData.ForPrintType = KDSDetailForPrint_Data.KDSPrintType.RePrintSummary
                kdsDetailForPrintData.IsForPrintSummary = True
            Case Else
                kdsDetailForPrintData.ForPrintType = KDSDetailForPrint_Data.KDSPrintType.PrintKDS
                kdsDetailForPrintData.IsForPrintSummary = False
        End Select

        Return kdsDetailForPrintData
    End Function

    ''' <summary>
    ''' Builds a row and puts it in kdsPrintList. When the row has a product header and a nonzero
    ''' order link, it goes directly after the first contiguous run of rows with that same header
    ''' and link. Otherwise it is appended at the end.
    ''' </summary>
    Public Shared Sub InsertKDSDetailToPrintList(ByRef kdsPrintList As List(Of KDSDetailForPrint_Data), _
                                                ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As Integer, ByVal processID As Integer, ByVal saleMode As Integer, ByVal saleModeName As String, _
                                                ByVal productHeader As String, ByVal productName As String, ByVal comment As String, ByVal productSetType As Integer, _
                                                ByVal orderLinkID As Integer, ByVal amount As Decimal, ByVal kdsDate As Date, ByVal startTime As Date, ByVal finishTime As Date, _
                                                ByVal processStartTime As Date, ByVal processFinishTime As Date, ByVal processMinute As Integer, ByVal displayTableName As String, ByVal seatNo As String, _
                                                ByVal kdsOrderNo As Integer, ByVal kdsStatus As Integer, ByVal printStaffName As String, ByVal forPrintType As Integer)
        Dim kdsPrintData As KDSDetailForPrint_Data = NewKDSDetailForPrint(transID, transComID, orderID, processID, saleMode, saleModeName, productHeader, productName, comment, productSetType, _
                                                                          orderLinkID, amount, kdsDate, startTime, finishTime, processStartTime, processFinishTime, processMinute, displayTableName, seatNo, kdsOrderNo, kdsStatus, _
                                                                          printStaffName, forPrintType)

        '=========== Find position to insert
        Dim foundHeader As Boolean
        ' Stays -1 when there is no header or link, when no existing row matches, or when the
        ' matching run continues to the end of the list. In each of these cases the row is
        ' appended.
        Dim headerInserteAt As Integer = -1
        Dim kdsDetailForInput As KDSDetailForPrint_Data
        If kdsPrintData.ProductHeader <> "" And kdsPrintData.OrderLinkID <> 0 Then
            foundHeader = False
            ' Scans until the first row that follows a match but does not itself match. For
            ' example, with [A1, H5, H5, B2] a new H5 row gets index 3, which gives [A1, H5, H5,
            ' new, B2]. Only the first run found is extended.
            For i As Integer = 0 To kdsPrintList.Count - 1
                kdsDetailForInput = kdsPrintList(i)
                If kdsPrintData.ProductHeader = kdsDetailForInput.ProductHeader And kdsPrintData.OrderLinkID = kdsDetailForInput.OrderLinkID Then
                    foundHeader = True
                Else
                    If foundHeader Then
                        headerInserteAt = i
                        Exit For
                    End If
                End If
            Next
        End If
        '=========================================

        If headerInserteAt = -1 Then
            kdsPrintList.Add(kdsPrintData)
        Else
            ' Insert moves the row at headerInserteAt and every row after it one position down, so
            ' the new row ends up at the end of its header group.
            kdsPrintList.Insert(headerInserteAt, kdsPrintData)
        End If
    End Sub

End Class
