' A data contract for a station's identity and licensing fields, carried as a CoreMessage. Every
' set of IPAddress is normalised through IPAddress.Parse, and text that fails to parse is stored
' as Nothing. Equality is checked field by field in Compare, and CompareTo and the = and <>
' operators all route to it. The error constructor fills the inherited ErrCode and ErrMsg.
Imports System.Net
Imports System.Runtime.Serialization

<Serializable(), DataContract(), DebuggerDisplay("{ToString(),nq}") >
Public Class StationMaster
    Inherits CoreMessage

    <DataMember(Order:=0)> Public Name As String
    <DataMember(Order:=1)> Public Description As String
    <DataMember(Order:=2)> Public CreationDate As DateTime
    <DataMember(Order:=3)> Public ActivationKey As String
    ''' <summary>
    ''' Order 4 is skipped here because it belongs to the IPAddress property below, so IPAddress is
    ''' serialized between ActivationKey and AuthToken.
    ''' </summary>
    <DataMember(Order:=5)> Public AuthToken As String
    <DataMember(Order:=6)> Public AuthTimestamp As DateTime
    <DataMember(Order:=7)> Public LicenseKey As String
    <DataMember(Order:=8)> Public SoftwareVersion As String

    Protected mIPAddress As String
    <DataMember(Order:=4)> Public Property IPAddress As String
        Get
            Return mIPAddress
        End Get
        Set(value As String)
            ' Stores the parsed address's canonical text; for example, "0:0:0:0:0:0:0:1" becomes
            ' "::1". A Nothing or malformed value ends up as Nothing.
            mIPAddress = FormatIPAddress(value)
        End Set
    End Property

    Public Sub New()

        Me.Name = Nothing
        Me.Description = Nothing
        Me.AuthToken = Nothing
        Me.mIPAddress = Nothing

    End Sub

    Public Sub New(ByVal ErrCode As ErrorCode, ByVal ErrMsg As String)

        Me.Name = Nothing
        Me.Description = Nothing
        Me.AuthToken = Nothing
        Me.mIPAddress = Nothing

        Me.ErrCode = ErrCode
        Me.ErrMsg = ErrMsg

    End Sub

    Public Sub New(ByVal Name As String, ByVal Description As String, ByVal IPAddress As String)

        Me.Name = Nothing
        Me.Description = Nothing
        Me.AuthToken = Nothing
        Me.mIPAddress = Nothing

        Me.Name = Name
        Me.Description = Description
        ' Assigns through the property rather than the field, so the address passes through the
        ' same normalisation.
        Me.IPAddress = IPAddress

    End Sub

    Public Overrides Function ToString() As String

        ' String.Join treats Nothing entries as empty, so unset fields show as empty slots between
        ' the commas.
        Return String.Join(", ", Name, Description, IPAddress, SoftwareVersion, CreationDate.ToString)

    End Function

    ''' <summary>
    ''' CreationDate is not part of equality. With VB's string "=", Nothing and "" compare equal.
    ''' sc1 must not be Nothing; an sc2 of Nothing is never equal.
    ''' </summary>
    Public Shared Function Compare(ByVal sc1 As StationMaster, ByVal sc2 As StationMaster) As Boolean

        If (sc2 Is Nothing) Then Return False
        ' Uses And rather than AndAlso, so all eight comparisons run; the result still requires
        ' every one to match.
        Return _
            sc1.Name = sc2.Name And _
            sc1.Description = sc2.Description And _
            sc1.IPAddress = sc2.IPAddress And _
            sc1.ActivationKey = sc2.ActivationKey And _
            sc1.AuthToken = sc2.AuthToken And _
            sc1.AuthTimestamp = sc2.AuthTimestamp And _
            sc1.LicenseKey = sc2.LicenseKey And _
            sc1.SoftwareVersion = sc2.SoftwareVersion

    End Function

    Public Function CompareTo(ByVal StnConfig As StationMaster) As Boolean

        Return StationMaster.Compare(Me, StnConfig)

    End Function

    Public Shared Operator =(ByVal sc1 As StationMaster, ByVal sc2 As StationMaster) As Boolean

        ' Calls a method on its left operand, so to test for Nothing use Is rather than =.
        Return sc1.CompareTo(sc2)

    End Operator

    Public Shared Operator <>(ByVal sc1 As StationMaster, ByVal sc2 As StationMaster) As Boolean

        Return Not sc1.CompareTo(sc2)

    End Operator

    Protected Shared Function FormatIPAddress(ByVal IPAddress As String) As String

        ' A parse failure is swallowed and turned into Nothing instead of an exception.
        Try
            Return System.Net.IPAddress.Parse(IPAddress).ToString()
        Catch ex As Exception
            '-- invalid IPAddress passed
            Return Nothing
        End Try

    End Function


End Class
