' Base data contract for every Core reply: a timestamp, an ErrorCode and a message, all required
' and serialized in that order. New replies stamp local time; the copy constructor keeps the
' source's time.
Imports System.Runtime.Serialization

<DataContract()> _
<Serializable()> _
Public MustInherit Class CoreMessage
    <DataMember(IsRequired:=True, Order:=0)> Public CurrentTime As DateTime
    <DataMember(IsRequired:=True, Order:=1)> Public ErrCode As ErrorCode
    <DataMember(IsRequired:=True, Order:=2)> Public ErrMsg As String

    Public Sub New()
        CurrentTime = DateTime.Now
        ErrCode = ErrorCode.Success
        ErrMsg = ""
    End Sub

    Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
        Me.New()
        Me.ErrCode = ErrCode
        Me.ErrMsg = ErrMsg
    End Sub

    Public Sub New(Msg As CoreMessage)
        CurrentTime = Msg.CurrentTime
        ErrCode = Msg.ErrCode
        ErrMsg = Msg.ErrMsg
    End Sub

    Public Sub SetError(ErrCode As ErrorCode, ErrMsg As String)
        Me.ErrCode = ErrCode
        Me.ErrMsg = ErrMsg
    End Sub

    ''' <summary>
    ''' Unlike SetError, this also refreshes CurrentTime.
    ''' </summary>
    Public Sub ClearError()
        CurrentTime = DateTime.Now
        ErrCode = ErrorCode.Success
        ErrMsg = ""
    End Sub

    Public ReadOnly Property IsError() As Boolean
        Get
            ' The enum converts to Boolean, so any code with a nonzero value counts as an error.
            Return ErrCode
        End Get
    End Property

    Public ReadOnly Property IsTxError() As Boolean
        Get
            ' Only DatabaseError and the codes above it count here. Lower nonzero codes still
            ' set IsError.
            Return (ErrCode >= ErrorCode.DatabaseError)
        End Get
    End Property

    Overrides Function ToString() As String
        ' Example: "CoreMessage: 'ServerFault' - 'Empty Reply From Core'".
        Return String.Format("CoreMessage: '{0}' - '{1}'", ErrCode.ToString(), ErrMsg)
    End Function
End Class
