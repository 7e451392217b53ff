' Keeps a station signed in to a Core WCF service from a background worker, and wraps the service
' calls that other code makes. ThreadMain loops until ShutdownEvent fires. On each pass it
' rebuilds the CoreClient when m_AuthEvent is set, retries AuthenticateStation at a pace set by
' the last error code, and while signed in pushes m_StnStatus on request or every
' POLLING_INTERVAL. The public query methods share the client under SyncLock m_CoreClient,
' re-authenticate once on NotAuthorized, and call Reset on any exception; Reset drops the client
' and sets m_AuthEvent so the worker replaces it. m_AuthRsp, guarded by m_AuthLock, decides
' IsConnected and supplies m_Token.
Imports System.ServiceModel
Imports System.Threading
Imports RenleTro.Logger
Imports RenleTro.Threading
Imports RenleTro.GS1.ONS.GCP

Public Class CoreClientControl : Inherits RenleTro.Threading.ThreadManager

    Private Const DEF_UPDATE_DELAY As Integer = 100
    ''' <summary>
    ''' Milliseconds the worker waits per pass once connected; a wait that ends with no event
    ''' signaled pushes the station status, making this the heartbeat period.
    ''' </summary>
    Private Const POLLING_INTERVAL As Integer = 15000
    ''' <summary>
    ''' Retry waits in milliseconds, chosen in ThreadMain from a failed sign-in's code: 5,000 for
    ''' DatabaseError and ServerFault, 60,000 for NotAuthorized, and 24 * 60 * 1000 = 1,440,000 (24
    ''' minutes) for InvalidActivationKey.
    ''' </summary>
    Private Const DEFAULT_RETRY_INTERVAL As Integer = 5 * 1000
    Private Const UNAUTHORIZED_RETRY_INTERVAL As Integer = 60 * 1000
    Private Const INVALID_AK_RETRY_INTERVAL As Integer = 24 * 60 * 1000

    ''' <summary>
    ''' Time swTimer must pass before the next sign-in attempt; InvalidStationNumber and unlisted
    ''' codes leave it unchanged.
    ''' </summary>
    Private m_RetryInterval As Integer
    Private m_EndPointName As String
    Private m_CoreClient As CoreClient
    ''' <summary>
    ''' Credential sent on every sign-in; Key holds EncodeString's output, so it is Base64 text or
    ''' Nothing if encoding failed.
    ''' </summary>
    Private m_AK As ActivationToken
    ''' <summary>
    ''' Latest sign-in reply; a failed call (exception) leaves the previous one in place. It stays
    ''' Nothing with the parameterless constructor until a reply is stored.
    ''' </summary>
    Private m_AuthRsp As CoreAuthResponse
    Private ReadOnly m_AuthLock As New Object
    Private m_Token As String
    Private m_ErrCode As ErrorCode
    Private m_ErrMsg As String
    ''' <summary>
    ''' Set only when ThreadMain starts, so UpTime counts from the worker's start, not from the
    ''' latest sign-in.
    ''' </summary>
    Private m_LastConnectTime As DateTime
    Private m_LastDisconnectTime As DateTime
    Private m_StnStatus As StationStatus
    ''' <summary>
    ''' m_AuthEvent asks the worker to rebuild the client and m_StateEvent asks it to push status;
    ''' both end the worker's wait early.
    ''' </summary>
    Private m_AuthEvent As ManualResetEvent
    Private m_StatusEvent As ManualResetEvent
    Private m_StateEvent As ManualResetEvent
    ''' <summary>
    ''' True after a successful sign-in; False when the client is rebuilt or a live connection is
    ''' found lost. Raised on the worker's thread.
    ''' </summary>
    Public Event ConnectionStatusChanged As ConnectionStatusChangedDelegate
    ''' <summary>
    ''' Raised by AuthenticateStation when the code changes, on whichever thread signed in, and by
    ''' ThreadMain after its own attempts whose code stayed the same.
    ''' </summary>
    Public Event AuthenticationChanged As AuthenticationChangedDelegate

    ''' <summary>
    ''' Returns the Base64 of the UTF-8 bytes: "AB" gives bytes 0x41 0x42 and then "QUI=". Any
    ''' failure, such as a Nothing argument, is logged and yields Nothing.
    ''' </summary>
    Private Function EncodeString(m As String) As String
        Dim bs() As Byte
        Dim rv As String
        rv = Nothing
        Try
            bs = System.Text.Encoding.UTF8.GetBytes(m)
            rv = Convert.ToBase64String(bs)
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.WARNING, "Failed to encode string '{0}' - '{1}'", m, ex.Message)
        End Try
        EncodeString = rv
    End Function

    ''' <summary>
    ''' Leaves the rebuild to the worker: m_AuthEvent makes its next pass Reset, report a
    ''' disconnect, and open a new client on m_EndPointName. SoftwareVersion is kept.
    ''' </summary>
    Public Sub Restart(EndPointName As String, SerialNumber As String)
        m_EndPointName = EndPointName
        m_AK.Key = EncodeString(SerialNumber)
        m_AuthEvent.Set()
    End Sub

    ''' <summary>
    ''' m_CoreClient stays Nothing here, so IsConnected is False until a client exists and has
    ''' signed in.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_AuthEvent = New ManualResetEvent(False)
        m_StatusEvent = New ManualResetEvent(False)
        m_StateEvent = New ManualResetEvent(False)
        m_StnStatus = New StationStatus()
        m_AK = New ActivationToken()
    End Sub

    ''' <summary>
    ''' Starts signed out with its client built, so the worker signs in on its first pass. (A rebuild
    ''' through m_AuthEvent would first report a disconnect, and frmMain answers that with a new
    ''' instance.)
    ''' </summary>
    Public Sub New(EndPointName As String, ActivationKey As String, SoftwareVersion As String)
        Me.New()
        m_AuthRsp = New CoreAuthResponse(ErrorCode.NotAuthorized, "Not Connected to Core")
        m_EndPointName = EndPointName
        m_AK = New ActivationToken With {.Key = EncodeString(ActivationKey), .SoftwareVersion = SoftwareVersion}
        m_CoreClient = New CoreClient(EndPointName)
    End Sub

    ''' <summary>
    ''' A client that is created but not yet Opened counts as disconnected.
    ''' </summary>
    Public ReadOnly Property IsConnected() As Boolean
        Get
            Return (Not m_CoreClient Is Nothing AndAlso m_CoreClient.State = CommunicationState.Opened AndAlso IsAuthenticated())
        End Get
    End Property

    Public ReadOnly Property UpTime() As TimeSpan
        Get
            Return DateTime.Now - m_LastConnectTime
        End Get
    End Property

    Public ReadOnly Property LastErrorCode() As ErrorCode
        Get
            Return m_ErrCode
        End Get
    End Property

    Public ReadOnly Property LastErrorMessage() As String
        Get
            Return m_ErrMsg
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Core Client"
        End Get
    End Property

    ''' <summary>
    ''' Returns True only when the reply has no error at all (IsError); the other query methods
    ''' accept codes below DatabaseError. If the service returns Nothing, the reply becomes
    ''' ContainerDoesNotExist, and an exception before any reply ends in ServerFault.
    ''' </summary>
    Public Function GetOrderInformation(OrderNumber As String, ByRef reply As CoreOrderResponse) As Boolean
        reply = Nothing
        Try
            If (IsConnected) Then
                SyncLock m_CoreClient
                    reply = m_CoreClient.GetOrderInformation(m_Token, OrderNumber)
                    If (reply Is Nothing) Then
                        reply = New CoreOrderResponse(ErrorCode.ContainerDoesNotExist, "Empty Reply From Core")
                    End If
                    ' Example: the token has expired, so the first call answers NotAuthorized;
                    ' AuthenticateStation stores a new m_Token and the second call uses it. If
                    ' sign-in fails, the NotAuthorized reply is returned.
                    If (reply.ErrCode = ErrorCode.NotAuthorized) Then
                        If (AuthenticateStation()) Then
                            reply = m_CoreClient.GetOrderInformation(m_Token, OrderNumber)
                        End If
                    End If
                End SyncLock
            Else
                reply = New CoreOrderResponse(ErrorCode.NotAuthorized, "Not Connected to Core")
            End If
        Catch ex As Exception
            ' After this, IsConnected is False, so calls get NotAuthorized until the worker signs
            ' in again.
            Reset()
        End Try
        If (reply Is Nothing) Then
            reply = New CoreOrderResponse(ErrorCode.ServerFault, "Empty Reply From Core")
        End If
        GetOrderInformation = (Not reply.IsError)
    End Function

    ''' <summary>
    ''' Same retry pattern, but returns True unless the code is DatabaseError or higher (IsTxError).
    ''' Lower error codes still return True with the code left in reply, so callers must check
    ''' reply.ErrCode.
    ''' </summary>
    Public Function LogOrderFulfillment(Order As GalaxyOrder, ByRef reply As CoreResponse) As Boolean
        reply = Nothing
        Try
            If (IsConnected) Then
                SyncLock m_CoreClient
                    reply = m_CoreClient.LogOrderFulfillment(m_Token, Order)
                    If (reply IsNot Nothing AndAlso reply.ErrCode = ErrorCode.NotAuthorized) Then
                        If (AuthenticateStation()) Then
                            reply = m_CoreClient.LogOrderFulfillment(m_Token, Order)
                        End If
                    End If
                End SyncLock
            Else
                reply = New CoreResponse(ErrorCode.NotAuthorized, "Not Connected to Core")
            End If
        Catch ex As Exception
            Reset()
        End Try
        If (reply Is Nothing) Then
            reply = New CoreResponse(ErrorCode.ServerFault, "Empty Reply From Core")
        End If
        LogOrderFulfillment = (Not reply.IsTxError)
    End Function

    Public Function GetTagInfoByTID(TagTID As String, ByRef reply As TagInfoResponse) As Boolean
        reply = Nothing
        Try
            If (IsConnected) Then
                SyncLock m_CoreClient
                    reply = m_CoreClient.GetTagInfo(m_Token, TagTID)
                    If (reply IsNot Nothing AndAlso reply.ErrCode = ErrorCode.NotAuthorized) Then
                        If (AuthenticateStation()) Then
                            reply = m_CoreClient.GetTagInfo(m_Token, TagTID)
                        End If
                    End If
                End SyncLock
            Else
                reply = New TagInfoResponse(ErrorCode.NotAuthorized, "Not Connected to Core")
            End If
        Catch ex As Exception
            Reset()
        End Try
        If (reply Is Nothing) Then
            reply = New TagInfoResponse(ErrorCode.ServerFault, "Empty Reply From Core")
        End If
        GetTagInfoByTID = (Not reply.IsTxError)
    End Function

    Public Function Order_Exists(ContainerId As Decimal, ByRef reply As OrderExistsResponse) As Boolean
        reply = Nothing
        Try
            If (IsConnected) Then
                SyncLock m_CoreClient
                    reply = m_CoreClient.OrderExists(m_Token, ContainerId)
                    If (reply IsNot Nothing AndAlso reply.ErrCode = ErrorCode.NotAuthorized) Then
                        If (AuthenticateStation()) Then
                            reply = m_CoreClient.OrderExists(m_Token, ContainerId)
                        End If
                    End If
                End SyncLock
            Else
                reply = New OrderExistsResponse(ErrorCode.NotAuthorized, "Not Connected to Core")
            End If
        Catch ex As Exception
            Reset()
        End Try
        If (reply Is Nothing) Then
            reply = New OrderExistsResponse(ErrorCode.ServerFault, "Empty Reply From Core")
        End If
        Order_Exists = (Not reply.IsTxError)
    End Function

    Public Function Order_Deleted(ContainerId As Decimal, ByRef reply As OrderDeletedResponse) As Boolean
        reply = Nothing
        Try
            If (IsConnected) Then
                SyncLock m_CoreClient
                    reply = m_CoreClient.OrderDeleted(m_Token, ContainerId)
                    If (reply IsNot Nothing AndAlso reply.ErrCode = ErrorCode.NotAuthorized) Then
                        If (AuthenticateStation()) Then
                            reply = m_CoreClient.OrderDeleted(m_Token, ContainerId)
                        End If
                    End If
                End SyncLock
            Else
                reply = New OrderDeletedResponse(ErrorCode.NotAuthorized, "Not Connected to Core")
            End If
        Catch ex As Exception
            Reset()
        End Try
        If (reply Is Nothing) Then
            reply = New OrderDeletedResponse(ErrorCode.ServerFault, "Empty Reply From Core")
        End If
        Order_Deleted = (Not reply.IsTxError)
    End Function

    ''' <summary>
    ''' Writes both flags without a lock and only signals the worker, which pushes them while
    ''' connected.
    ''' </summary>
    Public Sub SetStationStatus(IsEnabled As Boolean, IsRunning As Boolean)
        m_StnStatus.IsEnabled = IsEnabled
        m_StnStatus.IsRunning = IsRunning
        m_StateEvent.Set()
    End Sub

    Protected Overrides Sub ThreadMain()
        Dim Events() As System.Threading.WaitHandle
        Dim WaitShut As Boolean
        Dim WaitAuth As Boolean
        Dim SendResult As Boolean
        Dim dueTime As Integer
        Dim swTimer As Stopwatch
        If (AppLogger.LogEvent(LogEvents.STATE_CHANGE)) Then
            m_LastConnectTime = DateTime.Now
            m_LastDisconnectTime = DateTime.Now.Subtract(New TimeSpan(0, 0, 10))
            Events = {m_StateEvent, m_StatusEvent, m_AuthEvent, ShutdownEvent}
            WaitShut = False
            WaitAuth = False
            ' Once the connected branch sets POLLING_INTERVAL, dueTime stays at 15,000 ms for the
            ' rest of the thread, including disconnected passes.
            dueTime = DEFAULT_RETRY_INTERVAL
            swTimer = New Stopwatch
            ' 1 ms lets the first sign-in run on the first pass, since the 10 ms shutdown wait
            ' already exceeds it.
            m_RetryInterval = 1
            swTimer.Start()
            Do
                Try
                    If (ShutdownEvent.WaitOne(10, False)) Then
                        WaitShut = True
                    Else
                        If (m_AuthEvent.WaitOne(0, False)) Then
                            ' Reset sets m_AuthEvent itself, so the clear must come after it;
                            ' clearing first would rebuild the client on every pass.
                            Reset()
                            m_AuthEvent.Reset()
                            RaiseEvent ConnectionStatusChanged(Me, False)
                            m_CoreClient = New CoreClient(m_EndPointName)
                            swTimer = Stopwatch.StartNew()
                        End If

                        If (Not IsConnected) Then
                            ' WaitAuth is True only after a successful sign-in, so a lost
                            ' connection is reported once and restarts the retry wait.
                            If (WaitAuth) Then
                                swTimer = Stopwatch.StartNew()
                                RaiseEvent ConnectionStatusChanged(Me, False)
                                WaitAuth = False
                            End If
                            ' Stopwatch.Reset stops and zeroes the timer; every outcome below
                            ' restarts it except success.
                            If (swTimer.ElapsedMilliseconds > m_RetryInterval) Then
                                swTimer.Reset()
                                ' Captured before the attempt so the check below can tell whether
                                ' AuthenticateStation already raised AuthenticationChanged.
                                Dim PrevErrCode As ErrorCode = If(m_AuthRsp Is Nothing, ErrorCode.NoResponse, m_AuthRsp.ErrCode)
                                SyncLock m_CoreClient
                                    AuthenticateStation()
                                End SyncLock
                                ' m_AuthRsp is Nothing only if no reply was ever stored or the
                                ' service returned Nothing; the interval stays as it was.
                                If (m_AuthRsp Is Nothing) Then
                                    swTimer = Stopwatch.StartNew()
                                Else
                                    ' A changed code was already reported by AuthenticateStation.
                                    If (m_AuthRsp.ErrCode = PrevErrCode) Then RaiseEvent AuthenticationChanged(Me, m_AuthRsp)
                                    If (m_AuthRsp.IsError) Then
                                        ' Example: after NotAuthorized, m_RetryInterval becomes
                                        ' 60,000, and passes that wake every dueTime ms skip the
                                        ' attempt until swTimer passes 60,000.
                                        Select Case m_AuthRsp.ErrCode
                                            Case ErrorCode.NotAuthorized
                                                m_RetryInterval = UNAUTHORIZED_RETRY_INTERVAL
                                            Case ErrorCode.InvalidActivationKey
                                                m_RetryInterval = INVALID_AK_RETRY_INTERVAL
                                            Case ErrorCode.DatabaseError
                                                m_RetryInterval = DEFAULT_RETRY_INTERVAL
                                            Case ErrorCode.ServerFault
                                                m_RetryInterval = DEFAULT_RETRY_INTERVAL
                                            Case ErrorCode.InvalidStationNumber
                                        End Select
                                        swTimer = Stopwatch.StartNew()
                                    Else
                                        ' Setting m_StateEvent makes the next pass push
                                        ' m_StnStatus at once.
                                        WaitAuth = True
                                        m_StateEvent.Set()
                                        RaiseEvent ConnectionStatusChanged(Me, True)
                                    End If
                                End If
                            End If
                        Else
                            ' Cleared before pushing, so a SetStationStatus call made during the
                            ' push signals another one.
                            If (m_StateEvent.WaitOne(0, False)) Then
                                m_StateEvent.Reset()
                                UpdateStationStatus()
                            End If
                            dueTime = POLLING_INTERVAL
                        End If

                        ' Only a full quiet wait triggers the periodic status push; a signaled
                        ' event just starts the next pass.
                        SendResult = (WaitHandle.WaitAny(Events, dueTime, False) = WaitHandle.WaitTimeout)
                        If (SendResult AndAlso IsConnected) Then
                            UpdateStationStatus()
                        End If
                    End If
                Catch ex As Exception
                    AppLogger.LogMsg(LogLevel.ERR, "Exception caught in CoreClientThread.ThreadMain - '{0}'", ex)
                End Try
            Loop Until WaitShut
            Reset()
        End If
    End Sub

    ''' <summary>
    ''' Holding m_AuthLock makes this wait while AuthenticateStation replaces the reply.
    ''' </summary>
    Private Function IsAuthenticated() As Boolean
        SyncLock m_AuthLock
            IsAuthenticated = (Not m_AuthRsp Is Nothing AndAlso (Not m_AuthRsp.IsError))
        End SyncLock
    End Function

    Private Sub CopyErrorInfo(m As CoreMessage)
        m_ErrCode = m.ErrCode
        m_ErrMsg = m.ErrMsg
    End Sub

    ''' <summary>
    ''' Logs off only while authenticated, since m_Token is valid only then. A faulted WCF
    ''' channel throws on Close, so it is aborted instead, and any other failure also ends in
    ''' Abort. The client reference is cleared in every case, and m_AuthEvent is set so the worker
    ''' thread builds a new one.
    ''' </summary>
    Private Sub Reset()
        Try
            If (Not m_CoreClient Is Nothing) Then
                If (m_CoreClient.State <> CommunicationState.Faulted) Then
                    If (IsConnected()) Then
                        m_CoreClient.StationLogOff(m_Token)
                    End If
                    m_CoreClient.Close()
                Else
                    m_CoreClient.Abort()
                End If
            End If
        Catch ex As Exception
            m_CoreClient.Abort()
        Finally
            m_CoreClient = Nothing
        End Try
        m_Token = Nothing
        m_AuthEvent.Set()
    End Sub

    ''' <summary>
    ''' Returns True when the service accepts m_AK. A reply replaces m_AuthRsp, m_Token and the
    ''' error info. An exception records NoResponse and the exception text, keeps the old m_AuthRsp,
    ''' and sets m_AuthEvent for a rebuild. Every caller except UpdateStationStatus holds SyncLock
    ''' m_CoreClient.
    ''' </summary>
    Private Function AuthenticateStation() As Boolean
        Dim rv As Boolean = False
        Try
            ' NoResponse stands for the reply not yet stored, as for one that never came.
            Dim ec As ErrorCode = If(m_AuthRsp Is Nothing, ErrorCode.NoResponse, m_AuthRsp.ErrCode)
            SyncLock m_AuthLock
                m_AuthRsp = m_CoreClient.AuthenticateStation(m_AK)
                rv = (Not m_AuthRsp.IsError)
                ' Taken whatever the code; an error reply makes IsConnected False, so the token
                ' goes unused.
                m_Token = m_AuthRsp.AuthToken
                If (ec <> m_AuthRsp.ErrCode) Then
                    RaiseEvent AuthenticationChanged(Me, m_AuthRsp)
                End If
                CopyErrorInfo(m_AuthRsp)
            End SyncLock
        Catch ex As Exception
            m_ErrCode = ErrorCode.NoResponse
            m_ErrMsg = ex.Message
            m_AuthEvent.Set()
        End Try
        AuthenticateStation = rv
    End Function

    ''' <summary>
    ''' The AndAlso chain sends status once. It sends again only if that send answered NotAuthorized
    ''' and sign-in then succeeded, and the second reply is ignored. Any exception, including a
    ''' Nothing reply, sets m_AuthEvent.
    ''' </summary>
    Private Sub UpdateStationStatus()
        Try
            If ((IsAuthenticated()) AndAlso m_CoreClient.SetStationStatus(m_Token, m_StnStatus).ErrCode = ErrorCode.NotAuthorized AndAlso AuthenticateStation()) Then
                m_CoreClient.SetStationStatus(m_Token, m_StnStatus)
            End If
        Catch ex As Exception
            m_AuthEvent.Set()
        End Try
    End Sub

    Public Delegate Sub AuthenticationChangedDelegate(sender As Object, AuthRsp As CoreAuthResponse)
    Public Delegate Sub ConnectionStatusChangedDelegate(sender As Object, IsConnected As Boolean)

End Class
