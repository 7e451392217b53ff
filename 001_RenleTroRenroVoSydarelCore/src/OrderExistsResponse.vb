' Serialized reply telling whether an order exists. The parameterless and error constructors leave
' OrderExists False, so only the Boolean constructor can report True.
Imports System.Runtime.Serialization
Imports RenleTro
Imports RenleTro.GS1

<Serializable>
<DebuggerDisplay("{ToString(),nq}")>
<DataContract>
Public Class OrderExistsResponse
	Inherits CoreMessage

	<DataMember> Public OrderExists As Boolean

	Public Sub New()

	End Sub
	Public Sub New(ByVal ErrCode As ErrorCode, ErrMsg As String)
		MyBase.New(ErrCode, ErrMsg)

	End Sub
	Public Sub New(ByVal OrdrExists As Boolean)
		Me.OrderExists = OrdrExists
	End Sub

	Public Overrides Function ToString() As String
		Return String.Format("Error Code: {0}, Error Message: {1}, OrderExist: {2}", ErrCode, ErrMsg, OrderExists.ToString)
	End Function
End Class
