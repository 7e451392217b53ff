''' <summary>
''' Sydarel Order class
''' </summary>
<Serializable(), System.Runtime.Serialization.DataContract()> Public Class SydarelOrder
    ''' <summary>
    ''' OrderNumber is the value PalletGroup stamps onto each tag it handles.
    ''' </summary>
    <System.Runtime.Serialization.DataMember> Public OrderNumber As String
    <System.Runtime.Serialization.DataMember> Public PickListNumber As Integer
    <System.Runtime.Serialization.DataMember> Public PickDate As DateTime
    <System.Runtime.Serialization.DataMember> Public CustomerNumber As Integer
    <System.Runtime.Serialization.DataMember> Public CustomerName As String
    <System.Runtime.Serialization.DataMember> Public ItemList As List(Of SydarelItem)

    Public Sub New()

        Me.ItemList = New List(Of SydarelItem)()

    End Sub

    ''' <summary>
    ''' Matches on ItemUPC by linear scan. A Nothing list gives False.
    ''' </summary>
    Public Function ContainsItem(ByVal UPC As System.UInt64) As Boolean

        If Me.ItemList Is Nothing Then Return False

        For Each pli As SydarelItem In Me.ItemList
            If pli.ItemUPC = UPC Then Return True
        Next

        Return False

    End Function

    ''' <summary>
    ''' Returns the first item whose UPC matches, or Nothing when none matches or the list is
    ''' Nothing.
    ''' </summary>
    Public Function GetItem(ByVal UPC As System.UInt64) As SydarelItem

        If Me.ItemList Is Nothing Then Return Nothing

        For Each pli As SydarelItem In Me.ItemList
            If pli.ItemUPC = UPC Then Return pli
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Sums each item's ShortCount; an empty list gives 0.
    ''' </summary>
    Public Function ShortCount() As Integer

        Dim TotalShort As Integer = 0

        For Each pli As SydarelItem In ItemList
            TotalShort += pli.ShortCount
        Next

        Return TotalShort

    End Function

    ''' <summary>
    ''' An empty list counts as complete. The loop stops at the first item not picked complete; for
    ''' example, True, False, True gives False after the second item.
    ''' </summary>
    Public Function IsComplete() As Boolean

        Dim ItemsComplete As Boolean = True

        For Each pli As SydarelItem In ItemList
            If pli.IsPickedComplete <> True Then
                ItemsComplete = False
                Exit For
            End If
        Next

        Return ItemsComplete

    End Function

    ''' <summary>
    ''' True when any item is scanned fewer times than its pick quantity. Over-scans do not count.
    ''' </summary>
    Public Function IsShort() As Boolean

        ' An empty list gives False.
        Return ItemList.Exists(Function(pli) pli.IsShort)

    End Function

    ''' <summary>
    ''' Stops at the first over-shipped item; an empty list gives False.
    ''' </summary>
    Public Function HasOverShip() As Boolean

        Dim HasItemOverShip As Boolean = False

        For Each pli As SydarelItem In ItemList
            If pli.IsOver Then
                HasItemOverShip = True
                Exit For
            End If
        Next

        Return HasItemOverShip

    End Function

    ''' <summary>
    ''' The clone gets its own list, so adding or removing items on one order leaves the other's
    ''' list unchanged. The entries are the same SydarelItem instances, so scan counts changed
    ''' through one order show in the other.
    ''' </summary>
    Public Function Clone() As SydarelOrder

        Dim tmpOrder As New SydarelOrder()

        tmpOrder.OrderNumber = Me.OrderNumber
        tmpOrder.PickListNumber = Me.PickListNumber
        tmpOrder.PickDate = Me.PickDate
        tmpOrder.CustomerNumber = Me.CustomerNumber
        tmpOrder.CustomerName = Me.CustomerName
        If Me.ItemList IsNot Nothing Then tmpOrder.ItemList.AddRange(ItemList)

        Return tmpOrder

    End Function

    ''' <summary>
    ''' Keeps every item, including any PalletGroup added during scanning, and only zeros their scan
    ''' counts.
    ''' </summary>
    Public Sub ClearScanQty()

        For Each pli As SydarelItem In Me.ItemList
            pli.QtyScanned = 0
        Next

    End Sub


    Public Overrides Function ToString() As String

        Dim OutputStr As String = String.Format("OrderNumber: {0}, PickListNumber: {1} PickDate: {2}, CustomerNumber: {3}, CustomerName: {4}", OrderNumber, PickListNumber, PickDate, CustomerNumber, CustomerName)

        ' The item count is appended only when the list exists.
        If Me.ItemList IsNot Nothing Then
            OutputStr &= String.Format(", ItemCount: {0}", ItemList.Count)
        Else
            OutputStr &= ""
        End If

        Return OutputStr

    End Function

End Class
