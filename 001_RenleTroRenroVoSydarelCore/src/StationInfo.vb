''' <summary>
''' Tracks one station's session by wrapping its master record and its status. It records log on,
''' log off and the last transaction with its time. StationLoggedOn and StationLoggedOff stamp
''' Date.Now, name the transaction and set StnStatus.IsOnLine, so StnStatus must be set before
''' either call. IsOnLine, by contrast, returns False for a Nothing status. Name, Description,
''' IPAddress and UniqueID all read through StnMaster.
''' </summary>
<System.Runtime.Serialization.DataContract>
Public Class StationInfo

    <System.Runtime.Serialization.DataMember> Public StnMaster As StationMaster
    <System.Runtime.Serialization.DataMember> Public StnStatus As StationStatus
    <System.Runtime.Serialization.DataMember> Public LastTxTime As DateTime
    <System.Runtime.Serialization.DataMember> Public LastTransaction As String
    <System.Runtime.Serialization.DataMember> Public LoggedOn As DateTime
    <System.Runtime.Serialization.DataMember> Public LoggedOff As DateTime

    Public Sub New(ByVal StnMaster As StationMaster, ByVal StnStatus As StationStatus)
        Me.StnMaster = StnMaster
        Me.StnStatus = StnStatus
    End Sub

    Public Sub StationLoggedOn()

        LoggedOn = Date.Now
        LastTransaction = "LOGIN"
        LastTxTime = LoggedOn
        ' Writes into the StationStatus object passed to the constructor, so other holders of that
        ' object see the change.
        StnStatus.IsOnLine = True

    End Sub

    Public Sub StationLoggedOff()

        LoggedOff = Date.Now
        LastTransaction = "LOGOFF"
        LastTxTime = LoggedOff
        StnStatus.IsOnLine = False

    End Sub

    Public Sub LogTransaction(ByVal TransactionType As String)

        LastTxTime = DateTime.Now
        LastTransaction = TransactionType

    End Sub

    ''' <summary>
    ''' The id is simply the station name, so two stations with the same name share an id.
    ''' </summary>
    Public ReadOnly Property UniqueID As String
        Get
            Return Name
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return StnMaster.Name
        End Get
    End Property

    Public ReadOnly Property Description() As String
        Get
            Return StnMaster.Description
        End Get
    End Property

    Public ReadOnly Property IPAddress() As String
        Get
            Return StnMaster.IPAddress
        End Get
    End Property

    Public ReadOnly Property IsOnLine() As Boolean
        Get
            Return StnStatus IsNot Nothing AndAlso StnStatus.IsOnLine
        End Get
    End Property

    Public Overrides Function ToString() As String

        Return String.Format("Name: {0} [{1}], IsOnLine: {2}, LastTxTime: {3}, LastTransaction: {4}, LoggedOn: {5}, LoggedOff: {6}", Name, IPAddress, IsOnLine.ToString(), LastTxTime.ToString(), LastTransaction, LoggedOn.ToString(), LoggedOff.ToString())

    End Function

End Class
