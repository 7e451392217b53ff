''' <summary>
''' Collects the tags scanned for one pallet and checks them against a SydarelOrder. AddTag puts
''' each observation into either a good list or a bad list, both keyed by TagTID, and for good tags
''' it raises the matching order item's QtyScanned. Completion, shortage and overage are answered by
''' the order, while the counts come from the two lists. The order is shared rather than copied:
''' Clone hands the same order to the copy, and Clear resets scan quantities on it.
''' </summary>
Public Class PalletGroup

    Public StartTime As DateTime
    ''' <summary>
    ''' Set only by the constructor, and every order-based member uses it without a check, so a
    ''' PalletGroup needs a non-Nothing order.
    ''' </summary>
    Private CurOrder As SydarelOrder
    ''' <summary>
    ''' A TID sits in at most one of the two lists, because AddTag rejects any TID already present
    ''' in either.
    ''' </summary>
    Protected mBadTagList As New SortedList(Of String, TagObservation)
    Protected mPalletLineItems As New SortedList(Of String, TagObservation)


    ''' <summary>
    ''' Returns Nothing when the UPC is not on the order, since GetItem does.
    ''' </summary>
    Public Function GetLineItem(ByVal UPC As UInt64) As SydarelItem

        Return CurOrder.GetItem(UPC)

    End Function

    Public ReadOnly Property BadTagList() As SortedList(Of String, TagObservation)
        Get
            Return mBadTagList
        End Get
    End Property

    Public ReadOnly Property PalletLineItems() As SortedList(Of String, TagObservation)
        Get
            Return mPalletLineItems
        End Get
    End Property

    Public ReadOnly Property GoodTagCount() As Integer
        Get
            Return mPalletLineItems.Count
        End Get
    End Property

    Public ReadOnly Property BadTagCount() As Integer
        Get
            Return mBadTagList.Count
        End Get
    End Property

    Public ReadOnly Property TotalQty() As Integer
        Get
            Return GoodTagCount + BadTagCount
        End Get
    End Property

    ''' <summary>
    ''' True once any tag, good or bad, has been added since construction or the last Clear.
    ''' </summary>
    Public ReadOnly Property HasChanged() As Boolean
        Get
            Return TotalQty > 0
        End Get
    End Property

    Public ReadOnly Property IsComplete() As Boolean
        Get
            Return CurOrder.IsComplete()
        End Get
    End Property

    Public ReadOnly Property IsShort() As Boolean
        Get
            Return CurOrder.IsShort()
        End Get
    End Property

    Public ReadOnly Property HasOverage() As Boolean
        Get
            Return CurOrder.HasOverShip()
        End Get
    End Property

    ''' <summary>
    ''' Only bad tags count here, so a pallet with no tags at all is valid.
    ''' </summary>
    Public ReadOnly Property IsValid() As Boolean
        Get
            Return BadTagCount = 0
        End Get
    End Property

    Public Function ContainsTag(ByVal TagTIdStr As String) As Boolean

        Return mPalletLineItems.ContainsKey(TagTIdStr) _
            OrElse mBadTagList.ContainsKey(TagTIdStr)

    End Function

    Public Function IsBadTag(ByVal TagTIdStr As String) As Boolean

        Return mBadTagList.ContainsKey(TagTIdStr)

    End Function

    Public Function IsGoodTag(ByVal TagTIdstr As String) As Boolean

        Return mPalletLineItems.ContainsKey(TagTIdstr)

    End Function

    ''' <summary>
    ''' Returns -1 for a duplicate TID and changes nothing, including ItemNumber. Returns 1 for a
    ''' good tag and 0 for a bad one. ItemNumber is written only for a good tag.
    ''' </summary>
    Public Function AddTag(ByVal TagObs As TagObservation, ByRef ItemNumber As String) As Integer

        Dim IsGood As Integer = 0

        If ContainsTag(TagObs.TagTID) Then Return -1

        ' A tag counts as good only when it has an SGTIN96 decode. A GTIN that is not on the order
        ' is added as a new item, marked "Y" for RFID, so the lookups below find it.
        If TagObs.SGTIN96Tag IsNot Nothing Then '--Is a good tag
            If CurOrder.ContainsItem(TagObs.GTINVal) = False Then
                Dim pli = New SydarelItem
                pli.ItemNumber = TagObs.ItemNumber
                pli.ItemUPC = TagObs.GTINVal
                pli.RFIDFlag = "Y"c
                CurOrder.ItemList.Add(pli)
                pli = Nothing
            End If
            mPalletLineItems.Add(TagObs.TagTID, TagObs)

            ' GetItem cannot return Nothing here, because any missing GTIN was added just above.
            CurOrder.GetItem(TagObs.GTINVal).QtyScanned += 1

            ' The item number comes from the order item, so an existing order line's number
            ' overrides the tag's own value, and the tag is then stamped with it.
            ItemNumber = CurOrder.GetItem(TagObs.GTINVal).ItemNumber

            TagObs.PickListNumber = CurOrder.OrderNumber
            TagObs.ItemNumber = ItemNumber

            IsGood = 1
        End If

        ' Bad tags are stamped with the order number too, but they never change order quantities.
        If IsGood = 0 Then
            TagObs.PickListNumber = CurOrder.OrderNumber
            Me.mBadTagList.Add(TagObs.TagTID, TagObs)
        End If

        Return IsGood

    End Function

    ''' <summary>
    ''' Also zeros QtyScanned on the shared order, so any other group holding the same order, such
    ''' as a clone, sees the reset.
    ''' </summary>
    Public Sub Clear()

        Me.mBadTagList.Clear()
        Me.mPalletLineItems.Clear()
        CurOrder.ClearScanQty()

    End Sub


    ''' <summary>
    ''' The clone gets new lists holding the same TagObservation objects and the same order. Adding
    ''' tags to the clone leaves this group's lists alone but changes scan quantities that both
    ''' groups see.
    ''' </summary>
    Public Function Clone() As PalletGroup

        Dim tmpPalletGrp As New PalletGroup(Me.CurOrder)

        tmpPalletGrp.StartTime = Me.StartTime

        ' Replaces the empty lists the constructor already created.
        tmpPalletGrp.mBadTagList = New SortedList(Of String, TagObservation)
        For Each kvp As KeyValuePair(Of String, TagObservation) In Me.mBadTagList
            tmpPalletGrp.mBadTagList.Add(kvp.Key, kvp.Value)
        Next

        tmpPalletGrp.mPalletLineItems = New SortedList(Of String, TagObservation)
        For Each kvp As KeyValuePair(Of String, TagObservation) In Me.mPalletLineItems
            tmpPalletGrp.mPalletLineItems.Add(kvp.Key, kvp.Value)
        Next

        Return tmpPalletGrp

    End Function


    Public Sub New(ByVal CurOrder As SydarelOrder)
        Me.CurOrder = CurOrder
    End Sub


End Class
