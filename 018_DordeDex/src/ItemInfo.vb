Imports System.ComponentModel.DataAnnotations
Imports MI_IAPI
Imports IxviLor.ClientGlobals

<CLSCompliant(True)> _
Public Class ItemInfo
    Public itemId As String
    Public description As String = ""
    Public itemTrack As ItemTracking = ItemTracking.None
    Public pick As String = ""
    Public units As String = ""
    Public poUnits As String = Nothing
    ''' <summary>
    ''' poUnits starts as Nothing and poUnitsConversion as 1, a factor that leaves a quantity
    ''' unchanged.
    ''' </summary>
    Public poUnitsConversion As Decimal = 1
    Public bomRevision As String
    Public quantity As Decimal
    Public needsSLAssignment As Boolean = False
    Public needsBinAssignment As Boolean = False
    Public needsToBinAssignment As Boolean = False
    Public isParentItem As Boolean
    Public parentItemId As String = Nothing
    Public parentItemTrack As ItemTracking = ItemTracking.None
    ''' <summary>
    ''' Assigning Nothing to a Decimal stores 0, so these fields start at 0, and a zero value cannot
    ''' be told apart from an unset one.
    ''' </summary>
    Public parentQuantity As Decimal = Nothing
    Public location As String = Nothing
    Public location2 As String = Nothing
    Public quantityInWIP As Decimal = Nothing
    Public quantityReserved As Decimal = Nothing
    Public quantityUsed As Decimal = Nothing

    ' Attributes from ItemMasterTable
    Public itemType As gItemType
    Public transType As gTransTypes
    Public transSeqNo As Integer = 0
    Public binTransType As Integer = 0
    ''' <summary>
    ''' transDetailType and slTransType start at gMIXFERCorr and gISSUED unless a caller sets them,
    ''' while itemType and transType take the enum's zero value.
    ''' </summary>
    Public transDetailType As gMILOGDTypes = gMILOGDTypes.gMIXFERCorr
    Public slTransType As gSLTransTypes = gSLTransTypes.DispenseStk
End Class

<CLSCompliant(True)> _
Public Class SLTInfo
    Public itemId As String
    ''' <summary>
    ''' MaxLength(24) is only a data annotation: assigning a longer value is not blocked here, and
    ''' the limit applies only where annotations are validated.
    ''' </summary>
    <MaxLength(24)>
    Public Property binNo As String = Nothing
    Public quantity As Decimal
    Public slId As String
    Public wipQuantity As Decimal
    Public autoCreate As Boolean = False
    Public parentItemId As String
    Public parentSlId As String
    Public transSeqNo As Integer = 0
    Public slTransType As gSLTransTypes = gSLTransTypes.DispenseStk
    Public binTransType As Integer = 0
    Public locId As String = Nothing
    Public trackType As IxviLor.Globals.gItemTrack = IxviLor.Globals.gItemTrack.NONE
    Public parentTrackType As IxviLor.Globals.gItemTrack = IxviLor.Globals.gItemTrack.NONE

    ''' <summary>
    ''' Leaves every field at its declared default.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Only qty, slNo and transactionSeqNo are required. wipQty defaults to 0, autoCreateNew to
    ''' False and both tracking types to None.
    ''' </summary>
    Public Sub New(ByVal qty As Decimal, ByVal slNo As String, ByVal transactionSeqNo As Integer, _
            Optional ByVal itemNo As String = Nothing, Optional ByVal parentSlNo As String = Nothing, _
            Optional ByVal parentItemNo As String = Nothing, Optional ByVal binNo As String = Nothing, _
            Optional ByVal wipQty As Decimal = 0, Optional ByVal autoCreateNew As Boolean = False, _
            Optional ByVal slTransactionType As gSLTransTypes = gSLTransTypes.DispenseStk, _
            Optional ByVal binTransactionType As Integer = 0, Optional ByVal location As String = Nothing, _
            Optional ByVal slType As ItemTracking = ItemTracking.None, Optional ByVal parentSlType As ItemTracking = ItemTracking.None)

        MyBase.New()

        Me.itemId = itemNo
        Me.quantity = qty
        Me.slId = slNo
        Me.binNo = binNo
        Me.wipQuantity = wipQty
        Me.autoCreate = autoCreateNew
        Me.parentItemId = parentItemNo
        Me.parentSlId = parentSlNo
        Me.transSeqNo = transactionSeqNo
        Me.slTransType = slTransactionType
        Me.binTransType = binTransactionType
        Me.locId = location
        ' Tracking types arrive as the external ItemTracking enum and are stored as the internal
        ' enum by numeric value, so the mapping relies on the two enums sharing numbers.
        Me.trackType = ConversionUtilities.ConvertToInternalTrackingType(slType)
        Me.parentTrackType = ConversionUtilities.ConvertToInternalTrackingType(parentSlType)
    End Sub


End Class
