''' <summary>
''' Named integer codes for job-order printing: print statuses, line kinds, product set kinds, order
''' column layouts and option switches. Most enums name only a few values and leave gaps between
''' them, so an integer cast from stored data may match no member. ItemPrintStatus is nested in
''' PrintJobOrderDetail_Data, so it is reached through that class.
''' </summary>
Public Class PrintJobOrderDetail_Data

    Public Enum ItemPrintStatus
        Removed = 3
    End Enum
End Class



Public Enum EnumDisplayReceiptVATableType
    DisplayReceiptVATableTotalOnly = 1
End Enum

Public Enum EnumFrontEndBackEndFunctionID
    FunctionID_CancelOrder = 11
    FunctionID_MoveOrder = 10
    FunctionID_MoveOrderTable = 13
End Enum

Public Enum EnumOrderColumnDetailType
    JobOrderGroup = 13
    OrderWithServeAndVATColumn = 11
    OrderAmountProductNamePrice = 15
    OrderWithoutServeAndVATColumn = 1
    BlankLine = 14
End Enum

''' <summary>
''' Members are not in numeric order, and only the values matter. The add-on kinds are negative, and
''' 6 and 7 have no member here.
''' </summary>
Public Enum EnumProductSetType
    SetNormal = 0
    SetComposition = 2
    SetWithPrice = 3
    SetCombo = 4
    SetPromotionSet = 5
    SetComponentAddOn = -3
    SetProductAddOn = -4
    ProductSet = 1
    ProductAddInProductSet = -5
    Package = 8
    ProductInPackage = 9
    SingleFreeProduct = 10
    PackageFreeProduct = 11
    ComponentFreeProduct = 12
End Enum

''' <summary>
''' FlexibleProduct is 7, the same value as ProductSetType.Flexible, so one stored number matches
''' both after conversion.
''' </summary>
Public Enum EnumProductType
    Normal = 0
    ComponentProduct = -1
    FlexibleProduct = 7
End Enum

Public Enum ForPrintKDSType
    Summary = 2
End Enum

''' <summary>
''' Taken member by member in declaration order, these values equal those of POSPrintJobOrderClasses
''' (TransactionName 5 and TransactionNameLine 5, BARCODE 9 and BarCodeLine 9). Converting through
''' the integer therefore keeps the pairing, and 18 has no member in either enum.
''' </summary>
Public Enum JobOrderLineType
    TransactionName = 5
    HeaderDateTime = 0
    TABLENAME = 6
    MergeTable_LEFT = 7
    MergeTable_LeftAndRight = 8
    Header_COPY = 10
    OrderDetail_THREECOLUMN = 11
    COMMENT_Group_CENTER = 17
    MESSAGE_TO_KITCHEN = 13
    OrderDetail_ONECOLUMN_CENTER_SET_COMPONENT = 15
    OrderDetail_TWOCOLUMN = 1
    OrderSummaryPrice_TWOCOLUMN = 2
    OrderDetail_COMMENT = 4
    OrderDetail_COMPONENT = 3
    Header_REPRINT = 12
    DOTLINE = 16
    DOTLINE_NoTEXT = 19
    Line_NoTEXT = 14
    BARCODE = 9
End Enum

Public Enum JobOrderPrintFormat
    Full = 2
    HospitalGovernment = 1
End Enum

Public Enum JobOrderToDBFeature_Data
    NoneFeature = 0
End Enum

Public Enum JobOrderToDB_Feature
    NotUse = 0
End Enum

Public Enum OrderFunction
    CheckerPrint = 1
    CustomerSummaryPrice = 2
End Enum

''' <summary>
''' Changing a value here without the same change in JobOrderLineType breaks the member-for-member
''' pairing between the two enums.
''' </summary>
Public Enum POSPrintJobOrderClasses
    TransactionNameLine = 5
    HeaderLine = 0
    CommentInHeaderLine = 6
    UserOpenAndCloseTransactionLine = 7
    OrderLineComment = 8
    LineForCopy = 10
    ThreeColumnLine = 11
    CenterColumnBigLine = 17
    CenterColumnNormalLine = 13
    ThreeColumnAmountFirstCenterLine = 15
    TwoColumnLine = 1
    LeftRight = 2
    KitchenComponentOrCommentLine = 4
    ProductComponentOrComment = 3
    NoTranLine = 12
    CenterLine = 16
    StrikeOutLine = 19
    SpaceTwoLine = 14
    BarCodeLine = 9
End Enum

Public Enum PrintComponent_Property_Enum
    [None] = 0
    IsPrint = 1
    IsOverwriteAmount = 2
End Enum

Public Enum PrintJobOrderDepositDetailTypeEnum
    LongDate = 1
End Enum

Public Enum PrintJobOrderSpaceBetweenOrderEnum
    NoLineSpace = 0
End Enum

Public Enum PrintJobOrder_EnumForPrintType
    OnlyKitchen = 2
End Enum

Public Enum PrintPricePortionEnum
    PerItem = 1
    PerTransaction = 2
End Enum

Public Enum ProductSetType
    Flexible = 7
    IsPackagePrice = 16
    AutoGetProductCalculateCommentPrice = 17
End Enum

Public Enum SpaceBetweenOrder_Number
    [None] = 0
End Enum

''' <summary>
''' JobOrderSpace is 14, the value of Line_NoTEXT and SpaceTwoLine.
''' </summary>
Public Enum TypeOfPrinted
    JobOrderSpace = 14
End Enum
