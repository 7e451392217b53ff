' Stand-in for the RenleTro.Zebra.BarcodeEngine library: the barcode scanner engine. Here a
' scanner is a TCP client of 127.0.0.1:5090 and each line it sends is one barcode. Events are
' raised on the engine's background threads.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Namespace RenleTro.Zebra.BarcodeEngine

    Public Enum ActionCommand
        VirtualTriggerRelease
        SE4750_VirtualTriggerPull
        SE4750_VirtualTriggerRelease
    End Enum

    Public Class BarcodeScanData
        Public ReadOnly Property BarcodeData As String

        Public Sub New(BarcodeData As String)
            Me.BarcodeData = BarcodeData
        End Sub
    End Class

    ''' <summary>
    ''' One connected scanner: a TCP client. ModelNumber names the link and SerialNumber is the
    ''' client's address. A line scanner never has cascaded units.
    ''' </summary>
    Public Class scanner
        Public ReadOnly Property ScannerId As Integer
        Public ReadOnly Property ModelNumber As String = "TCP line scanner"
        Public ReadOnly Property SerialNumber As String
        Public ReadOnly Property cascadedScanners As scanner() = New scanner() {}
        Friend ReadOnly Client As TcpClient
        Friend ScanDisabled As Boolean

        Friend Sub New(ScannerId As Integer, Client As TcpClient)
            Me.ScannerId = ScannerId
            Me.Client = Client
            SerialNumber = Client.Client.RemoteEndPoint.ToString()
        End Sub

        Public ReadOnly Property IsCascaded As Boolean
            Get
                Return cascadedScanners.Length > 0
            End Get
        End Property
    End Class

    Public Class BarcodeEngine
        Public Const Port As Integer = 5090

        Public Delegate Sub ScannerConnectionChangeDelegate(scanner As scanner, IsConnected As Boolean)
        Public Delegate Sub BarcodeReadDelegate(scanner As scanner, ScanData As BarcodeScanData)

        Public Event ScannerConnectionChange As ScannerConnectionChangeDelegate
        Public Event BarcodeRead As BarcodeReadDelegate

        Private mListener As TcpListener
        Private ReadOnly mScanners As New List(Of scanner)
        Private mNextId As Integer = 1

        ''' <summary>
        ''' Listens on 127.0.0.1:5090; every client that connects is a scanner.
        ''' </summary>
        Public Sub Open()
            Dim listener As New TcpListener(IPAddress.Loopback, Port)
            listener.Start()
            mListener = listener
            Dim t As New Thread(Sub() AcceptLoop(listener)) With {.Name = "BarcodeEngine", .IsBackground = True}
            t.Start()
        End Sub

        ''' <summary>
        ''' Stops listening and drops every scanner, without connection events.
        ''' </summary>
        Public Sub Close()
            If mListener IsNot Nothing Then mListener.Stop()
            mListener = Nothing
            Dim dropped As scanner()
            SyncLock mScanners
                dropped = mScanners.ToArray()
                mScanners.Clear()
            End SyncLock
            For Each sc In dropped
                sc.Client.Close()
            Next
        End Sub

        Public ReadOnly Property NumberOfConnectedScanners As Integer
            Get
                SyncLock mScanners
                    Return mScanners.Count
                End SyncLock
            End Get
        End Property

        Public ReadOnly Property ConnectedScanners As scanner()
            Get
                SyncLock mScanners
                    Return mScanners.ToArray()
                End SyncLock
            End Get
        End Property

        Public Sub ScanEnable(ScannerId As Integer)
            Find(ScannerId).ScanDisabled = False
        End Sub

        ''' <summary>
        ''' Lines from this scanner are dropped until ScanEnable.
        ''' </summary>
        Public Sub ScanDisable(ScannerId As Integer)
            Find(ScannerId).ScanDisabled = True
        End Sub

        ''' <summary>
        ''' A line scanner has no trigger to drive, so an action only checks that the scanner is
        ''' connected.
        ''' </summary>
        Public Sub SetAction(ScannerId As Integer, Action As ActionCommand)
            Find(ScannerId)
        End Sub

        Private Function Find(ScannerId As Integer) As scanner
            SyncLock mScanners
                Dim sc = mScanners.Find(Function(s) s.ScannerId = ScannerId)
                If sc Is Nothing Then Throw New ArgumentException(String.Format("Scanner {0} is not connected.", ScannerId))
                Return sc
            End SyncLock
        End Function

        Private Sub AcceptLoop(listener As TcpListener)
            Try
                Do
                    Dim client = listener.AcceptTcpClient()
                    Dim sc As scanner
                    SyncLock mScanners
                        sc = New scanner(mNextId, client)
                        mNextId += 1
                        mScanners.Add(sc)
                    End SyncLock
                    Dim t As New Thread(Sub() ClientLoop(sc)) With {.Name = "Scanner " & sc.ScannerId, .IsBackground = True}
                    t.Start()
                Loop
            Catch ex As SocketException
                ' Close stopped the listener.
            Catch ex As ObjectDisposedException
            End Try
        End Sub

        Private Sub ClientLoop(sc As scanner)
            RaiseEvent ScannerConnectionChange(sc, True)
            Try
                Using reader As New StreamReader(sc.Client.GetStream(), Text.Encoding.ASCII)
                    Dim line As String = reader.ReadLine()
                    Do While line IsNot Nothing
                        If Not sc.ScanDisabled Then RaiseEvent BarcodeRead(sc, New BarcodeScanData(line))
                        line = reader.ReadLine()
                    Loop
                End Using
            Catch ex As IOException
            Catch ex As ObjectDisposedException
            End Try
            sc.Client.Close()
            Dim removed As Boolean
            SyncLock mScanners
                removed = mScanners.Remove(sc)
            End SyncLock
            If removed Then RaiseEvent ScannerConnectionChange(sc, False)
        End Sub
    End Class

End Namespace
