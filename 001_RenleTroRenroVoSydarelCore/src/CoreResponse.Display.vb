Imports System.Runtime.Serialization
Imports RenleTro
Imports RenleTro.GS1

''' <summary>
''' Client Registered = Client has Registered
''' Success = Registration succeded
''' Error= Registraion Failed
''' </summary>
<CLSCompliant(False)>
<DebuggerDisplay("{ToString(),nq}")>
Partial Public Class CoreResponse
	''' <summary>
	''' DebuggerDisplay shows this text. nq drops the surrounding quotes.
	''' </summary>
	Public Overrides Function ToString() As String
		Return String.Format("Error Code: {0}, Error Message {1}", ErrCode.ToString, ErrMsg)


	End Function
End Class
