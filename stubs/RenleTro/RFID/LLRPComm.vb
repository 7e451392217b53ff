' Stand-in for the transport of the RenleTro.RFID.EPCglobal.LLRP library (LLRPComm). It talks to the
' RFID reader stand-in (stubs/Reader) on TCP port 5084 with a plain line protocol of its own instead
' of LLRP's binary encoding, one message a line (UTF-8, LF):
'   request                "ID NAME [key=value ...]"
'   answer                 "ID NAME STATUS [key=value ...]"  (ID of the request; STATUS a StatusCode number;
'                          a failed one has desc=...; a request the reader does not take gets ERROR_MESSAGE)
'   any time, with ID 0    "0 READER_EVENT_NOTIFICATION key=value ...", "0 RO_ACCESS_REPORT tag=... ...",
'                          "0 KEEPALIVE"
' Values are escaped with Uri.EscapeDataString. A reported tag is
' "tag=ANTENNA,RSSI,PC-hex,EPC-hex[,VENDOR.SUBTYPE.TID-hex]"; a vendor parameter is "VENDOR.SUBTYPE.DATA".
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Namespace RenleTro.RFID.EPCglobal.LLRP

    ''' <summary>
    ''' One connection to a reader. Every call sends one request and waits up to Timeout_ms for the
    ''' answer with its ID; reports and notifications arriving meanwhile raise the events on the
    ''' connection's reading thread.
    ''' </summary>
    Public Class LLRPComm
        Public Const Port As Integer = 5084
        Public Const Timeout_ms As Integer = 3000

        Public Event OnRoAccessReportReceived(sender As LLRPComm, ROAccessReport As RO_ACCESS_REPORT)
        Public Event OnReaderEventNotification(sender As LLRPComm, ReaderEventNtfData As ReaderEventNotificationData)
        Public Event OnKeepAlive(sender As LLRPComm)

        ' Guards the fields below; callers wait on it for answers.
        Private ReadOnly mLock As New Object()
        Private mClient As TcpClient
        Private mWriter As StreamWriter
        Private mNextId As UInteger
        Private ReadOnly mPending As New Dictionary(Of UInteger, WireLine)
        Private mConnectionAttempt As String

        ''' <summary>
        ''' One line from the reader, split into its ID, name, status and fields.
        ''' </summary>
        Private Class WireLine
            Public ReadOnly Id As UInteger
            Public ReadOnly Name As String
            Public ReadOnly Status As LLRPStatus
            Public ReadOnly Fields As New List(Of KeyValuePair(Of String, String))

            Public Sub New(Text As String)
                Dim parts() As String = Text.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                Id = UInteger.Parse(parts(0))
                Name = parts(1)
                Dim code As UShort = 0
                For Each p In parts.Skip(2)
                    Dim eq As Integer = p.IndexOf("="c)
                    If eq > 0 Then
                        Fields.Add(New KeyValuePair(Of String, String)(p.Substring(0, eq), Uri.UnescapeDataString(p.Substring(eq + 1))))
                    Else
                        code = UShort.Parse(p)
                    End If
                Next
                Status = New LLRPStatus(CType(code, StatusCode), Value("desc"))
            End Sub

            Public Function Values(Key As String) As IEnumerable(Of String)
                Return Fields.Where(Function(f) f.Key = Key).Select(Function(f) f.Value)
            End Function

            Public Function Value(Key As String) As String
                Return Values(Key).FirstOrDefault()
            End Function

            Public ReadOnly Property Succeeded As Boolean
                Get
                    Return Name <> "ERROR_MESSAGE" AndAlso Status.StatusCode = StatusCode.M_Success
                End Get
            End Property
        End Class

        ''' <summary>
        ''' True while the socket to the reader is open.
        ''' </summary>
        Public ReadOnly Property IsConnected As Boolean
            Get
                SyncLock mLock
                    Return mClient IsNot Nothing
                End SyncLock
            End Get
        End Property

        ''' <summary>
        ''' Opens TCP to port 5084 of IPAddress and waits for the reader's ConnectionAttempt event; a
        ''' reader busy with another client sends none, and the call gives False after Timeout_ms.
        ''' </summary>
        Public Function ConnectAndWait(IPAddress As String) As Boolean
            Disconnect()
            Dim client As New TcpClient()
            Try
                Dim ar As IAsyncResult = client.BeginConnect(IPAddress, Port, Nothing, Nothing)
                If Not ar.AsyncWaitHandle.WaitOne(Timeout_ms) Then Throw New TimeoutException()
                client.EndConnect(ar)
                client.NoDelay = True
                SyncLock mLock
                    mClient = client
                    mWriter = New StreamWriter(client.GetStream(), New UTF8Encoding(False)) With {.AutoFlush = True, .NewLine = vbLf}
                    mConnectionAttempt = Nothing
                End SyncLock
                Dim t As New Thread(AddressOf ReadLoop) With {.IsBackground = True, .Name = "LLRPComm"}
                t.Start(client)
            Catch ex As Exception
                client.Close()
                Return False
            End Try
            SyncLock mLock
                Dim deadline As Integer = Environment.TickCount + Timeout_ms
                Do While mClient Is client AndAlso mConnectionAttempt Is Nothing AndAlso deadline - Environment.TickCount > 0
                    Monitor.Wait(mLock, deadline - Environment.TickCount)
                Loop
                If mClient Is client AndAlso mConnectionAttempt = "Success" Then Return True
            End SyncLock
            Disconnect()
            Return False
        End Function

        Public Sub Disconnect()
            Dim c As TcpClient
            SyncLock mLock
                c = mClient
                mClient = Nothing
                mWriter = Nothing
                Monitor.PulseAll(mLock)
            End SyncLock
            If c IsNot Nothing Then c.Close()
        End Sub

        Public Function ResetToFactoryDefaults() As Boolean
            Dim msg As New SET_READER_CONFIG(0, True)
            Return Succeeded(Transact(msg.Name, msg.Arguments()))
        End Function

        ''' <summary>
        ''' ROSpecID 0 deletes every ROSpec.
        ''' </summary>
        Public Function DeleteROSpec(ROSpecID As UInteger) As Boolean
            Return Succeeded(Transact("DELETE_ROSPEC", "id=" & ROSpecID))
        End Function

        Public Function DeleteAccessSpec(AccessSpecID As UInteger) As Boolean
            Return Succeeded(Transact("DELETE_ACCESSSPEC", "id=" & AccessSpecID))
        End Function

        ''' <summary>
        ''' Adds the ROSpec, disabled, with the antennas of its AISpecs.
        ''' </summary>
        Public Function AddROSpec(ROSpec As ROSpec) As Boolean
            Dim antennas = ROSpec.SubParameters.OfType(Of AISpec)().SelectMany(Function(s) s.AntennaIDs).Distinct()
            Return Succeeded(Transact("ADD_ROSPEC", String.Format("id={0} antennas={1}", ROSpec.ROSpecID, String.Join(",", antennas))))
        End Function

        Public Function EnableROSpec(ROSpecID As UInteger) As Boolean
            Return Succeeded(Transact("ENABLE_ROSPEC", "id=" & ROSpecID))
        End Function

        Public Function EnableEventsAndReports() As Boolean
            Return Succeeded(Transact("ENABLE_EVENTS_AND_REPORTS", ""))
        End Function

        ''' <summary>
        ''' Asks the reader for its protocol versions; True when it answered.
        ''' </summary>
        Public Function GetSupportedVersion(ByRef CurrentVersion As Byte, ByRef SupportedVersion As Byte) As Boolean
            Dim a As WireLine = Transact("GET_SUPPORTED_VERSION", "")
            If Not Succeeded(a) Then Return False
            CurrentVersion = Byte.Parse(a.Value("current"))
            SupportedVersion = Byte.Parse(a.Value("supported"))
            Return True
        End Function

        ''' <summary>
        ''' The reader's capabilities: GeneralDeviceCapabilities (with the receive sensitivity
        ''' table), RegulatoryCapabilities (UHF band with the transmit power table) and the vendor's
        ''' parameters.
        ''' </summary>
        Public Function GetReaderCapabilities(RequestedData As GetReaderCapabilitiesRequestedData, ByRef Capabilities As List(Of Parameter)) As Boolean
            Capabilities = Nothing
            Dim a As WireLine = Transact("GET_READER_CAPABILITIES", "data=" & RequestedData.ToString())
            If Not Succeeded(a) Then Return False
            Capabilities = New List(Of Parameter)()
            If a.Value("manufacturer") IsNot Nothing Then
                Dim general As New GeneralDeviceCapabilities(UInteger.Parse(a.Value("manufacturer")), UInteger.Parse(a.Value("model")), a.Value("firmware"), UShort.Parse(a.Value("antennas")))
                For Each e In Table(a.Value("rx"))
                    general.SubParameters.Add(New ReceiveSensitivityTableEntry(e.Key, e.Value))
                Next
                Capabilities.Add(general)
            End If
            If a.Value("tx") IsNot Nothing Then
                Dim band As New UHFBandCapabilities()
                For Each e In Table(a.Value("tx"))
                    band.SubParameters.Add(New TransmitPowerLevelTableEntry(e.Key, e.Value))
                Next
                Dim regulatory As New RegulatoryCapabilities()
                regulatory.SubParameters.Add(band)
                Capabilities.Add(regulatory)
            End If
            For Each c In a.Values("custom")
                Capabilities.Add(ParseCustom(c))
            Next
            Return True
        End Function

        ''' <summary>
        ''' The reader's configuration; for Identification, its Identification parameter.
        ''' </summary>
        Public Function GetReaderConfig(RequestedData As GetReaderConfigRequestedData, ByRef Config As List(Of Parameter), AntennaID As UInt16, GPIPortNum As UInt16, GPOPortNum As UInt16) As Boolean
            Config = Nothing
            Dim a As WireLine = Transact("GET_READER_CONFIG", String.Format("data={0} antenna={1} gpi={2} gpo={3}", RequestedData, AntennaID, GPIPortNum, GPOPortNum))
            If Not Succeeded(a) Then Return False
            Config = New List(Of Parameter)()
            If a.Value("idtype") IsNot Nothing Then
                Config.Add(New Identification(CType([Enum].Parse(GetType(IdentificationType), a.Value("idtype")), IdentificationType), HexToBytes(a.Value("id"))))
            End If
            Return True
        End Function

        ''' <summary>
        ''' Sends Msg; Response is the reader's answer (typed when a factory knows its name), or
        ''' ErrorResponse when the reader refused the message. False when no answer came.
        ''' </summary>
        Public Function SendMessage(Msg As Message, ByRef Response As Message, Optional ByRef ErrorResponse As ERROR_MESSAGE = Nothing) As Boolean
            Response = Nothing
            ErrorResponse = Nothing
            Dim a As WireLine = Transact(Msg.Name, Msg.Arguments())
            If a Is Nothing Then Return False
            Dim answer As Message = Message.Create(a.Name)
            answer.MessageID = a.Id
            answer.LLRPStatus = a.Status
            If TypeOf answer Is ERROR_MESSAGE Then
                ErrorResponse = DirectCast(answer, ERROR_MESSAGE)
                Return False
            End If
            Response = answer
            Return True
        End Function

        Private Shared Function Succeeded(Answer As WireLine) As Boolean
            Return Answer IsNot Nothing AndAlso Answer.Succeeded
        End Function

        ''' <summary>
        ''' Sends one request and waits for the answer with its ID; Nothing when the reader is gone
        ''' or silent for Timeout_ms.
        ''' </summary>
        Private Function Transact(Name As String, Arguments As String) As WireLine
            SyncLock mLock
                If mClient Is Nothing Then Return Nothing
                mNextId += 1UI
                Dim id As UInteger = mNextId
                Try
                    mWriter.WriteLine((id & " " & Name & " " & Arguments).TrimEnd())
                Catch ex As Exception
                    Disconnect()
                    Return Nothing
                End Try
                mPending(id) = Nothing
                Dim deadline As Integer = Environment.TickCount + Timeout_ms
                Do While mClient IsNot Nothing AndAlso mPending(id) Is Nothing AndAlso deadline - Environment.TickCount > 0
                    Monitor.Wait(mLock, deadline - Environment.TickCount)
                Loop
                Dim answer As WireLine = mPending(id)
                mPending.Remove(id)
                Return answer
            End SyncLock
        End Function

        Private Sub ReadLoop(State As Object)
            Dim client As TcpClient = DirectCast(State, TcpClient)
            Try
                Dim reader As New StreamReader(client.GetStream(), New UTF8Encoding(False))
                Do
                    Dim text As String = reader.ReadLine()
                    If text Is Nothing Then Exit Do
                    If text.Trim() <> "" Then Dispatch(text)
                Loop
            Catch ex As Exception
                ' The socket was closed or failed.
            End Try
            SyncLock mLock
                If mClient Is client Then
                    mClient = Nothing
                    mWriter = Nothing
                End If
                Monitor.PulseAll(mLock)
            End SyncLock
            client.Close()
        End Sub

        Private Sub Dispatch(Text As String)
            Dim l As WireLine
            Try
                l = New WireLine(Text)
            Catch ex As Exception
                Trace.WriteLine("LLRPComm: unreadable line from the reader: " & Text)
                Return
            End Try
            Select Case l.Name
                Case "RO_ACCESS_REPORT"
                    Dim report As New RO_ACCESS_REPORT()
                    For Each t In l.Values("tag")
                        report.TagReportData.Add(ParseTag(t))
                    Next
                    RaiseEvent OnRoAccessReportReceived(Me, report)
                Case "READER_EVENT_NOTIFICATION"
                    Dim data As New ReaderEventNotificationData()
                    For Each f In l.Fields
                        data.Events(f.Key) = f.Value
                    Next
                    If data.Events.ContainsKey("ConnectionAttempt") Then
                        SyncLock mLock
                            mConnectionAttempt = data.Events("ConnectionAttempt")
                            Monitor.PulseAll(mLock)
                        End SyncLock
                    End If
                    RaiseEvent OnReaderEventNotification(Me, data)
                Case "KEEPALIVE"
                    RaiseEvent OnKeepAlive(Me)
                Case Else
                    ' An answer: handed to the call waiting for its ID; one that gave up is dropped.
                    SyncLock mLock
                        If mPending.ContainsKey(l.Id) Then
                            mPending(l.Id) = l
                            Monitor.PulseAll(mLock)
                        End If
                    End SyncLock
            End Select
        End Sub

        Private Shared Function ParseTag(Text As String) As TagReportData
            Dim f() As String = Text.Split(","c)
            Dim trd As New TagReportData()
            trd.SubParameters.Add(New AntennaID(UShort.Parse(f(0))))
            trd.SubParameters.Add(New PeakRSSI(SByte.Parse(f(1))))
            trd.SubParameters.Add(New C1G2PC(Convert.ToUInt16(f(2), 16)))
            Dim epc() As UInt16 = HexToWords(f(3))
            trd.SubParameters.Add(If(epc.Length = 6, DirectCast(New EPC96(epc), Parameter), New EPCData(epc)))
            If f.Length > 4 Then trd.SubParameters.Add(ParseCustom(f(4)))
            Return trd
        End Function

        Private Shared Function ParseCustom(Text As String) As CustomParameter
            Dim p() As String = Text.Split(New Char() {"."c}, 3)
            Return CustomParameter.Create(UInteger.Parse(p(0)), UInteger.Parse(p(1)), If(p.Length > 2, p(2), ""))
        End Function

        ''' <summary>
        ''' "1:1000,2:1025": table indexes and their values.
        ''' </summary>
        Private Shared Function Table(Text As String) As IEnumerable(Of KeyValuePair(Of UInt16, Int16))
            Return If(Text, "").Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(e) e.Split(":"c)).Select(Function(p) New KeyValuePair(Of UInt16, Int16)(UShort.Parse(p(0)), Short.Parse(p(1))))
        End Function

        Private Shared Function HexToWords(Hex As String) As UInt16()
            Return Enumerable.Range(0, Hex.Length \ 4).Select(Function(i) Convert.ToUInt16(Hex.Substring(i * 4, 4), 16)).ToArray()
        End Function

        Private Shared Function HexToBytes(Hex As String) As Byte()
            Return Enumerable.Range(0, If(Hex, "").Length \ 2).Select(Function(i) Convert.ToByte(Hex.Substring(i * 2, 2), 16)).ToArray()
        End Function
    End Class

End Namespace
