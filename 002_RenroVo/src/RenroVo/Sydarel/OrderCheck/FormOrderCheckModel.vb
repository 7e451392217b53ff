' Holds antenna settings and an in-memory set of RFID tag sightings. TagManager keys each
' TagRecord by the TID read from its wrapped tag activity and keeps the keys in sorted order. A
' repeat sighting refreshes the stored record's last-seen time and status rather than replacing
' the record. A record counts as expired once more than 2500 ms pass since it was last seen, so
' callers can age out tags that have left the field.
Imports System.ComponentModel
Imports RenleTro.Logger
Namespace RenroVo.Sydarel.OrderCheck
Public Class AntennaConfig
    Public Sub New()

    End Sub
    ''' <summary>
    ''' The RxSens_dBm argument is stored in RxSensitivity_dBm, and all values are kept as given
    ''' without range checks.
    ''' </summary>
    Public Sub New(AntennaId As Integer, TxPower_dBm As Double, RxSens_dBm As Integer, Enabled As Boolean)
        Me.AntennaId = AntennaId
        Me.TxPower_dBm = TxPower_dBm
        Me.RxSensitivity_dBm = RxSens_dBm
        Me.Enabled = Enabled
    End Sub
    Public AntennaId As Integer
    Public TxPower_dBm As Double
    Public RxSensitivity_dBm As Integer
    Public Enabled As Boolean
End Class
Public Class TagManager
    Inherits SortedDictionary(Of String, TagRecord)

    Public Sub New()

    End Sub

    ''' <summary>
    ''' On a repeat TID, the stored record keeps its own tag activity and first-seen time, and only
    ''' the incoming status is copied. Any exception is logged and swallowed, so callers get no
    ''' signal of failure.
    ''' </summary>
    Public Sub UpsertTagRecord(TagRec As TagRecord)
        Try
            If ContainsKey(TagRec.TID) Then
                Me(TagRec.TID).Update(TagRec.Status)
            Else
                Add(TagRec.TID, TagRec)
            End If
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, Publics.Text_Journal.GetLabelText(17744, gLanguage), ex.Message)
        End Try
    End Sub


End Class
Public Class TagRecord
    ''' <summary>
    ''' A tag last seen 2600 ms ago is expired, one seen 2400 ms ago is not.
    ''' </summary>
    Private Const MILLISECONDS_TO_KEEP_TAG = 2500
    Public Enum TagStatus
        None
        ReadAssociate
        WrongUPC
    End Enum
    Private _RFTag As LLRPControl.TagActivity = Nothing
    Private _FirstSeen As Date = Now()
    Private _LastSeen As Date = Now()
    Private _LastError As String
    Private _Status As TagStatus = TagStatus.None

    Public ReadOnly Property IsExpired As Boolean
        Get
            ' The comparison is strict, so a tag last seen exactly 2500 ms ago still counts as
            ' live.
            Return Now.Subtract(_LastSeen).TotalMilliseconds > MILLISECONDS_TO_KEEP_TAG
        End Get
    End Property
    ''' <summary>
    ''' FirstSeen is left untouched, so the gap between FirstSeen and LastSeen grows across repeat
    ''' sightings.
    ''' </summary>
    Sub Update(NewStatus As TagStatus)
        _LastSeen = Now()
        _Status = NewStatus
    End Sub
    Public Sub New()
        _Status = TagStatus.None
    End Sub
    Public Sub New(RFTag As LLRPControl.TagActivity)
        _RFTag = RFTag
        _FirstSeen = Now()
        _LastSeen = Now()
        ' A freshly read tag starts as WrongUPC until an update sets another status.
        _Status = TagStatus.WrongUPC
    End Sub
    Public Property Status As TagStatus
        Get
            Return _Status
        End Get
        Set(value As TagStatus)
            _Status = value
        End Set
    End Property
    Public ReadOnly Property FirstSeen As Date
        Get
            Return _FirstSeen
        End Get
    End Property
    Public Property LastSeen As Date
        Get
            Return _LastSeen
        End Get
        Set(value As Date)
            _LastSeen = value
        End Set
    End Property
    Public Property LastError As String
        Get
            Return _LastError
        End Get
        Set(value As String)
            _LastError = value
        End Set
    End Property

    Public ReadOnly Property SGTIN96Tag As RenleTro.RFID.EPCglobal.TDS.SGTIN96
        Get
            Return _RFTag.EPCTag
        End Get
    End Property
    ''' <summary>
    ''' TagManager uses this value, taken from the wrapped tag activity, as the dictionary key.
    ''' </summary>
    Public ReadOnly Property TID As String
        Get
            Return _RFTag.SerializedTIDString
        End Get
    End Property


End Class

End Namespace
