' Builds the header part of a job order and a few related helpers, each appending print lines to
' the shared arrayPOSOrderToPrint list, so lines print in the order they are added.
' GenerateJobOrderHeader adds blocks in a fixed sequence: deposit detail, printer name, reprint
' title, configured header rows, the table/queue line, book number, date and staff, customer
' count, receipt reference, then printer name again for non-Elvatia systems.
' GenerateJobOrderTableNo chooses whether table, queue or customer name leads that line.
' GenerateJobOrderForOrderComment expands an order's comments into indented lines. The last two
' methods apply the same ProductSetType rules to the leading rows whose PrinterID is -99: one
' queries the database with retries, the other rewrites printer columns in place.
Imports POSTypeClass
Imports FrontCenterObjectLib
Imports pRoMiSeUtil
Imports FrontUtil
Imports POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage
Imports pRoMiSeProgramProperty
Imports POSDBSQLFront
Imports POSMySQL.POSControl
Imports POSPrintUtilityNET
Imports POSPrintUtil
Imports POSOrderProcessSQL
Partial Public Class POSPrintJobOrder
#Region "Variable"

#End Region

#Region "Generate Job Order"
    ''' <summary>
    ''' Appends every header line for one job order. Callers must start from the list state they
    ''' want, because this only appends and never clears arrayPOSOrderToPrint.
    ''' </summary>
    Private Sub GenerateJobOrderHeader(ByVal transactionSaleMode As Integer, _
                                           ByVal printDateTime As DateTime, ByVal bookNumber As String, ByVal orderStaffName As String, ByVal reprintHeader As String, _
                                           ByVal dtJobOrderHeader As DataTable, ByVal dtDepositDetail As DataTable, ByVal tableNo As String, ByVal allMergeTableNo As String, ByVal noCustomer As Integer, ByVal orderComputer As String, _
                                           ByVal memberCode As String, ByVal customerName As String, ByVal queueNo As String, ByVal billReceiptRef As String, ByVal isPrintRed As Boolean, ByVal printRecordNo As Integer)

        ' Both conditions are evaluated, and deposit detail goes in first only for deposit sales
        ' when the config value is non-zero.
        If transactionSaleMode = POSTypeClass.SaleMode.DepositSaleMode And clsUtilData.DepositSaleMode_ConfigSetting.PrintDepositDetailInJobOrder <> 0 Then
            '## Generate  Customer, Deposit Code, Mem Code, Recipient , Deposit Detail
            GenerateJobOrderForDepositDetail(clsVariable, dtDepositDetail)
        End If

        ' Elvatia prints the printer name at the very top with style 18. Every other company
        ' prints it at the end of the header with style 13 (see the check further down).
        If jobOrderProperty.PrinterNameAtHeader <> "" Then
            '## Add Printer Name at Top Format Job Order
            Select Case clsUtilData.POSMainSystemCompany
                Case POSTypeClass.MainSystemForCompany.Company_Elvatia
                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData("", jobOrderProperty.PrinterNameAtHeader, "", 18, False, 0))
            End Select
        End If

        Dim tableNoIsQueueNo As Boolean
        ' When program property 2 equals 1, tableNo gets the table word in front before it reaches
        ' GenerateJobOrderTableNo, and tableNoIsQueueNo later stops counter shops from printing
        ' the customer line.
        If pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 2, 0) = 1 Then
            tableNoIsQueueNo = True
            tableNo = POSLanguageFunction.GetLanguageText(25, 25, "โต๊ะ") & " " & tableNo '"โต๊ะ
        Else
            tableNoIsQueueNo = False
        End If

        ' The reprint title is added only when the caller passes non-empty text, so first prints
        ' have no such line.
        If reprintHeader <> "" Then
            '## Reprint Job Header
            arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(reprintHeader, "", 7, isPrintRed))
        End If

        ' Configured header rows are added only when the table has rows, and they always come
        ' before the table/queue line unless that line is moved to the end.
        If dtJobOrderHeader.Rows.Count <> 0 Then
            '## Add Job Order Header
            GenerateJobOrderForHeaderOrFooter(clsVariable, dtJobOrderHeader, True, 0)
        End If

        ' This call and the one after the receipt reference test the same flag in opposite ways,
        ' so the table/queue line prints exactly once, either before or after the date block.
        If jobOrderFormat.PrintTableNoEndOfHeader = False Then
            GenerateJobOrderTableNo(tableNo, allMergeTableNo, memberCode, customerName, queueNo, isPrintRed, printRecordNo)
        End If

        Dim txtOrder As String
        Dim txtCustomer As String

        ' The book number line needs both a non-zero RecordInOrderBook computer property and a
        ' non-empty bookNumber, so an empty book number prints nothing even when the property is
        ' on.
        If clsUtilData.POSComputerProperty("RecordInOrderBook") <> 0 And bookNumber <> "" Then
            '## Check Order Book
            txtOrder = POSLanguageFunction.GetLanguageText(25, 28, "รายการที่ ") & " " & bookNumber '"รายการที่"
            arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(txtOrder, "", 0, isPrintRed))
        End If

        Select Case clsUtilData.POSMainSystemCompany
            Case POSTypeClass.MainSystemForCompany.Company_Elvatia
                '                                                                       วัน/เดือน/ปี, เวลา , รหัสพนักงาน
                '## Add Print Date
                txtOrder = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForDisplay(printDateTime, clsUtilData.StringFormat_PrintReceiptDateTime, clsUtilData.CurrentCultureString)
                ' For Elvatia, staff name goes on the date line only when the customer count is
                ' hidden. Otherwise it goes in the second column of the customer line.
                If jobOrderFormat.NotPrintNoCustomer Then
                    txtOrder = txtOrder & " " & orderStaffName
                End If

                arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(txtOrder, "", 0, isPrintRed))

                '## Add Customer and Staff name                    "ลูกค้า : "
                If jobOrderFormat.NotPrintNoCustomer = False Then
                    ' The customer count is joined to the label as text; for example, 3 customers
                    ' gives the label, a space, then "3", with the staff name in the second
                    ' column.
                    txtOrder = POSLanguageFunction.GetLanguageText(25, 29, "ลูกค้า :") & " " & noCustomer
                    txtCustomer = orderStaffName
                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(txtOrder, txtCustomer, 0, isPrintRed))
                End If
            Case Else
                '## Add Print Date & Staff
                '                                                                       วัน/เดือน/ปี, เวลา , รหัสพนักงาน
                txtOrder = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForDisplay(printDateTime, clsUtilData.StringFormat_PrintReceiptDateTime, clsUtilData.CurrentCultureString) & " " & orderStaffName
                ' Outside Elvatia the staff name always follows the date on one line, whatever the
                ' customer-count setting.
                arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(txtOrder, "", 0, isPrintRed))

                ' Only counter and fast-food interfaces get a customer or computer line; any other
                ' interface stops after the date line.
                Select Case clsUtilData.POSCurrentInterface
                    Case POSTypeClass.ShopType.CounterType
                        ' Exit Select leaves the interface Select, so a counter shop in this mode
                        ' skips both the customer count and the order computer.
                        If tableNoIsQueueNo Then
                            Exit Select
                        End If
                        '## Add Customer and Computer Time                    "ลูกค้า : "
                        If jobOrderFormat.NotPrintNoCustomer = False Then
                            '## Add no Customer and Staff name in Column2
                            If jobOrderFormat.PrintOrderComputer Then
                                txtCustomer = orderComputer
                            Else
                                txtCustomer = ""
                            End If
                            arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(POSLanguageFunction.GetLanguageText(25, 29, "ลูกค้า : ") & " " & noCustomer, txtCustomer, 0, isPrintRed))
                        ElseIf jobOrderFormat.PrintOrderComputer Then
                            '## Add Staff name
                            arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(orderComputer, "", 0, isPrintRed))
                        End If

                    ' Fast-food shops follow the same rules as counter shops, except that
                    ' tableNoIsQueueNo has no effect here.
                    Case POSTypeClass.ShopType.FastFoodType
                        '## Add Customer and Computer Time                    "ลูกค้า : "
                        If jobOrderFormat.NotPrintNoCustomer = False Then
                            '## Add no Customer and Staff name in Column2
                            If jobOrderFormat.PrintOrderComputer Then
                                txtCustomer = orderComputer
                            Else
                                txtCustomer = ""
                            End If
                            arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(POSLanguageFunction.GetLanguageText(25, 29, "ลูกค้า : ") & " " & noCustomer, txtCustomer, 0, isPrintRed))
                        ElseIf jobOrderFormat.PrintOrderComputer Then
                            '## Add Staff name
                            arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(orderComputer, "", 0, isPrintRed))
                        End If
                End Select
        End Select

        ' The reference line appears only when the program property equals 2 and billReceiptRef is
        ' non-empty; other values of that property add nothing here.
        If pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, ProgramPropertyFunction.ProgramProperty.PrintBillReceiptReferenceNo, 0) = 2 And billReceiptRef <> "" Then
            '## Add Receipt Ref
            txtOrder = POSLanguageFunction.GetLanguageText(25, 44, "Ref.") & " " & billReceiptRef
            arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(txtOrder, "", 0, isPrintRed))
        End If

        If jobOrderFormat.PrintTableNoEndOfHeader = True Then
            GenerateJobOrderTableNo(tableNo, allMergeTableNo, memberCode, customerName, queueNo, isPrintRed, printRecordNo)
        End If

        If jobOrderProperty.PrinterNameAtHeader <> "" Then
            '## Add Printer Name
            Select Case clsUtilData.POSMainSystemCompany
                ' This case is left empty because Elvatia already printed the printer name at the
                ' top, which keeps the name from printing twice.
                Case POSTypeClass.MainSystemForCompany.Company_Elvatia
                Case Else
                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData("", jobOrderProperty.PrinterNameAtHeader, "", 13, False, 0))
            End Select
        End If
    End Sub
    '## Generating Table No,Queue No and Customer Name in End of Header   
    Private Sub GenerateJobOrderTableNo(ByVal orderTableNo As String, ByVal allMergeTableNo As String, _
                                        ByVal memberCode As String, ByVal customerName As String, ByVal queueNo As String, ByVal isPrintRed As Boolean, ByVal printRecordNo As Integer)
        Dim txtOrder As String
        Dim txtCustomer As String

        ' Both company branches choose the leading identifier the same way; only Elvatia adds the
        ' table word in every order and prints the merged-table line.
        Select Case clsUtilData.POSMainSystemCompany
            Case POSTypeClass.MainSystemForCompany.Company_Elvatia
                Dim showFirstValue As Integer
                ' Only counter shops use the configured order. Every other interface is fixed at
                ' 1, so queue number comes before table number.
                If clsUtilData.POSCurrentInterface = ShopType.CounterType Then
                    showFirstValue = jobOrderFormat.PrintQueueNoOrTableNoOrder
                Else
                    showFirstValue = 1
                End If
                ' Order 2 tries customer name, then queue, then table; 1 tries queue, then table;
                ' any other value tries table, then queue. For example, with order 2, a blank
                ' name, queue "A12" and table "5", the line is "A12".
                Select Case showFirstValue
                    Case 2
                        If Trim(customerName) <> "" Then
                            txtOrder = customerName
                        ElseIf Trim(queueNo) <> "" Then
                            txtOrder = queueNo
                        ElseIf Trim(orderTableNo) <> "" Then
                            txtOrder = POSLanguageFunction.GetLanguageText(25, 25, "โต๊ะ") & " " & orderTableNo
                        Else
                            ' When every value is blank the line falls back to customerName, which
                            ' may itself be blank.
                            txtOrder = customerName
                        End If
                    Case 1
                        If Trim(queueNo) <> "" Then
                            txtOrder = queueNo
                        ElseIf Trim(orderTableNo) <> "" Then
                            txtOrder = POSLanguageFunction.GetLanguageText(25, 25, "โต๊ะ") & " " & orderTableNo
                        Else
                            txtOrder = customerName
                        End If
                    Case Else
                        If Trim(orderTableNo) <> "" Then
                            txtOrder = POSLanguageFunction.GetLanguageText(25, 25, "โต๊ะ") & " " & orderTableNo
                        ElseIf Trim(queueNo) <> "" Then
                            txtOrder = queueNo
                        Else
                            txtOrder = customerName
                        End If
                End Select

                ' A printRecordNo of -1 means no record number. Any other value, such as 3, adds
                ' "P# 3" in the second column and uses style 8 instead of 6.
                If printRecordNo <> -1 Then
                    txtCustomer = "P# " & printRecordNo
                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(txtOrder, txtCustomer, 8, isPrintRed))
                Else
                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(txtOrder, "", 6, isPrintRed))
                End If


                '## Case Print All MergeBill for Fast Food
                If allMergeTableNo <> "" Then


                    txtOrder = POSLanguageFunction.GetLanguageText(25, 36, "จากโต๊ะ") & " " & allMergeTableNo '"จากโต๊ะ

                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(txtOrder, "", 6, isPrintRed))
                End If

            Case Else
                Dim showFirstValue As Integer
                ' The selection mirrors the Elvatia branch, but this branch never adds a
                ' merged-table line.
                If clsUtilData.POSCurrentInterface = ShopType.CounterType Then
                    showFirstValue = jobOrderFormat.PrintQueueNoOrTableNoOrder
                Else
                    showFirstValue = 1
                End If
                Select Case showFirstValue
                    Case 2
                        If Trim(customerName) <> "" Then
                            txtOrder = customerName
                        ElseIf Trim(queueNo) <> "" Then
                            txtOrder = queueNo
                        ElseIf Trim(orderTableNo) <> "" Then
                            txtOrder = POSLanguageFunction.GetLanguageText(25, 25, "โต๊ะ") & " " & orderTableNo
                            '"โต๊ะ
                        Else
                            txtOrder = customerName
                        End If

                    ' Unlike order 2 and the Elvatia branch, orders 1 and other here print the
                    ' table number without the table word.
                    Case 1
                        If Trim(queueNo) <> "" Then
                            txtOrder = queueNo
                        ElseIf Trim(orderTableNo) <> "" Then
                            txtOrder = orderTableNo
                        Else
                            txtOrder = customerName
                        End If
                    Case Else
                        If Trim(orderTableNo) <> "" Then
                            txtOrder = orderTableNo
                        ElseIf Trim(queueNo) <> "" Then
                            txtOrder = queueNo
                        Else
                            txtOrder = customerName
                        End If
                End Select

                If printRecordNo <> -1 Then
                    txtCustomer = "P# " & printRecordNo
                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(txtOrder, txtCustomer, 8, isPrintRed))
                Else
                    arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(txtOrder, "", 6, isPrintRed))
                End If
        End Select
    End Sub

    Public Sub GenerateJobOrderForOrderComment(ByVal printOrderDetailID As Integer, ByVal orderAmount As Decimal, ByVal dtComment As DataTable, ByVal isPrintRed As Boolean, ByVal isPrintTabBeforeComment As Boolean)
        ' A set bolPrintRedCommentToKitchen forces red printing for comments, whatever the caller
        ' passed.
        If bolPrintRedCommentToKitchen Then
            isPrintRed = True
        End If
        Dim i As Integer
        Dim j As Integer
        Dim commentRows As DataRow()
        Dim commentText As String
        Dim commentSplit() As String

        Dim isLastRow As Boolean


        ' Rows with ForPrintKDSType 2 are excluded only when that column exists; otherwise every
        ' comment linked to the order detail is selected.
        If dtComment.Columns.Contains("ForPrintKDSType") Then
            commentText = "CommentForOrderID = " & printOrderDetailID & " AND ForPrintKDSType <> " & 2
        Else
            commentText = "CommentForOrderID = " & printOrderDetailID
        End If
        commentRows = dtComment.Select(commentText)

        For i = 0 To commentRows.Length - 1
            ' A null comment is replaced with an empty string in the source row itself, so the
            ' caller's DataTable is changed and Split never receives DBNull.
            If IsDBNull(commentRows(i).Item("Comment")) = True Then
                commentRows(i).Item("Comment") = ""
            End If
            ' Each "//" starts a new printed line. For example, "no ice//less sugar" prints " **
            ' no ice" and then "    less sugar", so only the first line has the marker and later
            ' lines are indented to match.
            commentSplit = Split(commentRows(i).Item("Comment"), "//")
            For j = 0 To commentSplit.Length - 1
                If j = commentSplit.Length - 1 Then
                    isLastRow = True
                Else
                    isLastRow = False
                End If

                If j = 0 Then
                    commentText = " ** "
                Else
                    commentText = "    "
                End If
                commentText = commentText & commentSplit(j)

                ' Amount and price are added only to the last piece, so a split comment shows its
                ' quantity once, at the end.
                If isLastRow Then
                    Select Case commentRows(i).Item("ProductSetType")
                        ' For type 14 the amount is shown only when it exceeds 1; for example, 2
                        ' prints " 2 " and 1 prints nothing.
                        Case 14
                            If commentRows(i).Item("Amount") > 1 Then
                                commentText = commentText & " " & Format(commentRows(i).Item("Amount"), clsUtilData.StringFormat_Amount) & " "
                            End If

                        Case 15
                            ' With program property 24 set to 1, a comment amount equal to the
                            ' order amount prints as " 1 "; for example, order 2 with comment 2
                            ' shows 1, while comment 4 shows the formatted 4.
                            If pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 24, 0) = 1 Then
                                If orderAmount = commentRows(i).Item("Amount") Then
                                    commentText = commentText & " 1 "
                                Else
                                    commentText = commentText & " " & Format(commentRows(i).Item("Amount"), clsUtilData.StringFormat_Amount) & " "
                                End If
                            Else
                                commentText = commentText & " " & Format(commentRows(i).Item("Amount"), clsUtilData.StringFormat_Amount) & " "
                            End If
                            Select Case pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, ProgramPropertyMenber.ShowPriceInJobOrder, 0)
                                Case PrintPricePortionEnum.PerItem
                                    commentText = commentText & " - (" & Format(commentRows(i).Item("Price"), clsUtilData.StringFormat_Price) & ")"
                                Case PrintPricePortionEnum.PerTransaction
                                    ' Per-transaction pricing multiplies price by amount; for
                                    ' example, price 10 with amount 3 prints " - (30)" in the
                                    ' price format.
                                    commentText = commentText & " - (" & Format(commentRows(i).Item("Price") * commentRows(i).Item("Amount"), clsUtilData.StringFormat_Price) & ")"
                            End Select
                    End Select
                End If

                ' The tab indent is added after the marker, so it goes in front of " ** " or the
                ' four-space indent.
                If isPrintTabBeforeComment Then
                    commentText = "     " & commentText
                End If

                arrayPOSOrderToPrint.Add(PrintJobOrder_Data.NewPrintOrderData(commentText, "", 4, isPrintRed))
            Next
        Next
    End Sub

    '## Create String Of Order Process for Print on BarCode 
    Private Function CreateOrderProcessStringForPrintBarCode(ByVal processNo As String) As String
        Dim strResult As String
        strResult = processNo
        ' The process number is left-padded with zeros to six characters; for example, "42"
        ' becomes "000042", and values of six or more characters come back unchanged.
        While Microsoft.VisualBasic.Len(strResult) < 6
            strResult = "0" & strResult
        End While
        Return strResult
    End Function
    '## Create DataTable Order of Own Printer which have PrinterID = -99
    Private Function DataTableForSelectPrinter(ByVal transID As Integer, ByVal transComID As Integer, ByVal dtPrintOrder As DataTable) As DataTable
        Dim dtForPrinter As New DataTable
        Dim orderDetailIDList As String = ""
        Dim isForOwnPrinter As Boolean
        Dim i As Integer
        ' The scan stops at the first row whose PrinterID is not -99, so it relies on all such
        ' rows coming first in dtPrintOrder.
        For i = 0 To dtPrintOrder.Rows.Count - 1
            isForOwnPrinter = False
            If dtPrintOrder.Rows(i).Item("PrinterID") <> -99 Then
                Exit For
            End If
            ' Type -6 rows count only when PrintFlexibleProductFromItsOwnPrinter is 0, types 6 and
            ' 7 only when it is 1, and every other type always counts.
            Select Case dtPrintOrder.Rows(i).Item("ProductSetType")
                Case -6
                    If dtPrintOrder.Rows(i).Item("PrintFlexibleProductFromItsOwnPrinter") = 0 Then
                        isForOwnPrinter = True
                    End If
                Case 6, 7
                    If dtPrintOrder.Rows(i).Item("PrintFlexibleProductFromItsOwnPrinter") = 1 Then
                        isForOwnPrinter = True
                    End If
                Case Else
                    isForOwnPrinter = True
            End Select

            If isForOwnPrinter Then
                orderDetailIDList = orderDetailIDList & dtPrintOrder.Rows(i).Item("OrderDetailID") & ", "
            End If
        Next

        ' The trailing ", " is removed, so "12, 15, " becomes "12, 15". An empty list becomes
        ' "-1", so the query never receives an empty ID list.
        If orderDetailIDList <> "" Then
            orderDetailIDList = Mid(orderDetailIDList, 1, Len(orderDetailIDList) - 2)
        Else
            orderDetailIDList = "-1"
        End If

        Dim bolDone As Boolean = False
        Dim attemptCount As Integer = 0
        ' Each failure is logged with its retry count and the query is retried at once. When the
        ' third failure makes attemptCount 3, a message is shown only when not run from the print
        ' manager, and an empty DataTable is returned.
        Do Until bolDone
            Try
                dtForPrinter = JobOrderSQL.GetOrderForDisplayInSelectOwnPrinter(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, orderDetailIDList)
                bolDone = True
            Catch ex As Exception
                attemptCount += 1
                POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, "Error when try to create DataTable for Selected Own Printer." & vbLf & "TransactionID = " & transID & ", ComputerID = " & transComID & " #Retry " & attemptCount & vbLf & ex.ToString)
                If attemptCount > 2 Then
                    '## Cannot load DB
                    If clsVariable.FromPrintManager = False Then
                        MessageDialog("Error when try to create DataTable for Selected Own Printer." & vbLf & ex.Message, "Error", MessageBoxIcon.Hand)
                    End If
                    Return New DataTable
                End If
            End Try
        Loop
        Return dtForPrinter

    End Function

    ''' <summary>
    ''' Uses the same leading -99 rows and the same type rules as DataTableForSelectPrinter, but
    ''' writes the own printer's ID and name straight into dtOrder.
    ''' </summary>
    Private Sub SetOrderingAndPrinterInOrderDetailForPrintJobOrder(ByVal dtOrder As DataTable, ByVal ownPrinterID As Integer, ByVal ownPrinterName As String)
        Dim dtOwnPrinter As New DataTable

        Dim i As Integer
        For i = 0 To dtOrder.Rows.Count - 1
            If dtOrder.Rows(i).Item("PrinterID") <> -99 Then
                Exit For
            End If
            Select Case dtOrder.Rows(i).Item("ProductSetType")
                Case -6
                    If dtOrder.Rows(i).Item("PrintFlexibleProductFromItsOwnPrinter") = 0 Then
                        dtOrder.Rows(i).Item("PrinterID") = ownPrinterID
                        dtOrder.Rows(i).Item("PrinterName") = ownPrinterName
                    End If
                Case 6, 7
                    If dtOrder.Rows(i).Item("PrintFlexibleProductFromItsOwnPrinter") = 1 Then
                        dtOrder.Rows(i).Item("PrinterID") = ownPrinterID
                        dtOrder.Rows(i).Item("PrinterName") = ownPrinterName
                    End If
                Case Else
                    dtOrder.Rows(i).Item("PrinterID") = ownPrinterID
                    dtOrder.Rows(i).Item("PrinterName") = ownPrinterName
            End Select
        Next

        '## Set PrinterID and PrinterName in OrderDetail which it's condimentForFlexibleProduct or BuyXFreeY and own Flexible Product Print From Its Own Printer also.
        For i = 0 To dtOrder.Rows.Count - 1
            Select Case dtOrder.Rows(i).Item("ProductSetType")
                Case 6, 7
                    If dtOrder.Rows(i).Item("PrintFlexibleProductFromItsOwnPrinter") = 1 Then
                        Dim k As Integer
                        For k = 0 To dtOrder.Rows.Count - 1
                            Select Case dtOrder.Rows(k).Item("ProductSetType")
                                Case -6
                                    If dtOrder.Rows(k).Item("OrderLinkID") = dtOrder.Rows(i).Item("OrderDetailID") Then
                                        ' This runs after the first pass, so a parent's printer
                                        ' replaces any own-printer values the first pass gave to a
                                        ' linked -6 row.
                                        dtOrder.Rows(k).Item("PrinterID") = dtOrder.Rows(i).Item("PrinterID")
                                        dtOrder.Rows(k).Item("PrinterName") = dtOrder.Rows(i).Item("PrinterName")
                                        dtOrder.Rows(k).Item("PrintGroup") = dtOrder.Rows(i).Item("PrintGroup")
                                    End If
                            End Select
                        Next
                    End If
            End Select
        Next
    End Sub
#End Region

End Class
