''' <summary>
''' Collects the constants shared by job-order printing: a document name, a relative resource
''' folder, and groups of small integer codes that share a prefix. Each group lists the values one
''' configured setting is compared against. For example, ClassGlobalVariable compares program
''' property 140 with JOBORDERFORM_MELNEVEX_DELIVERY. The ShopProperty region holds Private numeric
''' keys, which are visible only inside this module.
''' </summary>
Friend Module POSPrintJobGlobal

    Public Const JOBORDER_DOCUMENTNAME As String = "JobOrder"
    ''' <summary>
    ''' Relative path with no drive or leading separator, so it resolves against whatever base
    ''' directory the caller combines it with.
    ''' </summary>
    Friend Const POS_KDSSALEMODE_FOLDER As String = "Resources\JobOrderAndKDS"

    ''' <summary>
    ''' ISFORPRINTKDS codes run 0 to 2, and 0 is the normal case.
    ''' </summary>
    Public Const ISFORPRINTKDS_NORMAL As Integer = 0
    Public Const ISFORPRINTKDS_PRINTKDS As Integer = 1
    Public Const ISFORPRINTKDS_PRINTZAPPDELIVERY As Integer = 2

    ''' <summary>
    ''' PRINTSUMMARYPRICE codes start at 1 rather than 0, and no constant here names a 0 value for
    ''' this setting.
    ''' </summary>
    Public Const PRINTSUMMARYPRICE_DISPLAYPRICE As Integer = 1
    Public Const PRINTSUMMARYPRICE_DISPLAYONLYAMOUNT As Integer = 2
    Public Const PRINTSUMMARYPRICE_DISPLAYASPRINTTOKITCHEN As Integer = 3
    Public Const PRINTSUMMARYPRICE_DISPLAYPRICE_AMOUNTFIRST As Integer = 4
    Public Const PRINTSUMMARYPRICE_DISPLAYONLYAMOUNT_AMOUNTFIRST As Integer = 5

    ''' <summary>
    ''' ORDERPROCESSNO codes run 0 to 3, and 3 is the one value that prints neither process number
    ''' nor barcode.
    ''' </summary>
    Public Const ORDERPROCESSNO_PRINT_PROCESSNO As Integer = 0
    Public Const ORDERPROCESSNO_PRINT_PROCESSNOANDBARCODE As Integer = 1
    Public Const ORDERPROCESSNO_PRINT_BARCODE As Integer = 2
    Public Const ORDERPROCESSNO_NOTPRINT_PROCESSNOANDBARCODE As Integer = 3

    Public Const PRINTERSTATUS_DISABLE As Integer = 0
    Public Const PRINTERSTATUS_ENABLE As Integer = 1

    ''' <summary>
    ''' INSERTSTAFF codes run 0 to 3, and 0 means no staff entry.
    ''' </summary>
    Public Const INSERTSTAFF_NOT As Integer = 0
    Public Const INSERTSTAFF_STAFFCODE As Integer = 1
    Public Const INSERTSTAFF_STAFFCODEPASSWORD As Integer = 2
    Public Const INSERTSTAFF_FROMWORKINGSESSION As Integer = 3

    ''' <summary>
    ''' A property lookup that falls back to 0 lands on JOBORDERFORM_DEFAULT, as the read of
    ''' property 140 in ClassGlobalVariable shows.
    ''' </summary>
    Public Const JOBORDERFORM_DEFAULT As Integer = 0
    Public Const JOBORDERFORM_HOSPITAL As Integer = 1
    Public Const JOBORDERFORM_MELNEVEX_DELIVERY As Integer = 2

#Region "ShopProperty"


    ''' <summary>
    ''' These keys are not contiguous, for example 2, 10, 15 and 22, so each stands for its own shop
    ''' variable number and they cannot be treated as a range.
    ''' </summary>
    Private Const VARIABLE_SHOP_PRINTJOBORDERFORMAT As Integer = 2
    Private Const VARIABLE_SHOP_PRINTTOKITCHENBYZONE As Integer = 10

    Private Const VARIABLE_SHOP_PRINTREDCOMMENTTOKITCHEN As Integer = 15

    Private Const VARIABLE_SHOP_RECORDPRINTNO As Integer = 22
    Private Const VARIABLE_SHOP_SPLITORDERBYPRODUCTAMOUNT As Integer = 24

    Private Const VARIABLE_SHOP_PRINTPRICEINJOBORDER As Integer = 25
    Private Const VARIABLE_SHOP_PRINTCOLUMNPRODUCTNAMEINJOBORDER As Integer = 26
    Private Const VARIABLE_SHOP_PRINTORDERPROCESSNO As Integer = 31
    Private Const VARIABLE_SHOP_PRINTPRICESUMMARYWHENPRINTJOBORDER As Integer = 44
    Private Const VARIABLE_SHOP_GROUPPRODUCTFORPRINTSUMMARYPRICEINJOBORDER As Integer = 48
    Private Const VARIABLE_SHOP_PRINTCOLUMNPRODUCTNAMEFORSUMMARYPRICEINJOBORDER As Integer = 49
    Private Const VARIABLE_SHOP_PRINTCUSTOMERSUMMARYWHENPRINTJOBORDER As Integer = 59
    Private Const VARIABLE_SHOP_NOTPRINTFLEXIBLEHEADER As Integer = 63
    Private Const VARIABLE_SHOP_PRINTIDFORCANCELORMOVEORDER As Integer = 81
    Private Const VARIABLE_SHOP_SAVEPRINTJOBORDERDETAIL As Integer = 87

#End Region

    ''' <summary>
    ''' KDS_PRINTSUMMARY codes 0 to 2 are Friend, so they are visible only within this assembly.
    ''' </summary>
    Friend Const KDS_PRINTSUMMARY_NOPRINT As Integer = 0
    Friend Const KDS_PRINTSUMMARY_PRINT_ATKDS As Integer = 1
    Friend Const KDS_PRINTSUMMARY_PRINTAFTER_CREATEPROCESS As Integer = 2

    ''' <summary>
    ''' KDS_PRINTFORM has two codes, and 0 is the in/out-time layout.
    ''' </summary>
    Friend Const KDS_PRINTFORM_WITHINOUTTIME As Integer = 0
    Friend Const KDS_PRINTFORM_PRODUCTNAMEONLY As Integer = 1


End Module
