Imports System.Runtime.Serialization
Imports RenleTro
Imports RenleTro.GS1

''' <summary>
''' Client Registered = Client has Registered
''' Success = Registration succeded
''' Error= Registraion Failed
''' </summary>
<Serializable>
<DataContract>
<CLSCompliant(False)>
<DebuggerDisplay("{ToString(),nq}")>
Public Class CoreResponse
	Inherits CoreMessage
	Public Sub New()

	End Sub
	Public Sub New(ByVal ErrCode As ErrorCode, ErrMsg As String)
		MyBase.New(ErrCode, ErrMsg)

	End Sub
	''' <summary>
	''' DebuggerDisplay shows this text. nq drops the surrounding quotes.
	''' </summary>
	Public Overrides Function ToString() As String
		Return String.Format("Error Code: {0}, Error Message {1}", ErrCode.ToString, ErrMsg)


	End Function
End Class
