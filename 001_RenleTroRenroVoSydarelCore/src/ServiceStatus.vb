''' <summary>
''' Represents the state of a service
''' </summary>
<Serializable(), System.Runtime.Serialization.DataContract()>
Public Class ServiceStatus

    Public Enum ServiceState As Integer
        ''' <summary>
        ''' Unknown is 0, so a status built with the parameterless constructor starts as Unknown.
        ''' </summary>
        Unknown = 0
        Open = 1
        Closed = 2
    End Enum

    <System.Runtime.Serialization.DataMember> Public ServiceName As String
    <System.Runtime.Serialization.DataMember> Public State As ServiceState
    <System.Runtime.Serialization.DataMember> Public ErrMsg As String

    ''' <summary>
    ''' Leaves every field at its default: the name and message are Nothing and State is Unknown.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal ServiceName As String, ByVal State As ServiceState, ByVal ErrMsg As String)

        Me.ServiceName = ServiceName
        Me.State = State
        Me.ErrMsg = ErrMsg

    End Sub

    ''' <summary>
    ''' ErrMsg is replaced together with State, so passing Nothing clears an earlier error text.
    ''' </summary>
    Public Sub SetState(ByVal State As ServiceState, ByVal ErrMsg As String)

        Me.State = State
        Me.ErrMsg = ErrMsg

    End Sub

End Class
