Imports System.Runtime.Serialization
Imports RenleTro
Imports RenleTro.GS1

<Serializable>
<DebuggerDisplay("{ToString(),nq}")>
<DataContract>
Public Class CoreAuthResponse
	Inherits CoreMessage

	Public Sub New()

	End Sub
	Public Sub New(ByVal ErrCode As ErrorCode, ErrMsg As String)
		MyBase.New(ErrCode, ErrMsg)

	End Sub

	''' <summary>
	''' Error fields keep the base defaults here.
	''' </summary>
	Public Sub New(ByVal AuthToken As String)
		Me.AuthToken = AuthToken
	End Sub

	Public Overrides Function ToString() As String

		' On error, only the code and message are shown, not the token.
		If (IsError) Then
			Return String.Format("ErrorCode={0} ErrorMessage=[{1}]", ErrCode, ErrMsg)
		Else
			Return String.Format("Auth Token= {0}", AuthToken)
		End If
	End Function

	''' <summary>
	''' IsRequired means deserialization fails when AuthToken is absent, error responses included.
	''' Order puts AuthToken before StationName.
	''' </summary>
	<DataMember(IsRequired:=True, Order:=0)> Public AuthToken As String
	<DataMember(Order:=1)> Public StationName As String

End Class
