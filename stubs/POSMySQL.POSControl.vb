' Stand-in for the vendor's POSMySQL assembly: CDBUtil, the database helper the callers pass beside the connection.
' It holds only the members that POSPrintJobOrder calls.

Namespace POSMySQL.POSControl

    Public Class CDBUtil
    End Class

End Namespace
