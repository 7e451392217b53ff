' Stand-in for the RenleTro.Threading library: a worker that runs ThreadMain on its own thread
' until its shutdown event is set.
Namespace RenleTro.Threading

    Public MustInherit Class ThreadManager
        Private mThread As System.Threading.Thread
        Private ReadOnly mShutdownEvent As New System.Threading.ManualResetEvent(False)

        Public Sub New()
        End Sub

        Public Overridable ReadOnly Property Name As String
            Get
                Return Me.GetType().Name
            End Get
        End Property

        Public ReadOnly Property ShutdownEvent As System.Threading.ManualResetEvent
            Get
                Return mShutdownEvent
            End Get
        End Property

        Protected MustOverride Sub ThreadMain()

        Public Sub Start()
            mShutdownEvent.Reset()
            mThread = New System.Threading.Thread(AddressOf ThreadMain) With {.Name = Name, .IsBackground = True}
            mThread.Start()
        End Sub

        ''' <summary>
        ''' Sets the shutdown event and waits up to Timeout_ms for the thread to end.
        ''' </summary>
        Public Function Shutdown(Optional Timeout_ms As Integer = 5000) As Boolean
            mShutdownEvent.Set()
            If mThread Is Nothing OrElse mThread Is System.Threading.Thread.CurrentThread Then Return True
            Return mThread.Join(Timeout_ms)
        End Function

        ''' <summary>
        ''' Signals every given worker first, then waits for each within the one timeout.
        ''' </summary>
        Public Shared Function ShutdownThreads(Timeout_ms As Integer, ParamArray Threads() As ThreadManager) As Boolean
            Dim all As Boolean = True
            Dim sw As Stopwatch = Stopwatch.StartNew()
            For Each t In Threads
                If t IsNot Nothing Then t.mShutdownEvent.Set()
            Next
            For Each t In Threads
                If t IsNot Nothing Then
                    all = t.Shutdown(CInt(Math.Max(0, Timeout_ms - sw.ElapsedMilliseconds))) AndAlso all
                End If
            Next
            Return all
        End Function
    End Class

End Namespace
