Imports POSPrintJobOrder

''' <summary>
''' The rules that turn the settings strings of the database into print settings.
''' </summary>
Public Class SettingsStringTests

    <Fact>
    Public Sub ProductNameSplitsAtDotBracketAndIndentsTheSecondLine()
        ' The name is split at ".(". The first line pads the amount to three characters before the
        ' name ("2" plus two spaces), and the second line is indented by three spaces.
        Dim lines() As String = JobOrderModule.CreateStringForPrintProductNameToKitchen("2", "Rice.(no salt)")
        Assert.Equal("2  Rice", lines(0))
        Assert.Equal("   (no salt)", lines(1))

        ' A six-character amount is neither padded nor cut, and a name without ".(" leaves the
        ' second line empty.
        lines = JobOrderModule.CreateStringForPrintProductNameToKitchen("123456", "Fried Noodle")
        Assert.Equal("123456Fried Noodle", lines(0))
        Assert.Equal("", lines(1))
    End Sub

    <Fact>
    Public Sub PrinterPropertyReadsEachPositionAndKeepsDefaults()
        ' Fields are split at "|": width, top margin, lines after printing, line spacing, printer
        ' name, order spacing, left margin. The comma inside the printer name stays part of that
        ' name.
        Dim printerProperty = JobOrderProperty_Data.SetJobOrderPrinterPropertyForPrint(80, "76|2|3|1|KITCHEN, HOT|4|5")
        Assert.Equal(76, printerProperty.PaperWidth)
        Assert.Equal(2, printerProperty.TopMargin)
        Assert.Equal(3, printerProperty.AfterPrintLine)
        Assert.Equal(1, printerProperty.SpaceBetweenLine)
        Assert.Equal("KITCHEN, HOT", printerProperty.PrinterNameAtHeader)
        Assert.Equal(4, printerProperty.SpaceBetweenOrder)
        Assert.Equal(5, printerProperty.LeftMargin)

        ' Here the blank first field keeps the 58 passed in, the top margin comes out as 1, and
        ' the printer name defaults to empty.
        printerProperty = JobOrderProperty_Data.SetJobOrderPrinterPropertyForPrint(58, ",1")
        Assert.Equal(58, printerProperty.PaperWidth)
        Assert.Equal(1, printerProperty.TopMargin)
        Assert.Equal("", printerProperty.PrinterNameAtHeader)
    End Sub

    <Fact>
    Public Sub FormatFlagsTurnOnOnlyForOneAndOrderingFallsBackToTableNo()
        ' This comma-separated form is accepted. A flag is on only at 1, so the 2 in the second
        ' field leaves NotPrintOrderStaffCode off, and the 5 in the fourth field falls back to
        ' ordering by table number.
        Dim format = JobOrderFormat_Data.SetJobOrderFormatPropertyForPrint("1,2,1,5,1")
        Assert.True(format.PrintTableNoEndOfHeader)
        Assert.False(format.NotPrintOrderStaffCode)
        Assert.True(format.NotPrintNoCustomer)
        Assert.Equal(JobOrderFormat_Data.PRINTQUEUENOANDTABLENOORDERING_TABLENO, format.PrintQueueNoOrTableNoOrder)
        Assert.True(format.PrintOrderComputer)

        ' The "|" form works too, and 2 in the fourth field selects ordering by customer name.
        format = JobOrderFormat_Data.SetJobOrderFormatPropertyForPrint("0|0|0|2")
        Assert.Equal(JobOrderFormat_Data.PRINTQUEUENOANDTABLENOORDERING_CUSTOMERNAME, format.PrintQueueNoOrTableNoOrder)
    End Sub

    <Fact>
    Public Sub SummaryPrintersWithTheSameIDSetsShareOneGroup()
        ' Entries are split at commas and fields at "|": name, excluded IDs joined by "/", then
        ' summary IDs. BAR's 1/2 and KITCHEN's 2/1/1 make the same set, stored as "1,2", and they
        ' share summary 3, so they merge into one group. CASHIER stays alone with an empty
        ' summary.
        Dim groups = JobOrderSummaryPrinterListProperty_Data.CreateListOfJobOrderSummaryProperty("BAR|1/2|3,KITCHEN|2/1/1|3,CASHIER|1|")
        Assert.Equal(2, groups.Count)
        Assert.Equal({"BAR", "KITCHEN"}, groups(0).PrinterName)
        Assert.Equal("1,2", groups(0).NotIncludeOrderForPrinterID)
        Assert.Equal("3", groups(0).SummaryAmountForPrinterID)
        Assert.Equal({"CASHIER"}, groups(1).PrinterName)
        Assert.Equal("", groups(1).SummaryAmountForPrinterID)
    End Sub

    <Fact>
    Public Sub SummaryPrintPropertyIsReadFromTheThirdPart()
        ' Copies come from the third ":" part of the first field, here 2. The next fields set the
        ' void reason (1), the order comment (0) and the queue-header flag (1).
        Dim summary = JobOrderSummaryPrintProperty_Data.SetJobOrderSummaryPropertyForPrint("1:0:2|1|0|1")
        Assert.Equal(2, summary.NoCopyForVoidOrder)
        Assert.True(summary.IsPrintReasonForVoidOrder)
        Assert.False(summary.IncludeOrderComment)
        Assert.True(summary.PrintNoSubmitOrderAtQueueHeader)

        ' "1:1" has no third part and no further fields, so copies are 0 and the queue-header flag
        ' is off.
        summary = JobOrderSummaryPrintProperty_Data.SetJobOrderSummaryPropertyForPrint("1:1")
        Assert.Equal(0, summary.NoCopyForVoidOrder)
        Assert.False(summary.PrintNoSubmitOrderAtQueueHeader)
    End Sub

    <Fact>
    Public Sub DeliveryConfigReadsPrintersPriceAndSaleModes()
        ' An empty table gives defaults under which sale mode 3 prints and sale mode 1 does not.
        Dim config = PrintMelnevexDeliveryConfig_Data.SetMelnevexDeliveryConfig(New DataTable)
        Assert.True(config.IsThisSaleModePrintMelnevexDelivery(3))
        Assert.False(config.IsThisSaleModePrintMelnevexDelivery(1))

        Dim dtConfig As New DataTable
        For Each column As String In {"PrinterIDForJobOrder", "NewLineChar", "PrintIncludePrice", "PrintSaleMode1", "PrintSaleMode2", "PrintSaleMode3", "PrintSaleMode4", "PrintSaleMode5"}
            dtConfig.Columns.Add(column)
        Next
        ' "2,5" is split into printer IDs and a DBNull NewLineChar becomes "". PrintSaleMode1 and
        ' PrintSaleMode4 at 1 give modes {1, 4}, so once this list is set, mode 3 no longer
        ' prints.
        dtConfig.Rows.Add("2,5", DBNull.Value, 1, 1, 0, 0, 1, 0)
        config = PrintMelnevexDeliveryConfig_Data.SetMelnevexDeliveryConfig(dtConfig)
        Assert.Equal({"2", "5"}, config.DeliveryPrinterIDForJobOrder)
        Assert.Equal("", config.NewLineChar)
        Assert.True(config.IsPrintPrice)
        Assert.Equal({1, 4}, config.SaleModeForPrintDelivery)
        Assert.False(config.IsThisSaleModePrintMelnevexDelivery(3))
    End Sub

    <Fact>
    Public Sub HospitalFormPropertyReadsCopiesAndAlignment()
        ' An empty string gives one copy and normal alignment. "2|1" gives two copies aligned
        ' vertically. "3,2" still gives three copies, but the alignment stays normal.
        Dim hospital = JobOrderHospitalPrintProperty_Data.SetJobOrderHospitalFormProperty("")
        Assert.Equal(1, hospital.NoCopy)
        Assert.Equal(JobOrderHospitalPrintProperty_Data.PaperAlignmentForm.Normal_HorizontalAlign, hospital.PaperAlignment)

        hospital = JobOrderHospitalPrintProperty_Data.SetJobOrderHospitalFormProperty("2|1")
        Assert.Equal(2, hospital.NoCopy)
        Assert.Equal(JobOrderHospitalPrintProperty_Data.PaperAlignmentForm.VerticalAlign, hospital.PaperAlignment)

        hospital = JobOrderHospitalPrintProperty_Data.SetJobOrderHospitalFormProperty("3,2")
        Assert.Equal(3, hospital.NoCopy)
        Assert.Equal(JobOrderHospitalPrintProperty_Data.PaperAlignmentForm.Normal_HorizontalAlign, hospital.PaperAlignment)
    End Sub

End Class
