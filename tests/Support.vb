' The stand-ins listen on fixed ports, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The stand-ins the tests run against: the Core server hosted here on the tests' endpoint, the
''' reader program on its ports, and one station signed in through CoreClientControl.
''' </summary>
Public Class StandIns
    Implements IDisposable

    Public Const ActivationKey As String = "37017090123.(MAC48:001625123456)"
    Public Const Address As String = "net.tcp://localhost:8533/RenroVo/Core"
    Private Host As ServiceHost
    Private Reader As Process
    Private mStation As CoreClientControl

    Public Sub New()
        StartCore()
        StartReader()
    End Sub

    ''' <summary>
    ''' A station signed in to the hosted Core, as frmMain's SetupCore makes it.
    ''' </summary>
    Public ReadOnly Property Station As CoreClientControl
        Get
            If mStation Is Nothing Then
                mStation = New CoreClientControl("netTcp_Core", ActivationKey, "1.0")
                mStation.Start()
                WaitFor(Function() mStation.IsConnected)
            End If
            Return mStation
        End Get
    End Property

    ''' <summary>
    ''' The Core stand-in, fresh from its data file, on the tests' endpoint.
    ''' </summary>
    Public Sub StartCore()
        Host = CoreServer.CoreService.CreateHost(New CoreServer.CoreService("CoreData.xml"), Address)
        Host.Open()
    End Sub

    Public Sub StopCore()
        Host.Abort()
    End Sub

    Public Sub StartReader()
        Reader = Process.Start(New ProcessStartInfo("mono", "Reader.exe") With {.UseShellExecute = False,
            .RedirectStandardInput = True, .RedirectStandardOutput = True})
        Reader.BeginOutputReadLine()
        WaitFor(Function() CanConnect(5085))
    End Sub

    Public Sub StopReader()
        Reader.Kill()
        Reader.WaitForExit()
    End Sub

    ''' <summary>
    ''' Puts tags in the reader's field: lines "antenna EPC TID", or "clear".
    ''' </summary>
    Public Sub Feed(ParamArray Lines() As String)
        Using c As New TcpClient("127.0.0.1", 5085), w As New IO.StreamWriter(c.GetStream())
            For Each l In Lines
                w.WriteLine(l)
            Next
        End Using
        Thread.Sleep(200)
    End Sub

    Private Shared Function CanConnect(Port As Integer) As Boolean
        Try
            Using New TcpClient("127.0.0.1", Port)
                Return True
            End Using
        Catch ex As SocketException
            Return False
        End Try
    End Function

    Public Shared Function WaitFor(Condition As Func(Of Boolean), Optional Seconds As Integer = 20) As Boolean
        Dim sw = Stopwatch.StartNew()
        Do Until Condition()
            If sw.Elapsed.TotalSeconds > Seconds Then Return False
            Thread.Sleep(100)
        Loop
        Return True
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If mStation IsNot Nothing Then mStation.Shutdown()
        StopReader()
        StopCore()
    End Sub
End Class

<CollectionDefinition("Stand-ins")>
Public Class StandInsCollection
    Implements ICollectionFixture(Of StandIns)
End Class

''' <summary>
''' One thread with a message loop for every form of the tests.
''' </summary>
Public NotInheritable Class UI
    Private Shared ReadOnly Marshal As Control = Start()

    Private Shared Function Start() As Control
        Dim ready As New ManualResetEvent(False)
        Dim c As Control = Nothing
        Dim t As New Thread(Sub()
                                c = New Control()
                                c.CreateControl()
                                ready.Set()
                                Application.Run()
                            End Sub) With {.IsBackground = True}
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        ready.WaitOne()
        Return c
    End Function

    Public Shared Function Run(Of T)(Work As Func(Of T)) As T
        Return DirectCast(Marshal.Invoke(Work), T)
    End Function

    Public Shared Sub Run(Work As Action)
        Marshal.Invoke(Work)
    End Sub

    ''' <summary>
    ''' Queues work that opens a modal dialog, and returns at once.
    ''' </summary>
    Public Shared Sub Post(Work As Action)
        Marshal.BeginInvoke(Work)
    End Sub

    Public Shared Function WaitFor(Condition As Func(Of Boolean), Optional Seconds As Integer = 20) As Boolean
        Return StandIns.WaitFor(Function() Run(Condition), Seconds)
    End Function

    ''' <summary>
    ''' Waits for an open dialog of type T.
    ''' </summary>
    Public Shared Function Dialog(Of T As Form)() As T
        Dim f As T = Nothing
        WaitFor(Function()
                    f = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                    Return f IsNot Nothing
                End Function)
        Assert.NotNull(f)
        Return f
    End Function

    ''' <summary>
    ''' Presses the button that answers Result on the open message box.
    ''' </summary>
    Public Shared Sub Answer(Result As DialogResult)
        Dim b As Button = Nothing
        Assert.True(WaitFor(Function()
                                b = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).SelectMany(Function(f) f.Controls.OfType(Of Button)()).
                                    FirstOrDefault(Function(x) x.DialogResult = Result OrElse x.Text = Result.ToString())
                                Return b IsNot Nothing
                            End Function), "no message box answering " & Result.ToString())
        Run(Sub() b.PerformClick())
    End Sub
End Class
