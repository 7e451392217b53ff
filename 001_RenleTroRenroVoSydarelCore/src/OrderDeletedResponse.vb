' Serialized reply telling whether an order was deleted. The parameterless and error constructors
' leave OrderDeleted False, and ToString shows the code, message and flag on one line.
Imports System.Runtime.Serialization
Imports RenleTro
Imports RenleTro.GS1

<Serializable>
<DataContract()>
<DebuggerDisplay("{ToString(),nq}")>
Public Class OrderDeletedResponse
	Inherits CoreMessage

	<DataMember>
	Public OrderDeleted As Boolean

	Public Sub New()
		MyBase.New()
	End Sub
	Public Sub New(ByVal ErrCode As ErrorCode, ErrMsg As String)
		MyBase.New(ErrCode, ErrMsg)
	End Sub
	Public Sub New(ByVal OrdrDeleted As Boolean)
		Me.OrderDeleted = OrdrDeleted
	End Sub
	Public Overrides Function ToString() As String
		Return String.Format("Error Code: {0}, Error Message: {1}, OrderDeleted: {2}", ErrCode, ErrMsg, OrderDeleted.ToString)
	End Function
End Class
