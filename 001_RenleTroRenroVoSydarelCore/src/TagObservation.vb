' Holds one tag read with its time, station, reader, antenna, pick list and item, keeping the tag
' in two forms kept in step: a raw EPC string and, when it parses, an EPCEncoding object. The
' EPCData and TagId setters each update both backing fields, so callers should assign through
' them. The XML-only TagId property and Clone write the fields directly. SGTIN96Tag, GTINVal and
' TagAsString read the parsed tag and fall back when parsing failed. Observation types convert to
' and from one-letter codes.
Imports System.Runtime.Serialization
Imports System.Xml.Serialization
Imports RenleTro.RFID.EPCglobal
Imports RenleTro.RFID.EPCglobal.TDS
Imports RenleTro.GS1

<Serializable()> _
<DataContract()> _
<System.Diagnostics.DebuggerDisplay("{ToString(),nq}")>
<CLSCompliant(False)>
Public Class TagObservation

    ''' <summary>
    ''' XmlIgnore drops this from XML, and without DataMember it is also dropped from data-contract
    ''' serialization, so it is lost in either round trip.
    ''' </summary>
    <XmlIgnore> _
    Public IdentKey As Int64

    ''' <summary>
    ''' Neither backing field is a DataMember, so data-contract serialization carries the tag only
    ''' through the EPCData property, whose setter parses it again on read.
    ''' </summary>
    Protected mEPCData As String

    Protected mTagId As EPCEncoding

    <DataMember(IsRequired:=True)> _
    Public Timestamp As DateTime

    <DataMember(IsRequired:=True)> _
    Public TagTID As String

    <DataMember(IsRequired:=True)> _
    Public StationName As String

    <DataMember(IsRequired:=True)> _
    Public ReaderId As Integer

    <DataMember(IsRequired:=True)> _
    Public Antenna As Integer

    <DataMember(IsRequired:=True)> _
    Public ObsType As ObservationType

    <DataMember(IsRequired:=True)> _
    Public PickListNumber As String

    <DataMember(IsRequired:=True)> _
    Public ItemNumber As String

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Assigns through the EPCData setter, so a parseable string also fills TagId.
    ''' </summary>
    Public Sub New(ByVal Timestamp As DateTime, ByVal EPCData As String, ByVal TagTID As String, ByVal StationName As String, _
                   ByVal ReaderId As Integer, ByVal Antenna As Integer, ByVal PickListNumber As String, ByVal ItemNumber As String, _
                   ByVal ObsType As ObservationType)
        Me.Timestamp = Timestamp
        Me.EPCData = EPCData
        Me.TagTID = TagTID
        Me.StationName = StationName
        Me.ReaderId = ReaderId
        Me.Antenna = Antenna
        Me.PickListNumber = PickListNumber
        Me.ItemNumber = ItemNumber
        Me.ObsType = ObsType
    End Sub

    ''' <summary>
    ''' Assigns through the TagId setter, which derives EPCData as the tag's full hex string.
    ''' </summary>
    Public Sub New(ByVal Timestamp As DateTime, ByVal TagId As EPCEncoding, ByVal TagTID As String, ByVal StationName As String, _
                   ByVal ReaderId As Integer, ByVal Antenna As Integer, ByVal PickListNumber As String, ByVal ItemNumber As String, _
                   ByVal ObsType As ObservationType)
        Me.Timestamp = Timestamp
        Me.TagId = TagId
        Me.TagTID = TagTID
        Me.StationName = StationName
        Me.ReaderId = ReaderId
        Me.Antenna = Antenna
        Me.PickListNumber = PickListNumber
        Me.ItemNumber = ItemNumber
        Me.ObsType = ObsType
    End Sub

    <DataMember(IsRequired:=True)> _
    Public Property EPCData() As String
        Get
            Return mEPCData
        End Get
        Set(value As String)
            If value IsNot Nothing Then
                ' TagId is passed ByRef below, and VB copies the result back through the TagId
                ' setter, so a successful parse sets mTagId and replaces mEPCData with the tag's
                ' hex string. Clearing it first stops an earlier tag from surviving a failed
                ' parse.
                TagId = Nothing
                If (Not EPCEncodingFactory.TryParse(value, TagId)) Then
                    ' When the parse fails, the caller's raw string is kept so the data is not
                    ' lost, and TagAsString then returns this text.
                    mEPCData = value
                End If
            Else
                ' Nothing clears both forms at once.
                mEPCData = Nothing
                mTagId = Nothing
            End If
        End Set
    End Property

    <XmlIgnore> _
    Public Property TagId As EPCEncoding
        Get
            Return mTagId
        End Get
        Set(value As EPCEncoding)
            If value IsNot Nothing Then
                mTagId = value
                ' Overwrites any raw string so that EPCData matches the assigned tag.
                mEPCData = mTagId.GetHexStringFull()
            Else
                mTagId = Nothing
                mEPCData = Nothing
            End If
        End Set
    End Property

    <XmlIgnore()> _
    Public ReadOnly Property SGTIN96Tag As SGTIN96
        Get
            ' Nothing when no tag parsed or when the tag is another encoding.
            Return TryCast(TagId, SGTIN96)
        End Get
    End Property

    <XmlIgnore()> _
    Public ReadOnly Property GTINVal As ULong
        Get
            If (SGTIN96Tag IsNot Nothing) Then
                ' Builds a GTIN from the tag's GTIN string and company prefix length, then narrows
                ' its Data to ULong. Non-SGTIN-96 tags return 0, so 0 means no GTIN.
                Return CULng(New GTIN(SGTIN96Tag.GetGTINString(), SGTIN96Tag.CompanyPrefixLength, False).Data)
            End If
            Return 0
        End Get
    End Property

    <XmlElement("TagId")> _
    Protected Property XmlTagId As String
        Get
            If mTagId Is Nothing Then
                Return Nothing
            End If
            Return mTagId.ToString()
        End Get
        Set(value As String)
            ' Writes the field directly, so mEPCData is not refreshed here. Clearing first
            ' prevents a stale tag from remaining when parsing fails.
            mTagId = Nothing
            EPCEncodingFactory.TryParse(value, mTagId)
        End Set
    End Property

    Public ReadOnly Property TagAsString As String
        Get
            If (mTagId IsNot Nothing) Then
                ' Prefers the tag URI form and falls back to the raw EPC string, which is Nothing
                ' when no data was set.
                Return mTagId.GetTagUriString()
            Else
                Return mEPCData
            End If
        End Get
    End Property


    ''' <summary>
    ''' Inverse of SetObsType: for example Visibility gives "V", and "V" maps back to Visibility.
    ''' Any value outside the enum gives "U".
    ''' </summary>
    Public Shared Function ObservationTypeToString(ByVal ObsType As ObservationType) As String
        Select Case ObsType
            Case TagObservation.ObservationType.Initialize
                Return "I"
            Case TagObservation.ObservationType.FailedTag
                Return "E"
            Case TagObservation.ObservationType.Visibility
                Return "V"
            Case TagObservation.ObservationType.Kill
                Return "K"
            Case Else
                Return "U"
        End Select
    End Function

    Public ReadOnly Property ObsTypeAsString As String
        Get
            Return TagObservation.ObservationTypeToString(Me.ObsType)
        End Get
    End Property

    ''' <summary>
    ''' Codes are case-sensitive, so anything else, including "U", a lowercase "v" or Nothing,
    ''' becomes Unknown.
    ''' </summary>
    Public Sub SetObsType(ByVal value As String)
        Select Case value
            Case "I"
                ObsType = TagObservation.ObservationType.Initialize
            Case "E"
                ObsType = TagObservation.ObservationType.FailedTag
            Case "V"
                ObsType = TagObservation.ObservationType.Visibility
            Case "K"
                ObsType = TagObservation.ObservationType.Kill
            Case Else
                ObsType = TagObservation.ObservationType.Unknown
        End Select
    End Sub

    Public Function Clone() As TagObservation
        Dim tagObsClone As TagObservation = New TagObservation
        ' IdentKey is copied too, even though both serializers drop it.
        tagObsClone.IdentKey = IdentKey
        tagObsClone.Timestamp = Timestamp
        ' This copies the fields, not EPCData, so no parse runs and the clone shares the parsed
        ' tag, if any.
        tagObsClone.mEPCData = mEPCData
        tagObsClone.mTagId = mTagId
        tagObsClone.TagTID = TagTID
        tagObsClone.StationName = StationName
        tagObsClone.ReaderId = ReaderId
        tagObsClone.Antenna = Antenna
        tagObsClone.ObsType = ObsType
        tagObsClone.PickListNumber = PickListNumber
        tagObsClone.ItemNumber = ItemNumber
        Return tagObsClone
    End Function

    Public Overrides Function ToString() As String
        ' ObsType prints its enum name, not the letter code, and PickListNumber, ItemNumber and
        ' IdentKey are left out.
        Return String.Format("{0}, {1}, {2}, {3}, {4}, {5}, {6}", Timestamp, TagAsString, TagTID, StationName, ReaderId.ToString, Antenna.ToString, ObsType.ToString)
    End Function

    <Serializable()> _
    Public Enum ObservationType
        ''' <summary>
        ''' Unknown is 0, so an observation built with the parameterless constructor starts as
        ''' Unknown.
        ''' </summary>
        Unknown = 0
        Initialize = 1
        FailedTag = 2
        Visibility = 3
        Kill = 4
    End Enum

End Class
