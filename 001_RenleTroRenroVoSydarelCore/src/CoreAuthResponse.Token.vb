' Adds a constructor that takes a token, a serialized StationName member, and a ToString that
' shows the error code and message when IsError holds and the token otherwise.
Imports System.Runtime.Serialization
Imports RenleTro
Imports RenleTro.GS1

<DebuggerDisplay("{ToString(),nq}")>
Partial Public Class CoreAuthResponse

	Public Sub New(ByVal AuthToken As String)
		Me.AuthToken = AuthToken
	End Sub

	Public Overrides Function ToString() As String

		If (IsError) Then
			Return String.Format("ErrorCode={0} ErrorMessage=[{1}]", ErrCode, ErrMsg)
		Else
			Return String.Format("Auth Token= {0}", AuthToken)
		End If
	End Function

	<DataMember(Order:=1)> Public StationName As String

End Class
