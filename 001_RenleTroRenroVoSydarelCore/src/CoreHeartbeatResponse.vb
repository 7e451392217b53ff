' Reply type adding nothing to CoreMessage: only time, code and message.
Imports System.Runtime.Serialization

<DataContract()> _
<Serializable()> _
Public Class CoreHeartbeatResponse : Inherits CoreMessage

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)
    End Sub
End Class
