''' <summary>
''' Turns the first row of a delivery-print settings table into a config object, keeping each
''' field's default when the table is empty or a column is absent. Callers build an instance through
''' SetMelnevexDeliveryConfig, then ask IsThisSaleModePrintMelnevexDelivery whether a given sale
''' mode is in the resulting list.
''' </summary>
Friend Class PrintMelnevexDeliveryConfig_Data
  Public DeliveryPrinterIDForJobOrder() As String = {}
  Public IsPrintPrice As Boolean = False
  Public NewLineChar As String = "|"
  ''' <summary>
  ''' The default list holds only mode 3 and is replaced only when the PrintSaleMode1 column exists.
  ''' </summary>
  Public SaleModeForPrintDelivery() As Integer = {3}

  Public Shared Function SetMelnevexDeliveryConfig(ByVal dtMelnevexDeliveryConfig As DataTable) As PrintMelnevexDeliveryConfig_Data
    Dim Config As New PrintMelnevexDeliveryConfig_Data
    ' An empty table yields all field defaults.
    If dtMelnevexDeliveryConfig.Rows.Count = 0 Then Return Config

    Dim PrinterIDForJobOrder As String
    If dtMelnevexDeliveryConfig.Rows.Count = 0 Then
      PrinterIDForJobOrder = ""
    ElseIf IsDBNull(dtMelnevexDeliveryConfig.Rows(0).Item("PrinterIDForJobOrder")) = True Then
      PrinterIDForJobOrder = ""
    Else
      PrinterIDForJobOrder = CStr(dtMelnevexDeliveryConfig.Rows(0).Item("PrinterIDForJobOrder"))
    End If

    ' A comma list such as "5,7" becomes {"5","7"}; an empty or null value gives a one-element
    ' array holding an empty string.
    Config.DeliveryPrinterIDForJobOrder = Split(PrinterIDForJobOrder, ",")
    If dtMelnevexDeliveryConfig.Columns.Contains("NewLineChar") = True Then
      ' A null value is written back into the caller's table as an empty string before it is read.
      If IsDBNull(dtMelnevexDeliveryConfig.Rows(0).Item("NewLineChar")) = True Then dtMelnevexDeliveryConfig.Rows(0).Item("NewLineChar") = ""
      Config.NewLineChar = CStr(dtMelnevexDeliveryConfig.Rows(0).Item("NewLineChar"))
    End If
    If dtMelnevexDeliveryConfig.Columns.Contains("PrintIncludePrice") = True Then
      If dtMelnevexDeliveryConfig.Rows(0).Item("PrintIncludePrice") = 1 Then
        Config.IsPrintPrice = True
      Else
        Config.IsPrintPrice = False
      End If
    End If
    ' The PrintSaleMode1 column switches the list to flag-driven; columns 2 to 5 are then read as
    ' well. Flags 1,0,1,0,0 give {1,3}, and all zeros give an empty list, so no mode matches.
    If dtMelnevexDeliveryConfig.Columns.Contains("PrintSaleMode1") = True Then
      Config.SaleModeForPrintDelivery = {}
      If dtMelnevexDeliveryConfig.Rows(0).Item("PrintSaleMode1") = 1 Then
        ' Each set flag grows the array by one and appends its mode, keeping the list in ascending
        ' order.
        ReDim Preserve Config.SaleModeForPrintDelivery(Config.SaleModeForPrintDelivery.Length)
        Config.SaleModeForPrintDelivery(Config.SaleModeForPrintDelivery.Length - 1) = 1
      End If
      If dtMelnevexDeliveryConfig.Rows(0).Item("PrintSaleMode2") = 1 Then
        ReDim Preserve Config.SaleModeForPrintDelivery(Config.SaleModeForPrintDelivery.Length)
        Config.SaleModeForPrintDelivery(Config.SaleModeForPrintDelivery.Length - 1) = 2
      End If
      If dtMelnevexDeliveryConfig.Rows(0).Item("PrintSaleMode3") = 1 Then
        ReDim Preserve Config.SaleModeForPrintDelivery(Config.SaleModeForPrintDelivery.Length)
        Config.SaleModeForPrintDelivery(Config.SaleModeForPrintDelivery.Length - 1) = 3
      End If
      If dtMelnevexDeliveryConfig.Rows(0).Item("PrintSaleMode4") = 1 Then
        ReDim Preserve Config.SaleModeForPrintDelivery(Config.SaleModeForPrintDelivery.Length)
        Config.SaleModeForPrintDelivery(Config.SaleModeForPrintDelivery.Length - 1) = 4
      End If
      If dtMelnevexDeliveryConfig.Rows(0).Item("PrintSaleMode5") = 1 Then
        ReDim Preserve Config.SaleModeForPrintDelivery(Config.SaleModeForPrintDelivery.Length)
        Config.SaleModeForPrintDelivery(Config.SaleModeForPrintDelivery.Length - 1) = 5
      End If
    End If

    Return Config
  End Function

  ''' <summary>
  ''' Linear search that stops at the first match; an empty list always returns False.
  ''' </summary>
  Public Function IsThisSaleModePrintMelnevexDelivery(ByVal saleMode As Integer) As Boolean
    Dim IsPrint As Boolean = False
    For Idx As Integer = 0 To SaleModeForPrintDelivery.Length - 1
      If SaleModeForPrintDelivery(Idx) = saleMode Then
        IsPrint = True
        Exit For
      End If
    Next
    Return IsPrint
  End Function

End Class
