' Handles the work done after an order is submitted for printing. SetSubmitStatusOrder works out
' stock deductions first. It then retries a serializable transaction on the shared connection in
' clsVariable.POSConn, up to three attempts. Each attempt records order book rows, stamps staff
' and submit time on each status group, assigns printers and writes the reduced stock.
' KDS_CheckForKDSRedirectToPrinter reads the shop's redirect printer and hands it to
' KDS_AutoSetKDSStatusAndPrint. That method tags KDS process details with the printer, finishes
' each process and prints details and summaries. PrintChangeOrderFromPocketPC gathers table, staff
' and transaction data for a table move and returns the result of RePrintJobOrder.
Imports POSDBSQLFront

Imports MySql.Data
Imports MySql.Data.MySqlClient

Partial Public Class POSPrintJobOrder


#Region "New OutOfStock And Set Status Submit Order for print"


#Region "Auto Setting Status To Ready For KDS And Print To Printer (for Machine that not support KDS)"

    ''' <summary>
    ''' Acts only when the redirect query returns at least one row and the first row's ToPrinterID
    ''' is non-zero. Any later rows are ignored.
    ''' </summary>
    Private Sub KDS_CheckForKDSRedirectToPrinter(ByVal transID As Integer, ByVal transComID As Integer, ByVal kdsProcessID() As Integer, ByVal orderStaffID As Integer, ByVal finishDateTime As DateTime)
        Dim tb As DataTable = JobOrderSQL.GetPrinterTemperaryReDirectTo(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSShopID, 1, False)

        ' No row means no redirect is set, so nothing is finished or printed.
        If tb.Rows.Count = 0 Then
            Exit Sub
        Else
            ' A ToPrinterID of zero is treated the same as having no redirect.
            If tb.Rows(0)("ToPrinterID") = 0 Then
                Exit Sub
            Else
                KDS_AutoSetKDSStatusAndPrint(transID, transComID, kdsProcessID, orderStaffID, finishDateTime, tb.Rows(0)("ToPrinterID"))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs in a fixed order: fetch detail rows for the given processes, drop adjacent duplicates,
    ''' write the redirect printer ID per process and step, finish each process, print each detail,
    ''' then print one summary per process. The printer ID is written before the finish and print
    ''' calls, so those calls run against rows that already carry the redirect printer.
    ''' </summary>
    Private Sub KDS_AutoSetKDSStatusAndPrint(ByVal transID As Integer, ByVal transComID As Integer, ByVal kdsProcessID() As Integer, ByVal orderStaffID As Integer, ByVal finishDateTime As DateTime, ByVal toPrinterID As Integer)
        Dim i As Integer
        Dim dtAllDetail As DataTable
        Dim previousOrderDetailID As Integer = -1
        Dim lsDetail As New List(Of KDSDetailForAutoPrint_Data)
        Dim kdsDetail As KDSDetailForAutoPrint_Data

        ' Stays zero and goes unchanged to every finish call below.
        Dim keepItemOnKDSLine As Integer = 0

        Dim strKDSProcessID As String = ""

        ' Builds a comma list of process IDs and trims the trailing ", ". For example, {3, 7}
        ' becomes "3, 7, " and then "3, 7". An empty array gives "-1", so the list passed to the
        ' query is never empty.
        For i = 0 To kdsProcessID.Length - 1
            strKDSProcessID = strKDSProcessID & kdsProcessID(i) & ", "
        Next
        If strKDSProcessID <> "" Then
            strKDSProcessID = Mid(strKDSProcessID, 1, Len(strKDSProcessID) - 2)
        Else
            strKDSProcessID = "-1"
        End If

        dtAllDetail = JobOrderSQL.GetKDSOrderProcessForAutoPrint(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, strKDSProcessID)

        ''Prepare Data For Update KDS status And Print out
        For i = 0 To dtAllDetail.Rows.Count - 1
            ' Keeps only the first row of each OrderDetailID. This only removes duplicates
            ' when rows with the same OrderDetailID are next to each other. previousOrderDetailID
            ' starts at -1, so the first row is always added.
            If previousOrderDetailID <> dtAllDetail.Rows(i)("OrderDetailID") Then
                ' Each kept row becomes one detail object carrying the transaction, computer,
                ' order detail, process, KDS and step values.
                lsDetail.Add(KDSDetailForAutoPrint_Data.NewKDSDetailForAutoPrint(dtAllDetail.Rows(i)("TransactionID"), dtAllDetail.Rows(i)("ComputerID"), dtAllDetail.Rows(i)("OrderDetailID"), dtAllDetail.Rows(i)("ProcessID"), dtAllDetail.Rows(i)("KDSID"), dtAllDetail.Rows(i)("KDSStep")))
            End If

            ' Updated on every row, kept or not, so each comparison is against the row just
            ' before.
            previousOrderDetailID = dtAllDetail.Rows(i)("OrderDetailID")
        Next

        '''''''''''''''''''''''''''''''''''''''''''Update printer ID in KDS Order Process Detail here

        Dim strOrderProcessDetailID As String
        ' Groups details by the pair of KDSProcessID and KDSStep, so each pair gets one printer
        ' update. For example, with A(p1,s1), B(p1,s2) and C(p1,s1), the first pass sends "A, C"
        ' for step s1 and the second sends "B". The pass for C finds it already marked and sends
        ' nothing. The inner loop also matches the outer item itself, so it is always included and
        ' marked.
        For Each kdsDetail In lsDetail
            ' Reset for each outer item, so an item already handled in an earlier group leaves the
            ' string empty and skips the update.
            strOrderProcessDetailID = ""
            If Not kdsDetail.AlreadyProcess Then
                For Each kdsDetail2 As KDSDetailForAutoPrint_Data In lsDetail
                    If kdsDetail2.KDSProcessID = kdsDetail.KDSProcessID And kdsDetail2.KDSStep = kdsDetail.KDSStep And Not kdsDetail2.AlreadyProcess Then
                        strOrderProcessDetailID = strOrderProcessDetailID & kdsDetail2.OrderDetailID & ", "
                        kdsDetail2.AlreadyProcess = True
                    End If
                Next
            End If

            If strOrderProcessDetailID <> "" Then
                strOrderProcessDetailID = Mid(strOrderProcessDetailID, 1, Len(strOrderProcessDetailID) - 2)
                ' The call receives the step but not the process ID; the grouped detail IDs and
                ' the redirect printer ID complete the arguments.
                JobOrderSQL.UpdatePrinterIDInKDSOrderProcessDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, strOrderProcessDetailID, kdsDetail.KDSStep, toPrinterID)
            End If
        Next

        ''Update KDS Status
        Dim statusKDSItemID() As Integer = {}

        ' One finish call per process ID passed in, each with the same staff, finish time and
        ' empty status array.
        For i = 0 To kdsProcessID.Length - 1
            ''Update KDS status
            POSOrderProcessSQL.POSOrderProcessSQL.KDS_FinishProcessDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, -1, kdsProcessID(i), -1, 0, 0, orderStaffID, finishDateTime, keepItemOnKDSLine, statusKDSItemID)
        Next

        ''Print tp Printer
        For Each kdsDetail In lsDetail
            ' Each detail kept after removing duplicates is printed individually, with an empty
            ' detail-ID string and this computer's ID.
            strOrderProcessDetailID = ""
            KDS_PrintOrderProcessToPrinter(transID, transComID, kdsDetail.KDSProcessID, kdsDetail.KDSStep, kdsDetail.KDSID, kdsDetail.OrderDetailID, FrontUtil.clsUtilData.POSComputerID, strOrderProcessDetailID)
        Next

        ''Print Summary to printer
        For i = 0 To kdsProcessID.Length - 1
            strOrderProcessDetailID = ""
            ' A summary is printed for every process ID passed in, including ones that returned no
            ' detail rows.
            KDS_PrintOrderProcessSummaryToPrinter(transID, transComID, kdsProcessID(i), FrontUtil.clsUtilData.POSComputerID, strOrderProcessDetailID)
        Next

    End Sub

#End Region

    ''' <summary>
    ''' Returns True with an empty resultText once the transaction commits. It returns False with a
    ''' message after the third failed attempt. Stock amounts are computed once, before the loop.
    ''' The status grouping, order book rows, printer runs and stock writes are redone in every
    ''' attempt. An empty dtOrderForPrint skips the status and printer updates, but the stock step
    ''' and commit still run and True is returned.
    ''' </summary>
    Private Function SetSubmitStatusOrder(ByVal transID As Integer, ByVal transComID As Integer, ByVal updateDataInDepositOrderTable As Boolean, ByVal dtOrderForPrint As DataTable, ByVal orderStaffID As Integer, ByVal orderFromComID As Integer, ByVal orderFromTableID As Integer, ByVal submitTime As DateTime, ByVal skipPrintOrder As Boolean, ByRef resultText As String) As Boolean
        Dim canExit As Boolean = False

        ' Formatted once and reused for the submit-time updates and the stock updates, so both
        ' carry the same timestamp.
        Dim submitOrderTime As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(submitTime)
        Dim orderDetailIDForPrint() As Integer = {}
        Dim bonusDetailIDForPrint() As Integer = {}
        Dim orderDetailIDForPrintSpa() As Integer = {}

        ' Hold how many IDs each group holds in the current attempt; a zero count skips that
        ' group's update.
        Dim indexOrderForPrint As Short
        Dim indexBonusOrderForPrint As Short
        Dim indexOrderForPrintSpa As Short

        Dim lastStep As String = ""
        Dim canUpdate As Boolean

        Dim dtOutOfStock As New DataTable
        Dim strWhereProductID As String
        Dim outOfStockProductID() As Integer = {}
        Dim outOfStockAmount() As Decimal = {}
        Dim IsExist As Boolean
        Dim productFromSQL As DataTable
        Dim noCurrentStock As Decimal

        Dim productInProductSetSQL As DataTable

        Dim i, j, k As Integer

        ''
        ''Calculate Out of stock product
        If FrontUtil.clsUtilData.POSOutOfStockType = POSTypeClass.OutOfStockProduct.Check Then
            ' At this stage the string holds order detail IDs, not product IDs, and an empty table
            ' yields "-1".
            strWhereProductID = ""

            For i = 0 To dtOrderForPrint.Rows.Count - 1
                strWhereProductID = strWhereProductID & dtOrderForPrint.Rows(i)("OrderDetailID") & ", "
            Next

            If strWhereProductID = "" Then
                strWhereProductID = "-1"
            Else
                strWhereProductID = Mid(strWhereProductID, 1, Len(strWhereProductID) - 2)
            End If

            productFromSQL = JobOrderSQL.GetProductForUpdateOutOfStockProduct(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, strWhereProductID)

            ' Cleared and reused to collect the product IDs whose stock is read inside the
            ' transaction.
            strWhereProductID = ""
            For i = 0 To productFromSQL.Rows.Count - 1

                ' Rows whose ProductSetType equals ComponentProduct are neither listed nor
                ' deducted on their own.
                If productFromSQL.Rows(i)("ProductSetType") = EnumProductType.ComponentProduct Then
                    Continue For

                Else
                    strWhereProductID = strWhereProductID & productFromSQL.Rows(i)("ProductID") & ", "

                    ' outOfStockProductID and outOfStockAmount are parallel arrays grown by one
                    ' slot each time; index k of the amount array is the quantity to deduct for
                    ' the product at index k.
                    ReDim Preserve outOfStockProductID(outOfStockProductID.Length)
                    outOfStockProductID(outOfStockProductID.Length - 1) = productFromSQL.Rows(i)("ProductID")


                    ' A null TotalAmount is written back into the row as 0, so both the direct
                    ' amount and the set multiplication below use 0.
                    If IsDBNull(productFromSQL.Rows(i)("TotalAmount")) Then
                        productFromSQL.Rows(i)("TotalAmount") = 0
                    End If

                    ReDim Preserve outOfStockAmount(outOfStockAmount.Length)
                    outOfStockAmount(outOfStockAmount.Length - 1) = productFromSQL.Rows(i)("TotalAmount")

                    ''Case Product belong to product set that keep stock in it.
                    If productFromSQL.Rows(i)("ProductSetType") = EnumProductSetType.ProductSet Then
                        ' Reads the set's component products for the current POS date and the
                        ' row's sale mode.
                        productInProductSetSQL = POSDBSQLFront.POSProductSQL.GetProductInProductSet(clsVariable.POSDBUtil, clsVariable.POSConn, productFromSQL.Rows(i)("ProductID"), FrontUtil.clsUtilData.POSCurrentDate, productFromSQL.Rows(i)("SaleMode"))

                        For j = 0 To productInProductSetSQL.Rows.Count - 1
                            IsExist = False

                            ' Scans every entry, including top-level products. Each entry with the
                            ' component's ID gets TotalAmount times ProductAmount added. For
                            ' example, a set sold twice with a component amount of 3 adds 6.
                            For k = 0 To outOfStockProductID.Length - 1
                                If productInProductSetSQL.Rows(j)("ProductID") = outOfStockProductID(k) Then
                                    outOfStockAmount(k) = outOfStockAmount(k) + (productFromSQL.Rows(i)("TotalAmount") * productInProductSetSQL.Rows(j)("ProductAmount"))

                                    IsExist = True
                                End If
                            Next

                            ' A component not yet listed is appended with its own amount, and its
                            ' ID joins the query list; IDs already listed are not added to that
                            ' list again.
                            If Not IsExist Then
                                ReDim Preserve outOfStockProductID(outOfStockProductID.Length)
                                outOfStockProductID(outOfStockProductID.Length - 1) = productInProductSetSQL.Rows(j)("ProductID")

                                ReDim Preserve outOfStockAmount(outOfStockAmount.Length)
                                outOfStockAmount(outOfStockAmount.Length - 1) = productFromSQL.Rows(i)("TotalAmount") * productInProductSetSQL.Rows(j)("ProductAmount")

                                strWhereProductID = strWhereProductID & productInProductSetSQL.Rows(j)("ProductID") & ", "
                            End If
                        Next
                    End If

                End If
            Next

            ' Same trimming as before; "-1" when no product qualified.
            If strWhereProductID = "" Then
                strWhereProductID = "-1"
            Else
                strWhereProductID = Mid(strWhereProductID, 1, Len(strWhereProductID) - 2)
            End If
        End If

        Dim calculateAllStepProcess As Boolean ''เอาไว้เช็คว่าต้องคำนวณ Process time ในแต่ละขั้น (การ + process time ของ order item นั้น กับของเก่า) 
        ''หรือไม่
        If FrontUtil.clsUtilData.POSCalculateAllStepProcessTime Then
            calculateAllStepProcess = True
        Else
            calculateAllStepProcess = False
        End If

        ' Counts failed attempts; with the check for more than 2, the third failure ends the loop.
        Dim count As Integer = 0

        ' The loop repeats until a commit succeeds or the failure limit returns early.
        canUpdate = False
        Dim transactionSQL As MySqlTransaction

        While (Not canUpdate)
            ' Each attempt opens a new serializable transaction on the shared connection; every
            ' write below that takes transactionSQL joins it.
            transactionSQL = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)

            Try
                ' A retry fills the three lists afresh.
                indexOrderForPrint = 0
                indexOrderForPrintSpa = 0
                indexBonusOrderForPrint = 0
                ' Status 1 or 2 goes to the normal list, 6 or 8 to the spa list and 7 to the bonus
                ' list. Rows with any other status join no list but still get order book and
                ' printer handling.
                For i = 0 To dtOrderForPrint.Rows.Count - 1
                    Select Case dtOrderForPrint.Rows(i)("OrderStatusID")
                        Case 2, 1
                            ReDim Preserve orderDetailIDForPrint(indexOrderForPrint)
                            orderDetailIDForPrint(indexOrderForPrint) = dtOrderForPrint.Rows(i)("OrderDetailID")

                            indexOrderForPrint = indexOrderForPrint + 1

                        Case 6, 8
                            ReDim Preserve orderDetailIDForPrintSpa(indexOrderForPrintSpa)
                            orderDetailIDForPrintSpa(indexOrderForPrintSpa) = dtOrderForPrint.Rows(i)("OrderDetailID")

                            indexOrderForPrintSpa = indexOrderForPrintSpa + 1

                        Case 7
                            ReDim Preserve bonusDetailIDForPrint(indexBonusOrderForPrint)
                            bonusDetailIDForPrint(indexBonusOrderForPrint) = dtOrderForPrint.Rows(i)("OrderDetailID")

                            indexBonusOrderForPrint = indexBonusOrderForPrint + 1
                    End Select

                    'Record to book order if program set 
                    If FrontUtil.clsUtilData.POSComputerProperty("RecordInOrderBook") <> 0 Then
                        ' lastStep is set before each database step so the error log and
                        ' resultText name the step that failed.
                        lastStep = "Record In OrderBook."
                        JobOrderSQL.InsertNewBookOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transactionSQL, dtOrderForPrint.Rows(i)("OrderDetailID"), transID, transComID, dtOrderForPrint.Rows(i)("OrderBookNo"), dtOrderForPrint.Rows(i)("OrderNumber"))
                    End If

                    ' Set on the first row, so it is True exactly when the table has at least one
                    ' row.
                    canExit = True
                Next

                If canExit Then

                    '            ''''''''''''''''''Update Order Staff And Order Submit Time
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''


                    If indexOrderForPrint > 0 Then
                        lastStep = "Update Staff And Submit Time for Print Order"
                        ' The normal, bonus and spa groups each pass their own code (1, 5 and 6)
                        ' with the same staff, table, time and settings.
                        JobOrderSQL.UpdateOrderStaffComIDAndOrderPrintStatusAndSubmitTime(clsVariable.POSDBUtil, clsVariable.POSConn, transactionSQL, orderDetailIDForPrint, transID, transComID, orderStaffID, orderFromComID, orderFromTableID, 1, submitOrderTime, skipPrintOrder, calculateAllStepProcess, FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen"), updateDataInDepositOrderTable)
                    End If

                    If indexBonusOrderForPrint > 0 Then
                        lastStep = "Update Staff And Submit Time for Print Bonus Order"
                        JobOrderSQL.UpdateOrderStaffComIDAndOrderPrintStatusAndSubmitTime(clsVariable.POSDBUtil, clsVariable.POSConn, transactionSQL, bonusDetailIDForPrint, transID, transComID, orderStaffID, orderFromComID, orderFromTableID, 5, submitOrderTime, skipPrintOrder, calculateAllStepProcess, FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen"), updateDataInDepositOrderTable)
                    End If

                    If indexOrderForPrintSpa > 0 Then
                        lastStep = "Update Staff And Submit Time for Print Spa Order"
                        JobOrderSQL.UpdateOrderStaffComIDAndOrderPrintStatusAndSubmitTime(clsVariable.POSDBUtil, clsVariable.POSConn, transactionSQL, orderDetailIDForPrintSpa, transID, transComID, orderStaffID, orderFromComID, orderFromTableID, 6, submitOrderTime, skipPrintOrder, calculateAllStepProcess, FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen"), updateDataInDepositOrderTable)
                    End If


                    ''FINISH UPDATE SUBMIT TIME
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''


                    ''UPDATE PRINTER
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    Dim beforePrinterID As String = ""
                    ' The starting values cannot match a real row, so the first row always opens a
                    ' new run.
                    Dim beforePrintgroup As Integer = -1
                    Dim strOrderDetailID As String = ""
                    lastStep = "Update PrinterID for Order"

                    For i = 0 To dtOrderForPrint.Rows.Count - 1

                        ' Merges only adjacent rows sharing PrinterID and PrintGroup. For example,
                        ' rows 10 and 11 on P1/G1, 12 on P2/G1 and 13 on P1/G1 give three updates:
                        ' "10, 11", then "12", then "13".
                        If beforePrinterID <> dtOrderForPrint.Rows(i)("PrinterID") Or beforePrintgroup <> dtOrderForPrint.Rows(i)("PrintGroup") Then
                            If strOrderDetailID <> "" Then

                                strOrderDetailID = Mid(strOrderDetailID, 1, Len(strOrderDetailID) - 2)
                                ' Flushes the run just closed, using the printer and group it was
                                ' built under, before the new run starts.
                                JobOrderSQL.UpdatePrinterIDForPrintOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transactionSQL, transID, transComID, strOrderDetailID, beforePrinterID, beforePrintgroup, updateDataInDepositOrderTable)
                            End If

                            beforePrinterID = dtOrderForPrint.Rows(i)("PrinterID")
                            beforePrintgroup = dtOrderForPrint.Rows(i)("PrintGroup")
                            strOrderDetailID = ""
                        End If

                        strOrderDetailID = strOrderDetailID & dtOrderForPrint.Rows(i)("OrderDetailID") & ", "

                    Next

                    ' The final run is never flushed inside the loop, so it is written here.
                    If strOrderDetailID <> "" Then

                        strOrderDetailID = Mid(strOrderDetailID, 1, Len(strOrderDetailID) - 2)
                        JobOrderSQL.UpdatePrinterIDForPrintOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transactionSQL, transID, transComID, strOrderDetailID, beforePrinterID, beforePrintgroup, updateDataInDepositOrderTable)
                    End If

                    'FINISH UPDATE PRINTER
                End If

                If FrontUtil.clsUtilData.POSOutOfStockType = POSTypeClass.OutOfStockProduct.Check Then
                    ' The stock is read inside the transaction, so a terminal submitting at the
                    ' same time waits for it or retries, and reads the stock this one leaves.
                    dtOutOfStock = POSDBSQLFront.POSProductSQL.GetCurrentOutOfStockProduct(clsVariable.POSDBUtil, clsVariable.POSConn, strWhereProductID, FrontUtil.clsUtilData.POSShopID)
                    Dim arrTmpDataRow() As DataRow
                    For i = 0 To outOfStockProductID.Length - 1
                        ' Finds the product's row in the stock table just read; a product with no
                        ' row is left untouched.
                        arrTmpDataRow = dtOutOfStock.Select("ProductID = " & outOfStockProductID(i))

                        If arrTmpDataRow.Length > 0 Then
                            ' Subtracts the deduction and clamps at zero. For example, a stock of
                            ' 5 with an amount of 8 is stored as 0.
                            noCurrentStock = arrTmpDataRow(0)("CurrentStock") - outOfStockAmount(i)

                            If noCurrentStock < 0 Then
                                noCurrentStock = 0
                            End If
                            ' A product listed twice deducts its second amount from what the
                            ' first left.
                            arrTmpDataRow(0)("CurrentStock") = noCurrentStock

                            ' Writes the clamped stock with the submit time and staff inside the
                            ' same transaction, so a rollback discards it too.
                            POSDBSQLFront.POSProductSQL.UpdateOutOfStockProduct(clsVariable.POSDBUtil, clsVariable.POSConn, transactionSQL, outOfStockProductID(i), FrontUtil.clsUtilData.POSShopID, noCurrentStock, submitOrderTime, orderStaffID)
                        End If
                    Next
                End If

                transactionSQL.Commit()
                ' Ends the retry loop only after a successful commit.
                canUpdate = True

            Catch ex As Exception
                ' Counted before rollback, so the log shows the attempt number starting at 1.
                count = count + 1
                transactionSQL.Rollback()

                ' The delete calls take no transaction argument, and their errors are swallowed so
                ' logging and the retry still happen.
                Try
                    ''Delete data In order book first
                    For i = 0 To dtOrderForPrint.Rows.Count - 1
                        If FrontUtil.clsUtilData.POSComputerProperty("RecordInOrderBook") <> 0 Then
                            JobOrderSQL.DeleteExistBookOrder(clsVariable.POSDBUtil, clsVariable.POSConn, dtOrderForPrint.Rows(i)("OrderDetailID"), transID, transComID)
                        End If
                    Next
                Catch exOrderBook As Exception

                End Try

                ' Each failed attempt is logged with the step, the IDs, the attempt number and the
                ' full exception text.
                POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, "Error when try to update order status after print." & vbLf & _
                "At Step : " & lastStep & vbLf & _
                         "Order From ComputerID = " & orderFromComID & ", TransactionID = " & transID & ", ComputerID = " & transComID & " #Retry " & count & vbLf & _
                         ex.ToString)

                ' After the third failure, resultText joins lastStep and ex.Message directly, with
                ' no separator.
                If count > 2 Then
                    resultText = "Error when try to update order status after print." & vbLf & _
                "At Step : " & lastStep & ex.Message
                    Return False
                End If
            End Try

        End While

        ' Cleared on success so the caller sees no leftover message.
        resultText = ""
        Return True
    End Function

#End Region

    ''' <summary>
    ''' An empty changeOrderID means the whole order moved. The given IDs are narrowed to details
    ''' whose status is wait-print or finish-print. Table, staff and transaction data then fill the
    ''' header, and the result is RePrintJobOrder's. It returns True without printing when the
    ''' transaction is not found.
    ''' </summary>
    Function PrintChangeOrderFromPocketPC(ByVal transactionID As Integer, ByVal computerID As Integer, ByVal fromTableID As Integer, ByVal toTableID As Integer, ByVal changeOrderID As String, ByVal orderStaffID As Integer, ByVal orderFromComID As Integer, ByRef resultText As String) As Boolean
        Dim changeFullDetail As Boolean
        Dim transactionType As Integer
        Dim dtTransaction As DataTable
        Dim noCustomer As Integer
        Dim saleMode As Integer
        Dim transactionName As String
        Dim reasonForChange As String
        Dim allText As String
        Dim fromTableName As String
        Dim toTableName As String
        Dim strAllTableName As String
        Dim saleDate As DateTime
        Dim staffCode As String
        Dim staffFirstName As String
        Dim staffLastName As String

        Dim canSplitVoidDetail As Boolean

        ' Decided from the caller's input before filtering, so a partial request stays partial
        ' even if filtering changes the list.
        If changeOrderID <> "" Then
            changeFullDetail = False
        Else
            changeFullDetail = True
        End If

        ' Two statuses joined with a comma for the detail-ID filter.
        Dim lsStatus As String = POSTypeClass.POSOrderStatus.WaitPrintToKitchen _
            & "," & POSTypeClass.POSOrderStatus.FinishPrintToKitchen

        ''Filter only change detail that already order
        changeOrderID = JobOrderSQL.GetListOfOrderDetailID(clsVariable.POSDBUtil, clsVariable.POSConn, transactionID _
                                                                   , computerID, changeOrderID, lsStatus)

        fromTableName = POSDBSQLFront.POSManageTransaction.GetTableName(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID)
        toTableName = POSDBSQLFront.POSManageTransaction.GetTableName(clsVariable.POSDBUtil, clsVariable.POSConn, toTableID)

        dtTransaction = POSDBSQLFront.POSMemberStaff.GetStaffDetail(clsVariable.POSDBUtil, clsVariable.POSConn, orderStaffID)

        ' A missing staff record leaves code and names as empty strings.
        If dtTransaction.Rows.Count <> 0 Then
            staffCode = dtTransaction.Rows(0)("StaffCode")
            staffFirstName = dtTransaction.Rows(0)("StaffFirstName")
            staffLastName = dtTransaction.Rows(0)("StaffLastName")
        Else
            staffCode = ""
            staffFirstName = ""
            staffLastName = ""
        End If

        dtTransaction = POSDBSQLFront.POSManageTransaction.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transactionID, computerID, True)

        ' Nothing is printed, and resultText is left as the caller passed it.
        If dtTransaction.Rows.Count = 0 Then
            Return True
        Else
            ' A zero IsSplitTransaction disables split void details; any other value enables them.
            If dtTransaction.Rows(0)("IsSplitTransaction") = 0 Then
                canSplitVoidDetail = False
            Else
                canSplitVoidDetail = True
            End If

            noCustomer = dtTransaction.Rows(0)("NoCustomer")

            If IsDBNull(dtTransaction.Rows(0)("TransactionName")) Then
                ' Writes "" into the row, because assigning DBNull to a String below would throw.
                dtTransaction.Rows(0)("TransactionName") = ""
            End If

            ' Only Traditional and BowlingAndBilliard interfaces carry the transaction name; every
            ' other interface sends it blank.
            Select Case FrontUtil.clsUtilData.POSCurrentInterface
                Case POSTypeClass.ShopType.Restaurant
                    transactionName = ""

                Case POSTypeClass.ShopType.Traditional, POSTypeClass.ShopType.BowlingAndBilliard
                    transactionName = dtTransaction.Rows(0)("TransactionName")
                    noCustomer = dtTransaction.Rows(0)("NoCustomer")

                Case Else
                    transactionName = ""
            End Select

            ' A null SaleDate falls back to today's date.
            If Not IsDBNull(dtTransaction.Rows(0)("SaleDate")) Then
                saleDate = dtTransaction.Rows(0)("SaleDate")
            Else
                saleDate = Now.Date
            End If

            ' NoPrintBillDetail above zero selects the with-price types, and full or partial picks
            ' between all and partial. That gives four possible types.
            If dtTransaction.Rows(0)("NoPrintBillDetail") > 0 Then
                If changeFullDetail Then
                    transactionType = POSTypeClass.POSTransactionType.MoveAllTableWithPrice
                Else
                    transactionType = POSTypeClass.POSTransactionType.MovePartialTableWithPrice
                End If
            Else
                If changeFullDetail Then
                    transactionType = POSTypeClass.POSTransactionType.MoveAllTableNoPrice
                Else
                    transactionType = POSTypeClass.POSTransactionType.MovePartialTableNoPrice
                End If
            End If

            saleMode = dtTransaction.Rows(0)("SaleMode")

        End If


        Select Case transactionType
            Case POSTypeClass.POSTransactionType.MoveAllTableWithPrice, POSTypeClass.POSTransactionType.MoveAllTableNoPrice
                ' Only move-all types get a reason, taken from the language text with a built-in
                ' default; partial moves send an empty reason.
                reasonForChange = FrontUtil.POSLanguageFunction.GetLanguageText(25, 1, "ย้ายรายการทั้งหมด ")

            Case Else
                reasonForChange = ""
        End Select

        ' The table label sent to the reprint has the form "A1->B2", built from the from and to
        ' table names.
        allText = ""

        ''Use for Normal Interface
        strAllTableName = fromTableName & "->" & toTableName

        ' The destination table ID is passed as the order's table, alongside the "from->to" label
        ' and the chosen transaction type.
        Return RePrintJobOrder(transactionID, computerID, changeOrderID, saleMode, toTableID, strAllTableName, noCustomer, transactionName, False, orderStaffID, _
                               staffCode, staffFirstName, staffLastName, saleDate, orderFromComID, transactionType, reasonForChange, allText, canSplitVoidDetail, True, resultText)

    End Function

End Class
