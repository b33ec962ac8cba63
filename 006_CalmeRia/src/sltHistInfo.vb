Imports IxviLor.ClientGlobals

#Region "Classes for harvesting line item info from SBM Documents"

''' <summary>
''' Used for harvesting line item information from some SBM documents
''' </summary>
Public Class sltHistInfo
    ''' <summary>
    ''' itemId and lotId have no initial value, and the constructor is the only shown code that sets
    ''' them.
    ''' </summary>
    Public itemId, lotId As String
    Public salesItem As String
    Public descr As String = ""
    Public qty As Decimal = 0
    Public track As IxviLor.Globals.gItemTrack = gItemTrack.tNone

    ''' <summary>
    ''' Each argument is copied to its field unchanged and without checks, so Nothing strings or a
    ''' zero or negative quantity are kept as given.
    ''' </summary>
    Public Sub New(ByVal theItemId As String, ByVal theLotId As String, ByVal salesRef As String, ByVal trackType As gItemTrack, ByVal soLineDescr As String, ByVal quantity As Decimal)
        Me.itemId = theItemId
        Me.salesItem = salesRef
        Me.descr = soLineDescr
        Me.qty = quantity
        Me.track = trackType
        Me.lotId = theLotId
    End Sub
End Class
#End Region
