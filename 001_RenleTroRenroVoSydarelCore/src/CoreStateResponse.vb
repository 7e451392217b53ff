' Reply type adding nothing to CoreResponse: time, code, message and token only.
Imports RenleTro.GS1.ONS
Imports System.Runtime.Serialization

<DataContract()> _
<Serializable()> _
Public Class CoreStateResponse : Inherits CoreResponse

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)
    End Sub
End Class
