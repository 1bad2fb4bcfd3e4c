' Stand-in for the vendor's POSOrderProcessSQL assembly: checker and KDS order processes.
' It holds only the members that POSPrintJobOrder calls.

Namespace POSOrderProcessSQL

    Public Class JobOrderSQL
        Public Shared Function GetTransactionNameForPrintKDS(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer) As String
            Throw New NotImplementedException("P-KDS")
        End Function
    End Class

    Public Class POSOrderProcessSQL
        Public Shared Sub InsertPrintOrderIntoOrderProcessDetailFront(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, orderDetailIDList As String, tableID As Integer, saleDate As Date, shopID As Integer, orderFromComID As Integer, startGroupNo As Short)
            Throw New NotImplementedException("P-SUBMIT")
        End Sub

        Public Shared Sub KDS_InsertPrintOrderIntoOrderKDSProcessDetailFront(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, orderDetailIDList As String, assignSeatWhenOrder As Boolean, orderStaffID As Integer, orderDateTime As Date, tableID As Integer, saleDate As Date, shopID As Integer, orderFromComID As Integer, startGroupNoOrCommandType As Integer, isAutoSend As Boolean, ByRef kdsHeaderIDs As Integer(), ByRef refreshKDSIDList As String, orderIDListOrKDSProcessID As String, ByRef kdsHeaderSaleMode As Integer)
            Throw New NotImplementedException("P-KDS")
        End Sub

        Public Shared Sub KDS_SetAllCanAddDetailInKDSHeaderToCanNotAdd(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer)
            Throw New NotImplementedException("P-KDS")
        End Sub

        Public Shared Sub KDS_SetCanAddDetailInKDSHeader(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, processIDList As String, canAddDetail As Integer, isFromTempTable As Boolean)
            Throw New NotImplementedException("P-KDS")
        End Sub

        Public Shared Function KDS_GetHeaderThatNotPrintFromCanStillAddDetail(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer) As DataTable
            Throw New NotImplementedException("P-KDS")
        End Function

        Public Shared Sub KDS_PreapreDataForDisplaySummaryProcessDetail(dtKDSOrder As DataTable)
            Throw New NotImplementedException("P-KDS")
        End Sub

        Public Shared Sub KDS_FinishProcessDetail(dbUtil As CDBUtil, conn As MySqlConnection, transID As Integer, computerID As Integer, orderProcessDetailID As Integer, kdsProcessID As Integer, kdsID As Integer, kdsStep As Integer, nextStep As Integer, staffID As Integer, finishDateTime As Date, keepItemOnKDSLine As Integer, statusKDSItemIDs As Integer())
            Throw New NotImplementedException("P-KDS")
        End Sub
    End Class

End Namespace
