' Authentication reply: a CoreResponse plus a StationNumber that must be present when serialized
' and starts empty in both constructors.
Imports RenleTro.GS1.ONS
Imports System.Runtime.Serialization

<DataContract()> _
<Serializable()> _
Partial Public Class CoreAuthResponse : Inherits CoreResponse
    <DataMember(IsRequired:=True)> Public StationNumber As String

    Public Sub New()
        MyBase.New()
        StationNumber = ""
    End Sub

    Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)
        StationNumber = ""
    End Sub
End Class
