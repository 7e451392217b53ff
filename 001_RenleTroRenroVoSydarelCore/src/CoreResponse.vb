' CoreMessage plus a required AuthToken, which both constructors start empty; CoreClientControl
' reads it from sign-in replies.
Imports System.Runtime.Serialization

<DataContract()> _
<Serializable()> _
Partial Public Class CoreResponse : Inherits CoreMessage
    <DataMember(IsRequired:=True)> Public AuthToken As String

    Public Sub New()
        MyBase.New()
        AuthToken = ""
    End Sub

    Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)
        AuthToken = ""
    End Sub
End Class
