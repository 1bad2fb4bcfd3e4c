' Tests whether a field-description table has a row whose Field column equals a given name, by
' running a DataTable.Select filter and counting the matches.
Imports C1.Win.C1BarCode
Imports FrontUtil
Imports FrontUtil.clsMessage
Imports POSTypeClass.POSTypeClass
Imports POSMySQL.POSControl
Imports pRoMiSeUtil.GeneralUtil
Imports PrintUtilNET.PrintControl
Imports POSDBSQLFront
Imports POSDBSQLFront.POSFrontDBSQL
Imports FrontUtil.clsUtilData
Imports pRoMiSeProgramProperty.ProgramPropertyFunction
Imports POSOrderProcessSQL.OrderProcessSQL
Friend Module POSPrintJobOrderUtilModule

    Friend Function HasFieldInDataTable(ByVal dtField As DataTable, ByVal fieldName As String) As Boolean
        ' dtField must have a column named Field. An empty table returns False, and the text
        ' comparison follows the table's CaseSensitive setting.
        If dtField.Select("Field = '" & fieldName & "'").Length > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

End Module
