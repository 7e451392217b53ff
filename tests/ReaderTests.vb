''' <summary>
''' LLRPControl against the reader stand-in, as frmMain drives it.
''' </summary>
<Collection("Stand-ins")>
Public Class ReaderTests
    Implements IDisposable

    ''' <summary>
    ''' TagA and TagB go to the reader as "antenna EPC TID" lines. Assertions count by TID, because
    ''' the handler records only each tag's SerializedTIDString.
    ''' </summary>
    Private Const TagA As String = "303400C0E461A84000000001", TidA As String = "E2801105200074CF0B2F0001"
    Private Const TagB As String = "303400C0E461A88000000001", TidB As String = "E2801105200074CF0B2F0004"
    Private ReadOnly Fx As StandIns
    ''' <summary>
    ''' TagsObserved may be raised off the test thread, so the queue is concurrent. Every reported
    ''' tag adds one entry, so repeats show up as a count above 1.
    ''' </summary>
    Private ReadOnly Seen As New ConcurrentQueue(Of String)
    Private ReadOnly Ctl As QuickReaderControl

    ''' <summary>
    ''' Probes the reader every 10 s (its shortest wake-up) instead of every minute.
    ''' </summary>
    Public Class QuickReaderControl
        Inherits LLRPControl
        Public Sub New()
            MyBase.New("127.0.0.1")
            ' The reconnect tests below wait up to 30 s for a connection change, and this shorter
            ' probe interval fits inside that wait.
            mWakeupInterval = MIN_WAKEUP_INTERVAL_MS
        End Sub
    End Class

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts with an empty field and a
    ''' new control. Antennas 1 and 2 are enabled and 3 is disabled, and the constructor waits until
    ''' the control is connected and idle.
    ''' </summary>
    Public Sub New(Fx As StandIns)
        Me.Fx = Fx
        Fx.Feed("clear")
        Ctl = New QuickReaderControl()
        Ctl.SetAntennaConfiguration(1, True, 30, -70)
        Ctl.SetAntennaConfiguration(2, True, 30, -70)
        Ctl.SetAntennaConfiguration(3, False, 30, -70)
        ' Each report may carry several tags. Every one is queued by TID.
        AddHandler Ctl.TagsObserved, Sub(sender, tags) tags.ForEach(Sub(t) Seen.Enqueue(t.SerializedTIDString))
        Ctl.Start()
        Assert.True(StandIns.WaitFor(Function() Ctl.IsConnected AndAlso Ctl.IsIdle))
    End Sub

    Private Function Count(TID As String) As Integer
        ' Enumerating a ConcurrentQueue walks a snapshot, so reports that arrive during the count
        ' are safe.
        Return Seen.Where(Function(s) s = TID).Count()
    End Function

    <Fact>
    Public Sub Connects_AndReadsTheReadersIdentity()
        Assert.Equal("37017090123", Ctl.SerialNumber)
        Assert.Equal(4, Ctl.NumAntennas)
        Assert.Equal(StandIns.ActivationKey, Ctl.ActivationKey)
        Assert.Equal("Impinj", Ctl.MfrName)
        ' Antenna ids are valid only up to NumAntennas, so with 4 antennas id 4 passes and id 5
        ' fails.
        Assert.True(Ctl.IsValidAntennaId(4))
        Assert.False(Ctl.IsValidAntennaId(5))
    End Sub

    <Fact>
    Public Sub ClearFilter_ReportsEachTidOnce_OnlyFromEnabledAntennas()
        ' TagA sits on enabled antenna 1 and TagB on disabled antenna 3.
        Fx.Feed("1 " & TagA & " " & TidA, "3 " & TagB & " " & TidB)
        Ctl.EnableRead(LLRPControl.InventoryFilterType.ClearFilter)
        Assert.True(StandIns.WaitFor(Function() Count(TidA) > 0))
        ' After the first sighting, 1.5 s leaves room for repeats; ClearFilter must still show
        ' exactly one.
        Threading.Thread.Sleep(1500)
        Assert.Equal(1, Count(TidA))
        Assert.Equal(0, Count(TidB))
        ' DisableReadWithWait returns True once the stop is confirmed. The queue must then stay
        ' unchanged for 1 s.
        Assert.True(Ctl.DisableReadWithWait())
        Dim before = Seen.Count
        Threading.Thread.Sleep(1000)
        Assert.Equal(before, Seen.Count)
    End Sub

    <Fact>
    Public Sub NoFilter_ReportsRepeats()
        Fx.Feed("2 " & TagA & " " & TidA)
        Ctl.EnableRead(LLRPControl.InventoryFilterType.None)
        ' With no filter, the same TID from antenna 2 must arrive more than twice.
        Assert.True(StandIns.WaitFor(Function() Count(TidA) > 2))
    End Sub

    <Fact>
    Public Sub DroppedReader_IsReconnected_AndReadingGoesOn()
        Ctl.EnableRead(LLRPControl.InventoryFilterType.ClearFilter)
        Fx.StopReader()
        Assert.True(StandIns.WaitFor(Function() Not Ctl.IsConnected, 30))
        Fx.StartReader()
        Fx.Feed("1 " & TagB & " " & TidB)
        ' TidB arriving once proves reading resumed after the reconnect with ClearFilter still in
        ' force.
        Assert.True(StandIns.WaitFor(Function() Count(TidB) = 1, 30))
    End Sub

    ''' <summary>
    ''' The reader lost while reading, as the station's Fault page meets it: the disable asked for
    ''' meanwhile is not taken as done before the reader is back, and then it holds.
    ''' </summary>
    <Fact>
    Public Sub DisableAskedWhileTheReaderIsAway_HoldsWhenItIsBack()
        Ctl.DisableRead()
        Ctl.EnableRead(LLRPControl.InventoryFilterType.ClearFilter)
        ' Reading must be under way before the reader is killed.
        Assert.True(StandIns.WaitFor(Function() Not Ctl.IsIdle))
        Fx.StopReader()
        ' The results are asserted only after StartReader, so a failing assert cannot leave the
        ' shared reader stopped for later tests.
        Dim waited = StandIns.WaitFor(Function() Not Ctl.IsConnected, 30)
        ' Asked while disconnected, the disable cannot be confirmed within 500 ms, so False is
        ' expected.
        Dim answered = Ctl.DisableReadWithWait(500)
        Threading.Thread.Sleep(3000) ' reconnects fail meanwhile
        Fx.StartReader()
        Assert.True(waited)
        Assert.False(answered)
        Fx.Feed("1 " & TagA & " " & TidA)
        Assert.True(StandIns.WaitFor(Function() Ctl.IsConnected AndAlso Ctl.IsIdle, 30))
        Threading.Thread.Sleep(1500)
        ' No TidA after the reconnect shows the pending disable was applied.
        Assert.Equal(0, Count(TidA))
    End Sub

    <Fact>
    Public Sub AntennaAndModeSettings_AreKeptPerAntenna()
        Ctl.SetAntennaConfiguration(2, False, 25.5, -60)
        Assert.Equal(25.5, Ctl.GetAntennaTxPower(2))
        Assert.Equal(-60, Ctl.GetAntennaRxSensitivity(2))
        ' An antenna that was never configured reports 0 power.
        Assert.Equal(0, Ctl.GetAntennaTxPower(7))
        Dim ants = Ctl.GetAntennaList()
        Assert.Equal({1, 2, 3}, ants.Select(Function(a) a.AntennaId))
        ' Antenna 2 reads as disabled here because of the call above.
        Assert.Equal({True, False, False}, ants.Select(Function(a) a.Enabled))
        Ctl.SetRFIDConfig(LLRPControl.RFIDMode.RFIDModeIdentifier.DenseReader_M4, LLRPControl.RFIDMode.RFIDSession.Session2, LLRPControl.RFIDMode.RFIDSearchMode.Dual_Target)
        Dim mode = Ctl.GetRFIDConfig()
        ' Changing the returned mode must not change the control's stored setting, as the next
        ' assertion checks.
        mode.Session = LLRPControl.RFIDMode.RFIDSession.Session0
        Assert.Equal(LLRPControl.RFIDMode.RFIDSession.Session2, Ctl.GetRFIDConfig().Session)
        Assert.Equal(LLRPControl.RFIDMode.RFIDModeIdentifier.DenseReader_M4, Ctl.GetRFIDConfig().ReaderMode)
        Ctl.ClearAntennaConfiguration()
        Assert.Empty(Ctl.GetAntennaList())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The control is shut down before the field is cleared, so the next test's constructor
        ' meets a quiet reader.
        Ctl.Shutdown()
        Fx.Feed("clear")
    End Sub
End Class
