''' <summary>
''' Represents the status of a remote Station
''' </summary>
<Serializable(), System.Runtime.Serialization.DataContract(), DebuggerDisplay("{ToString(),nq}")>
Public Class StationStatus

    ''' <summary>
    ''' Fields are serialized in this declared order.
    ''' </summary>
    <System.Runtime.Serialization.DataMember(Order:=0)> Public UpTime As TimeSpan
    <System.Runtime.Serialization.DataMember(Order:=1)> Public IsOnLine As Boolean
    <System.Runtime.Serialization.DataMember(Order:=2)> Public IsEnabled As Boolean
    <System.Runtime.Serialization.DataMember(Order:=3)> Public IsRunning As Boolean

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Always marks the station online. The parameterless constructor instead leaves every flag
    ''' False and UpTime at zero.
    ''' </summary>
    Public Sub New(ByVal UpTime As TimeSpan, ByVal IsEnabled As Boolean, ByVal IsRunning As Boolean)

        Me.UpTime = UpTime
        Me.IsOnLine = True
        Me.IsEnabled = IsEnabled
        Me.IsRunning = IsRunning

    End Sub

    ''' <summary>
    ''' Copies the values into this instance, so existing references to it see them. StnStatus must
    ''' not be Nothing.
    ''' </summary>
    Public Sub Copy(ByVal StnStatus As StationStatus)

        Me.UpTime = StnStatus.UpTime
        Me.IsOnLine = StnStatus.IsOnLine
        Me.IsEnabled = StnStatus.IsEnabled
        Me.IsRunning = StnStatus.IsRunning

    End Sub

    ''' <summary>
    ''' Gives the same values as the parameterless constructor.
    ''' </summary>
    Public Sub Reset()

        Me.UpTime = TimeSpan.Zero
        Me.IsOnLine = False
        Me.IsEnabled = False
        Me.IsRunning = False

    End Sub

    Public Overrides Function ToString() As String

        ' UpTime is left out. For example, a station that is online, enabled and not running gives
        ' "[IsOnLine: Yes][IsEnabled: Yes][IsRunning: Stopped]".
        Return String.Format("[IsOnLine: {0}][IsEnabled: {1}][IsRunning: {2}]", If(Me.IsOnLine, "Yes", "No"), If(Me.IsEnabled, "Yes", "No"), If(Me.IsRunning, "Running", "Stopped"))

    End Function

    ''' <summary>
    ''' UpTime is part of equality, so two reports of the same flags taken at different moments are
    ''' not equal. ss1 must not be Nothing; an ss2 of Nothing is never equal.
    ''' </summary>
    Public Shared Function Compare(ByVal ss1 As StationStatus, ByVal ss2 As StationStatus) As Boolean

        If (ss2 Is Nothing) Then Return False
        ' And evaluates all four comparisons, and every one must match.
        Return ss1.UpTime = ss2.UpTime And _
            ss1.IsOnLine = ss2.IsOnLine And _
            ss1.IsEnabled = ss2.IsEnabled And _
            ss1.IsRunning = ss2.IsRunning

    End Function

    Public Function CompareTo(ByVal StnStatus As StationStatus) As Boolean

        Return StationStatus.Compare(Me, StnStatus)

    End Function

    Public Shared Operator =(ByVal ss1 As StationStatus, ByVal ss2 As StationStatus) As Boolean

        ' ss1 must not be Nothing, so test for Nothing with Is.
        Return ss1.CompareTo(ss2)

    End Operator

    Public Shared Operator <>(ByVal ss1 As StationStatus, ByVal ss2 As StationStatus) As Boolean

        Return Not ss1.CompareTo(ss2)

    End Operator


End Class
