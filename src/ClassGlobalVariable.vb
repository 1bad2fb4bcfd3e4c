' Holds database access and job-order print settings that are loaded once when the object is
' built. The constructor queries the database straight away, so it needs a usable utility and open
' connection. It first runs a check-and-add step and then reads the job-order field table. Next it
' checks whether a summary-by-computer table exists. Program properties 125 and 140 and the shop
' property "HasCheckerSystem" decide which optional data is loaded. The public Boolean flags and
' LogFileExtName are not set here and keep their defaults until callers assign them.
Imports FrontCenterObjectLib
Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl
Friend Class ClassGlobalVariable

    Public POSDBUtil As POSMySQL.POSControl.CDBUtil
    Public POSConn As MySqlConnection
    Public FromPrintManager As Boolean
    Public FromWebService As Boolean
    Public SavePrintJobOrderLog As Boolean
    Public LogFileExtName As String
    Friend dtDisplayLang As DataTable
    Friend JobOrderLangID As Integer
    Friend dtPrintJobOrderField As DataTable
    Friend IsPrinterSummaryByComputerExist As Boolean
    Public IsiOrderPrintSummaryFromItsComputer As Boolean
    Public dtKDSPrintJobOrderField As DataTable
    Public JobOrderPrintForm As Integer
    Public MelnevexPrintDeliveryConfig As PrintMelnevexDeliveryConfig_Data

    Public Sub New(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection)

        Me.POSDBUtil = dbUtil
        Me.POSConn = conn
        Me.dtDisplayLang = New DataTable
        ' dtDisplayLang starts empty and JobOrderLangID starts at -1, and the constructor loads
        ' neither, leaving both for other code to fill.
        Me.JobOrderLangID = -1

        ' This runs before GetPrintJobOrderFieldData, so the field data read next sees the table
        ' after the check-and-add step.
        JobOrderSQL.CheckAndAddUseFontTypeForPrintJobOrderLineDetail(dbUtil, conn)
        Me.dtPrintJobOrderField = JobOrderSQL.GetPrintJobOrderFieldData(dbUtil, conn)

        Me.IsPrinterSummaryByComputerExist = POSDBSQLFront.POSUtilSQL.IsTableExist(dbUtil, conn, "PrinterForSummaryByComputer")
        ' Program property 125 is read with a default of 0, and only the value 1 sets the flag, so
        ' any other value leaves it False.
        If pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, 125, 0) = 1 Then
            Me.IsiOrderPrintSummaryFromItsComputer = True
        Else
            Me.IsiOrderPrintSummaryFromItsComputer = False
        End If

        ' Column info for the KDS table is read only when "HasCheckerSystem" equals 3; otherwise
        ' an empty table is stored, so readers never get Nothing here.
        If FrontUtil.clsUtilData.POSShopProperty("HasCheckerSystem") = 3 Then
            Me.dtKDSPrintJobOrderField = POSDBSQLFront.POSUtilSQL.GetTableInfo(dbUtil, conn, "KDS_PrintJobOrderDetailFront")
        Else
            Me.dtKDSPrintJobOrderField = New DataTable
        End If

        ' With default 0, an unset property 140 matches JOBORDERFORM_DEFAULT, and only the value 2
        ' (JOBORDERFORM_MELNEVEX_DELIVERY) loads delivery settings below.
        Me.JobOrderPrintForm = pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, 140, 0)
        If Me.JobOrderPrintForm = POSPrintJobGlobal.JOBORDERFORM_MELNEVEX_DELIVERY Then
            ' Delivery slip settings are queried only for the Melnevex delivery form; other forms get
            ' an empty config object instead of Nothing.
            Me.MelnevexPrintDeliveryConfig = PrintMelnevexDeliveryConfig_Data.SetMelnevexDeliveryConfig(JobOrderSQL.GetDeliveryConfigSettingForPrint(dbUtil, conn))
        Else
            Me.MelnevexPrintDeliveryConfig = New PrintMelnevexDeliveryConfig_Data()
        End If
    End Sub

End Class
