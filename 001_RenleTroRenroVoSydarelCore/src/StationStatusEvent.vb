''' <summary>
''' Records a station's status change, stamped with the time of construction. The three-argument
''' constructor compares the old and new status flag by flag and sets a Changed field for each
''' difference; UpTime is not compared. ReaderOnLineChanged is set by none of the constructors.
''' AnyStateChanges reports whether any of the four flags is set.
''' </summary>
Public Class StationStatusEvent

    Public Timestamp As DateTime
    Public StnMaster As StationMaster
    Public NewStatus As StationStatus
    Public IsOnLineChanged As Boolean
    Public IsEnabledChanged As Boolean
    Public IsRunningChanged As Boolean
    Public ReaderOnLineChanged As Boolean

    Public Sub New()

        Me.Timestamp = DateTime.Now

    End Sub

    Public Sub New(ByVal StnConfig As StationMaster)

        Me.Timestamp = DateTime.Now
        Me.StnMaster = StnConfig

    End Sub

    Public Sub New(ByVal StnConfig As StationMaster, _
                   ByVal OldStnStatus As StationStatus, _
                   ByVal NewStnStatus As StationStatus)

        Me.Timestamp = DateTime.Now

        Me.StnMaster = StnConfig
        Me.NewStatus = NewStnStatus

        ' A missing status counts as all flags False, so an old value of Nothing with a new online
        ' status sets IsOnLineChanged. NewStatus keeps the caller's value, even Nothing.
        If OldStnStatus Is Nothing Then OldStnStatus = New StationStatus()
        If NewStnStatus Is Nothing Then NewStnStatus = New StationStatus()

        Me.IsOnLineChanged = OldStnStatus.IsOnLine <> NewStnStatus.IsOnLine
        Me.IsEnabledChanged = OldStnStatus.IsEnabled <> NewStnStatus.IsEnabled
        Me.IsRunningChanged = OldStnStatus.IsRunning <> NewStnStatus.IsRunning

    End Sub

    Public Function AnyStateChanges() As Boolean

        Return Me.IsOnLineChanged OrElse Me.IsEnabledChanged OrElse Me.IsRunningChanged OrElse Me.ReaderOnLineChanged

    End Function


End Class
