''' <summary>
''' A serializable data contract that pairs a customer order number and a pick list number with the
''' tag observations collected for them. The debugger view and ToString show only the two numbers.
''' </summary>
<Serializable, System.Runtime.Serialization.DataContract, System.CLSCompliant(False), System.Diagnostics.DebuggerDisplay("{ToString(),nq}")>
Public Class GalaxyOrder

    <System.Runtime.Serialization.DataMember> Public CustOrderNumber As Decimal
    <System.Runtime.Serialization.DataMember> Public PickListNumber As Integer
    <System.Runtime.Serialization.DataMember> Public ItemList As List(Of TagObservation)

    Public Sub New()

        ' ItemList starts empty rather than Nothing, so callers can Add to it at once.
        Me.ItemList = New List(Of TagObservation)()

    End Sub

    Public Overrides Function ToString() As String

        Return String.Format("[Order#: {0}] - [PickListNumber: {1}]", Me.CustOrderNumber.ToString(), Me.PickListNumber.ToString())

    End Function

End Class
