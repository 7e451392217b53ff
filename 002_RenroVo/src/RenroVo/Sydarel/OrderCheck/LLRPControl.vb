' Drives a networked RFID reader over LLRP from one worker thread that the ThreadManager base
' class runs. Public methods never talk to the reader: they queue CtrlEvent commands or edit
' shared settings (antenna table, RFIDMode, seen-TID list), and ThreadMain connects, initializes
' the device, runs the queued commands and turns tag report batches pushed by the LLRPComm
' callback into TagActivity lists raised through TagsObserved. A small state machine tracks
' progress, and entering Faulted drops the connection so the loop reconnects and, if reading was
' wanted, queues EnableRead again.
Imports RenleTro
Imports RenleTro.RFID.EPCglobal.LLRP
Imports RenleTro.RFID.EPCglobal.TDS

Namespace RenroVo.Sydarel.OrderCheck

''' <summary>
''' Public members are called from other threads and only queue work or edit shared fields; all
''' reader traffic happens in ThreadMain and the methods it calls, so the LLRPComm object is used
''' from one thread apart from its report callback.
''' </summary>
Public Class LLRPControl
    Inherits RenleTro.Threading.ThreadManager

    ''' <summary>
    ''' Initializing is set at the start of each connect attempt, Idle and Running once the device
    ''' is initialized, Faulted after any failed step, and Stopped once the worker loop has exited.
    ''' </summary>
    Public Enum CtrlState
        Initializing = 0
        Idle
        Running
        Stopped
        Faulted
    End Enum
    ''' <summary>
    ''' Commands carried by CtrlEvent through mCommandQueue; ProcessCommand has no case for
    ''' GetReaderStatus, so such an event is dequeued and dropped.
    ''' </summary>
    Public Enum CtrlEventId
        ChangeConfigSettings = 0
        EnableRead
        DisableRead
        ReaderFault
        GetReaderStatus
    End Enum
    ''' <summary>
    ''' Chooses how EnableRead treats mInventorySeenList: None switches duplicate filtering off,
    ''' ClearFilter starts a fresh empty list, FilterNoClear keeps the current list or creates one
    ''' if filtering was off.
    ''' </summary>
    Public Enum InventoryFilterType
        None = 0
        ClearFilter
        FilterNoClear
    End Enum
    ''' <summary>
    ''' One queued command; Data is optional and, for EnableRead, holds an InventoryFilterType.
    ''' </summary>
    Public Class CtrlEvent
        Public EventId As CtrlEventId
        Public Data As Object

        Public Sub New(ByVal EventId As CtrlEventId)
            Me.New(EventId, Nothing)
        End Sub
        Public Sub New(ByVal EventId As CtrlEventId, ByVal Data As Object)
            Me.EventId = EventId
            Me.Data = Data
        End Sub
        ''' <summary>
        ''' Gives the id alone or the id plus the data, for example "EnableRead: ClearFilter".
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim s As String = EventId.ToString()
            If (Data IsNot Nothing) Then
                s = s & ": " & Data.ToString()
            End If
            Return s
        End Function
    End Class
    Partial Public Class AntennaControl
        ''' <summary>
        ''' Enabled decides whether BuildROSpec includes the antenna; Active only gates EnqueueTag,
        ''' and SetAntennaConfiguration creates new entries with Active set to False.
        ''' </summary>
        Public Enabled As Boolean
        Public Active As Boolean
        Public TxPower_dBm As Double
        Public RxSensitivity_dBm As Integer
        ''' <summary>
        ''' Bounded at 100 entries by the constructor below.
        ''' </summary>
        Public TagQueue As RenleTro.Utility.BlockingQueue(Of TagActivity)
        Public Sub New(ByVal Enabled As Boolean, ByVal Active As Boolean, ByVal TxPower_dBm As Double, ByVal RxSens_dBm As Integer)
            Me.Enabled = Enabled
            Me.Active = Active
            Me.TxPower_dBm = TxPower_dBm
            Me.RxSensitivity_dBm = RxSens_dBm
            TagQueue = New RenleTro.Utility.BlockingQueue(Of TagActivity)(100)
        End Sub
        Public Function Clone() As AntennaControl
            Return New AntennaControl(Me)
        End Function
        ''' <summary>
        ''' Drops the tag with a debug log rather than blocking when the antenna is inactive or its
        ''' queue is full; the enqueue itself is given a 100 ms timeout.
        ''' </summary>
        Public Sub EnqueueTag(ByVal TagAct As TagActivity)
            If (Active) Then
                If (Not TagQueue.IsFull) Then
                    TagQueue.Enqueue(TagAct, 100)
                Else
                    RenleTro.Logger.AppLogger.LogMsg(RenleTro.Logger.LogLevel.Debug, "LLRPControl:EnqueueTag queue full on ant {0}: {1}", TagAct.Antenna, TagAct.ToString())
                End If
            Else
                RenleTro.Logger.AppLogger.LogMsg(RenleTro.Logger.LogLevel.Debug, "LLRPControl:EnqueueTag ant not marked active: {0}", TagAct.ToString())
            End If
        End Sub
        Public Sub ClearTagQueue()
            TagQueue.Clear()
        End Sub
    End Class
    ''' <summary>
    ''' One tag sighting handed to TagsObserved subscribers: decoded EPC, the reporting antenna,
    ''' peak RSSI, and optionally the serialized TID words and user memory.
    ''' </summary>
    Public Class TagActivity
        Public EPCTag As RenleTro.RFID.EPCglobal.TDS.EPCEncoding
        Public Antenna As Integer
        Public RSSI As SByte
        ''' <summary>
        ''' Holds a private copy made by the constructor, so later changes to the list passed in do
        ''' not reach this object.
        ''' </summary>
        Public SerializedTID As List(Of UInt16)
        Public UserMem As UserEncoding
        Public Sub New(ByVal Tag As EPCMemory, ByVal Ant As Integer, ByVal RSSI As SByte)
            Me.New(Tag, Ant, RSSI, Nothing, Nothing)
        End Sub
        Public Sub New(ByVal Tag As EPCMemory, ByVal Ant As Integer, ByVal RSSI As SByte, ByVal SerializedTID As List(Of UInt16))
            Me.New(Tag, Ant, RSSI, SerializedTID, Nothing)
        End Sub
        ''' <summary>
        ''' The EPC and user memory are decoded through their factories once here, so consumers read
        ''' decoded values instead of raw memory.
        ''' </summary>
        Public Sub New(ByVal Tag As EPCMemory, ByVal Ant As Integer, ByVal RSSI As SByte, ByVal SerializedTID As List(Of UInt16), ByVal UserMem As UserMemory)
            Me.EPCTag = EPCEncodingFactory.Create(Tag)
            Me.Antenna = Ant
            Me.RSSI = RSSI

            ' Nothing stays Nothing, which SerializedTIDString and ToString treat as "no TID".
            If (SerializedTID IsNot Nothing) Then
                Me.SerializedTID = New List(Of UInt16)()
                Me.SerializedTID.AddRange(SerializedTID)
            End If
            If (UserMem IsNot Nothing) Then
                Me.UserMem = UserEncodingFactory.Create(UserMem)
            End If

        End Sub
        ''' <summary>
        ''' Packs the TID words into a byte array through ByteWriter, in whatever byte order
        ''' ByteWriter uses.
        ''' </summary>
        Public Function SerializedTIDAsBytes() As Byte()
            Dim bw As New RenleTro.Utility.ByteWriter()
            bw.Write(SerializedTID)
            Return bw.Data
        End Function
        ''' <summary>
        ''' Joins the TID words with no separator or prefix; HandleTagReport uses this string as the
        ''' duplicate-filter key, so two sightings of one tag give the same key.
        ''' </summary>
        Public ReadOnly Property SerializedTIDString As String
            Get
                If (SerializedTID Is Nothing OrElse SerializedTID.Count = 0) Then
                    Return Nothing
                End If
                Return RenleTro.Utility.ArrayEx.AsString(SerializedTID.ToArray(), "", "")
            End Get
        End Property
        ''' <summary>
        ''' Produces "&lt;EPC&gt; (&lt;antenna&gt; @ &lt;rssi&gt; dBm)", for example antenna 2 and
        ''' RSSI -55 give "... (2 @ -55 dBm)", then appends the TID and user memory when present.
        ''' Any exception while formatting yields "(empty)" instead of propagating.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim s As String = ""
            Try
                If (EPCTag IsNot Nothing) Then
                    s = String.Format("{0} ({1} @ {2} dBm)", EPCTag.ToString(), Antenna.ToString(), RSSI.ToString())
                    If (SerializedTID IsNot Nothing) Then
                        s = s & " {" & SerializedTIDString & "}"
                    End If
                    If (UserMem IsNot Nothing) Then
                        s = s & " [" & UserMem.GetHexString() & "}"
                    End If
                Else
                    s = "(empty)"
                End If
            Catch
                s = "(empty)"
            End Try
            Return s
        End Function
    End Class
    ''' <summary>
    ''' Raised with True after InitDevice succeeds and with False from every OnDisconnect call, so
    ''' subscribers can see False more than once for one drop.
    ''' </summary>
    Public Delegate Sub ConnectionStatusChangedDelegate(ByVal IsConnected As Boolean)
    Public Event ConnectionStatusChanged As ConnectionStatusChangedDelegate
    ''' <summary>
    ''' Raised from HandleProductTags with each non-empty batch of new sightings, on the worker
    ''' thread.
    ''' </summary>
    Public Delegate Sub TagsObservedDelegate(ByVal sender As Object, ByVal TagList As List(Of TagActivity))
    Public Event TagsObserved As TagsObservedDelegate
    ''' <summary>
    ''' A read request whose completion is signalled through a ManualResetEvent; once SetComplete
    ''' runs, the event stays set and releases every current and later waiter.
    ''' </summary>
    Protected Class ReadTagRequest
        Public AntennaId As Integer
        Public TagDataList As List(Of EPCMemory)
        ''' <summary>
        ''' The initializer is overwritten by the only constructor, so the value passed there is the
        ''' one that counts.
        ''' </summary>
        Public DurationTime_ms As UInteger = 1000
        Protected mReadCompleteEvent As System.Threading.ManualResetEvent
        Public Sub New(ByVal DurationTime_ms As UInteger)
            Me.DurationTime_ms = DurationTime_ms
            TagDataList = New List(Of EPCMemory)
            mReadCompleteEvent = New System.Threading.ManualResetEvent(False)
        End Sub
        ''' <summary>
        ''' Polls the event with a zero timeout, so it never blocks.
        ''' </summary>
        Public ReadOnly Property IsComplete As Boolean
            Get
                Return mReadCompleteEvent.WaitOne(0)
            End Get
        End Property
        Public ReadOnly Property WaitHandle As System.Threading.WaitHandle
            Get
                Return mReadCompleteEvent
            End Get
        End Property
        ''' <summary>
        ''' Returns False if the timeout elapses before SetComplete; a negative timeout follows
        ''' WaitOne's rule of waiting without limit.
        ''' </summary>
        Public Function WaitForComplete(ByVal Timeout_ms As Integer) As Boolean
            Return mReadCompleteEvent.WaitOne(Timeout_ms)
        End Function
        Public Sub SetComplete()
            mReadCompleteEvent.Set()
        End Sub
    End Class
    ''' <summary>
    ''' Filled while the device is initialized; SerialNumber reads DetailedVersion from here.
    ''' </summary>
    Public Class ReaderCapabilities
        Public MaxSupportedAntennas As Integer
        Public DeviceManufacturer As UInteger
        Public ModelName As UInteger
        Public FirmwareVersion As String
        Public DetailedVersion As RFID.Impinj.LLRP.ImpinjDetailedVersion
    End Class
    ''' <summary>
    ''' Serializable so a reader setup can be stored and restored; the copy constructor lets
    ''' GetRFIDConfig hand out an independent copy.
    ''' </summary>
    <Serializable()>
    Public Class RFIDMode
        ''' <summary>
        ''' Each value is mapped in BuildROSpec to a vendor inventory search type; any other value
        ''' falls back to reader-selected.
        ''' </summary>
        Public Enum RFIDSearchMode
            Reader_Selected = 0
            Single_Target
            Dual_Target
            Single_Target_With_Suppression
        End Enum
        ''' <summary>
        ''' Passed as the mode argument of C1G2RFControl in BuildROSpec; values from 1000 up sit in
        ''' the range the existing comments mark as LLRP reserved.
        ''' </summary>
        Public Enum RFIDModeIdentifier
            MaxThroughput = 0
            HybridMode = 1
            DenseReader_M4 = 2
            DenseReader_M8 = 3
            MaxMiller = 4

            'From OctaneSDKDotNet.Readerconfig; LLRP reserved
            AutoSet = 1000
            'From OctaneSDKDotNet.Readerconfig; LLRP reserved
            AutoSet_Static = 1002
            'From OctaneSDKDotNet.Readerconfig; LLRP reserved
            AutoSet_Static_Fast = 1003
            'From OctaneSDKDotNet.Readerconfig; LLRP reserved
            AutoSet_Static_DRM = 1004
        End Enum
        Public Enum RFIDSession
            Session0 = 0 'best for reading tags in motion
            Session1
            Session2
            Session3 'best for reading tags at rest
        End Enum

        ''' <summary>
        ''' Defaults apply when the parameterless constructor is used, which is how LLRPControl
        ''' creates mConfig.
        ''' </summary>
        Public ReaderMode As RFIDModeIdentifier = RFIDModeIdentifier.AutoSet
        Public SearchMode As RFIDSearchMode = RFIDSearchMode.Single_Target
        Public Session As RFIDSession = RFIDSession.Session0

        Public Sub New()
        End Sub
        Public Sub New(ByVal ReaderMode As RFIDModeIdentifier, ByVal SearchMode As RFIDSearchMode, ByVal Session As RFIDSession)
            Me.ReaderMode = ReaderMode
            Me.SearchMode = SearchMode
            Me.Session = Session
        End Sub
        Public Sub New(ByVal NewValue As RFIDMode)
            ReaderMode = NewValue.ReaderMode
            SearchMode = NewValue.SearchMode
            Session = NewValue.Session
        End Sub
        ''' <summary>
        ''' Used for logging, for example "ReaderMode=AutoSet, SearchMode=Single_Target,
        ''' Session=Session0".
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format("ReaderMode={0}, SearchMode={1}, Session={2}", ReaderMode.ToString(), SearchMode.ToString(), Session.ToString())
        End Function
    End Class

    ''' <summary>
    ''' Raised by ChangeState only when the state really changes, with the new state.
    ''' </summary>
    Public Delegate Sub StatusChangeDelegate(ByVal sender As Object, ByVal Status As CtrlState)
    Public Event StatusChange As StatusChangeDelegate
    ''' <summary>
    ''' Id of the single ROSpec this class adds; HandleEnableRead and HandleChangeAntennaSettings
    ''' enable the spec by reading it back from mROSpec.
    ''' </summary>
    Protected Const ROSPEC_ID As UInteger = 14220
    Protected Const MIN_WAKEUP_INTERVAL_MS As Integer = 10000
    Protected Const MAX_WAKEUP_INTERVAL_MS As Integer = 60000
    Protected Const DEFAULT_WAKEUP_INTERVAL_MS As Integer = 60000
    ''' <summary>
    ''' Timeout for WaitAny in ThreadMain; a quiet period of this length triggers the connection
    ''' probe.
    ''' </summary>
    Protected mWakeupInterval As Integer
    Protected mWasConnected As Boolean
    ''' <summary>
    ''' Upper limit on mNumAntennas whatever the reader reports.
    ''' </summary>
    Protected Const MAX_ANTENNAS As Integer = 8
    ''' <summary>
    ''' Set to Nothing by OnDisconnect and recreated by ConnectEthernet, so IsConnected and every
    ''' reader call depend on it being present.
    ''' </summary>
    Protected mLLRPComm As RFID.EPCglobal.LLRP.LLRPComm
    Protected mIPAddress As String
    Protected mPortName As String
    Protected mBaudRate As Integer
    Protected mRdrCap As ReaderCapabilities
    Protected mId As String
    Protected mMfrNameCode As UInt32
    Protected mModelNameCode As UInt32
    Protected mFirmwareVersion As String
    Protected mNumAntennas As Integer
    Protected mTxPowerList As RFID.EPCglobal.LLRP.TransmitPowerTable
    Protected mRxSensitivityList As RFID.EPCglobal.LLRP.ReceiveSensitivityTable
    Protected mROSpec As RFID.EPCglobal.LLRP.ROSpec
    ''' <summary>
    ''' Commands from caller threads to the worker; capacity 100.
    ''' </summary>
    Protected mCommandQueue As RenleTro.Utility.BlockingQueue(Of CtrlEvent)
    ''' <summary>
    ''' Tag report batches from the LLRPComm callback to the worker; capacity 1000 batches.
    ''' </summary>
    Protected mTagEventQueue As RenleTro.Utility.BlockingQueue(Of List(Of RFID.EPCglobal.LLRP.TagReportData))
    Protected mPrevState As CtrlState
    Protected mCurState As CtrlState
    Protected mTxPower_dBm As Double
    Protected mRxSensitivity_dBm As Integer
    ''' <summary>
    ''' Keyed by antenna id, so BuildROSpec walks antennas in ascending id order; every write and
    ''' the ROSpec build take this object's lock.
    ''' </summary>
    Protected mAntennaConfig As SortedList(Of Integer, AntennaControl)
    ''' <summary>
    ''' Mutated in place by SetRFIDConfig and read by BuildROSpec when the next ROSpec is built.
    ''' </summary>
    Protected mConfig As RFIDMode
    ''' <summary>
    ''' Nothing means duplicate filtering is off; otherwise it holds the TID strings already
    ''' reported and grows by one for each new tag until it is replaced.
    ''' </summary>
    Protected mInventorySeenList As List(Of String)

    ''' <summary>
    ''' Signalled by HandleDisableRead and HandleCancelReadTagRequest and awaited by
    ''' DisableReadWithWait.
    ''' </summary>
    Protected mReadDisabled As System.Threading.AutoResetEvent
    ''' <summary>
    ''' The reading state the caller asked for; it survives reconnects and decides whether a fault
    ''' queues EnableRead and whether a reconnect lands in Running or Idle.
    ''' </summary>
    Protected mReadEnabled As Boolean
    ''' <summary>
    ''' Used as the enqueue timeout for tag report batches.
    ''' </summary>
    Protected Const ThreadSleep As Integer = 250
    ''' <summary>
    ''' Only prepares queues, tables and events; no connection is attempted here, because the worker
    ''' loop connects on its first pass.
    ''' </summary>
    Public Sub New(ByVal IPAddress As String)
        mIPAddress = IPAddress
        mCommandQueue = New RenleTro.Utility.BlockingQueue(Of CtrlEvent)(100)
        mTagEventQueue = New RenleTro.Utility.BlockingQueue(Of List(Of RFID.EPCglobal.LLRP.TagReportData))(1000)
        mTxPowerList = New RFID.EPCglobal.LLRP.TransmitPowerTable()
        mRxSensitivityList = New RFID.EPCglobal.LLRP.ReceiveSensitivityTable()
        mAntennaConfig = New SortedList(Of Integer, AntennaControl)()
        mConfig = New RFIDMode()
        mRdrCap = New ReaderCapabilities()
        mReadDisabled = New System.Threading.AutoResetEvent(False)
        mWakeupInterval = DEFAULT_WAKEUP_INTERVAL_MS
        mCurState = CtrlState.Initializing
        mPrevState = CtrlState.Initializing
    End Sub

    Public Property IPAddress As String
        Get
            Return mIPAddress
        End Get
        Set(ByVal value As String)
            mIPAddress = value
        End Set
    End Property
    ''' <summary>
    ''' False whenever the connection object has been dropped, which sends ThreadMain into
    ''' TryConnection.
    ''' </summary>
    Public ReadOnly Property IsConnected As Boolean
        Get
            Return ((mLLRPComm IsNot Nothing) AndAlso (mLLRPComm.IsConnected))
        End Get
    End Property
    Public ReadOnly Property Id As String
        Get
            Return mId
        End Get
    End Property
    ''' <summary>
    ''' Maps the manufacturer code read from the reader's capabilities to a name; 0 (nothing read
    ''' yet) gives an empty string and an unlisted code comes back as its decimal digits, for
    ''' example 12345 gives "12345".
    ''' </summary>
    Public ReadOnly Property MfrName As String
        Get
            Select Case mMfrNameCode
                Case 0
                    Return ""

                Case 25882 'ImpinjSIH
                    Return "Impinj"

                Case 161 'ImpinjMonza
                    Return "Impinj"

                Case Else
                    Return mMfrNameCode.ToString()

            End Select
        End Get
    End Property
    ''' <summary>
    ''' Same scheme as MfrName for the model code: 0 gives an empty string, listed codes give a
    ''' model name, anything else its decimal digits.
    ''' </summary>
    Public ReadOnly Property ModelName As String
        Get
            Select Case mModelNameCode
                Case 0
                    Return ""

                Case 1000000
                    Return "Speedway R420"

                Case 1005000
                    Return "Speedway R220"

                Case 2001001
                    Return "xArray"

                Case 2001002
                    Return "xPortal"

                Case 2001003
                    Return "Speedway Revolution"

                Case Else
                    Return mModelNameCode.ToString()

            End Select
        End Get
    End Property
    Public ReadOnly Property FirmwareVersion As String
        Get
            If Not (String.IsNullOrEmpty(mFirmwareVersion)) Then
                Return mFirmwareVersion
            End If
            Return ""
        End Get
    End Property
    Public ReadOnly Property NumAntennas As Integer
        Get
            Return mNumAntennas
        End Get
    End Property
    Public Overrides ReadOnly Property Name As String
        Get
            Return "Impinj_Reader"
        End Get
    End Property
    Public ReadOnly Property IsIdle As Boolean
        Get
            Return (mCurState = CtrlState.Idle)
        End Get
    End Property
    ''' <summary>
    ''' Empty until GetReaderCapabilities has stored the detailed version parameter.
    ''' </summary>
    Public ReadOnly Property SerialNumber As String
        Get
            If (mRdrCap Is Nothing OrElse mRdrCap.DetailedVersion Is Nothing) Then
                Return ""
            End If
            Return mRdrCap.DetailedVersion.SerialNumber
        End Get
    End Property
    ''' <summary>
    ''' Joins the serial number and the identification string from GetReaderIdentification with a
    ''' dot.
    ''' </summary>
    Public ReadOnly Property ActivationKey As String
        Get
            Return SerialNumber & "." & Id
        End Get
    End Property
    ''' <summary>
    ''' Queues a rebuild of the ROSpec from the current antenna table and mConfig; calls to
    ''' SetAntennaConfiguration take effect on the reader only after this or an EnableRead.
    ''' </summary>
    Public Sub ChangeAntennaConfig()
        mCommandQueue.Enqueue(New CtrlEvent(CtrlEventId.ChangeConfigSettings))
    End Sub

    Public Sub ClearAntennaConfiguration()
        ' The worker thread reads the table while it builds the ROSpec, so changes take its lock.
        SyncLock mAntennaConfig
            mAntennaConfig.Clear()
        End SyncLock
    End Sub
    ''' <summary>
    ''' Valid ids run from 1 to mNumAntennas, so before InitDevice has read capabilities every id is
    ''' rejected.
    ''' </summary>
    Public Function IsValidAntennaId(ByVal AntennaId As Integer) As Boolean
        Return ((AntennaId >= 1) AndAlso (AntennaId <= mNumAntennas))
    End Function

    ''' <summary>
    ''' Updates an existing entry in place, so its Active flag and tag queue survive; a new entry
    ''' starts inactive. Nothing is sent to the reader here.
    ''' </summary>
    Public Sub SetAntennaConfiguration(ByVal AntennaId As Integer, ByVal Enabled As Boolean, ByVal TxPower_dBm As Double, ByVal RxSensitivity_dBm As Integer)
        SyncLock mAntennaConfig
            If (mAntennaConfig.ContainsKey(AntennaId)) Then
                mAntennaConfig(AntennaId).Enabled = Enabled
                mAntennaConfig(AntennaId).TxPower_dBm = TxPower_dBm
                mAntennaConfig(AntennaId).RxSensitivity_dBm = RxSensitivity_dBm
            Else
                mAntennaConfig.Add(AntennaId, New AntennaControl(Enabled, False, TxPower_dBm, RxSensitivity_dBm))
            End If
        End SyncLock
    End Sub
    ''' <summary>
    ''' Reports the stored request, not the table value that BuildAntennaConfiguration snaps it to;
    ''' unknown ids give 0.
    ''' </summary>
    Public Function GetAntennaTxPower(ByVal AntennaId As Integer) As Double
        If (mAntennaConfig.ContainsKey(AntennaId)) Then
            Return mAntennaConfig(AntennaId).TxPower_dBm
        End If
        Return 0
    End Function
    Public Function GetAntennaRxSensitivity(ByVal AntennaId As Integer) As Integer
        If (mAntennaConfig.ContainsKey(AntennaId)) Then
            Return mAntennaConfig(AntennaId).RxSensitivity_dBm
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Returns new AntennaConfig objects, so edits to the result do not change the table.
    ''' </summary>
    Public Function GetAntennaList() As List(Of AntennaConfig)
        Dim L As List(Of AntennaConfig) = New List(Of AntennaConfig)
        For Each K As KeyValuePair(Of Integer, AntennaControl) In mAntennaConfig
            L.Add(New AntennaConfig(K.Key, K.Value.TxPower_dBm, K.Value.RxSensitivity_dBm, K.Value.Enabled))
        Next
        Return L
    End Function
    ''' <summary>
    ''' The three fields are written directly and the worker picks them up when it handles the
    ''' queued ChangeConfigSettings.
    ''' </summary>
    Public Sub SetRFIDConfig(ByVal ReaderMode As RFIDMode.RFIDModeIdentifier, ByVal Session As RFIDMode.RFIDSession, ByVal SearchMode As RFIDMode.RFIDSearchMode)
        mConfig.ReaderMode = ReaderMode
        mConfig.Session = Session
        mConfig.SearchMode = SearchMode
        mCommandQueue.Enqueue(New CtrlEvent(CtrlEventId.ChangeConfigSettings))
    End Sub
    ''' <summary>
    ''' Returns a copy, so callers cannot change the settings without going through SetRFIDConfig.
    ''' </summary>
    Public Function GetRFIDConfig() As RFIDMode
        Return New RFIDMode(mConfig)
    End Function
    ''' <summary>
    ''' The filter choice rides in the event data and is applied on the worker thread just before
    ''' the ROSpec is enabled.
    ''' </summary>
    Public Sub EnableRead(ByVal Filter As InventoryFilterType)
        mCommandQueue.Enqueue(New CtrlEvent(CtrlEventId.EnableRead, Filter))
    End Sub
    Public Sub DisableRead()
        mCommandQueue.Enqueue(New CtrlEvent(CtrlEventId.DisableRead))
    End Sub
    ''' <summary>
    ''' True once the worker has handled the DisableRead, even if deleting the specs failed.
    ''' Commands run only while connected, so a disconnected controller makes this wait the full
    ''' timeout and return False.
    ''' </summary>
    Public Function DisableReadWithWait(Optional ByVal Timeout_ms As Integer = 1500) As Boolean
        Dim result As Boolean = False
        ' A signal left by an earlier DisableRead that nobody waited for is cleared first.
        mReadDisabled.Reset()
        DisableRead()
        ' The signal is consumed by this wait because mReadDisabled is an AutoResetEvent.
        If (mReadDisabled.WaitOne(Timeout_ms, False)) Then
            result = True
        Else
            RenleTro.Logger.AppLogger.LogMsgUncond(RenleTro.Logger.LogLevel.Warn, "DisableReadWithWait timed out")
        End If
        Return result
    End Function
    ''' <summary>
    ''' Installs a new empty list, which also switches duplicate filtering on if it was off.
    ''' </summary>
    Public Sub ClearInventoryFilter()
        mInventorySeenList = New List(Of String)()
    End Sub
    ''' <summary>
    ''' Worker loop. Each pass waits 100 ms on shutdown, reconnects if needed, otherwise runs every
    ''' queued command, then at most 101 tag batches, then sleeps on the three wait handles.
    ''' Exceptions mark the controller Faulted and the loop keeps going; only the shutdown event
    ''' ends it.
    ''' </summary>
    Protected Overrides Sub ThreadMain()
        ' Order matters: WaitAny returns the index into this array, so 0 is shutdown, 1 a queued
        ' command and 2 a queued tag batch.
        Dim h() As System.Threading.WaitHandle = {ShutdownEvent, mCommandQueue.WaitDequeue, mTagEventQueue.WaitDequeue}
        Dim done As Boolean = False
        Dim TimeoutID As Integer = -1
        Dim k As Integer = 0
        Do
            Try
                If (ShutdownEvent Is Nothing) Then
                    RenleTro.Logger.AppLogger.LogMsg(RenleTro.Logger.LogLevel.Error, "LLRPControl:ThreadMain null ShutdownEvent")
                End If
                If (mCommandQueue Is Nothing) Then
                    RenleTro.Logger.AppLogger.LogMsg(RenleTro.Logger.LogLevel.Error, "LLRPControl:ThreadMain null mCommandQueue")
                End If
                If (mTagEventQueue Is Nothing) Then
                    RenleTro.Logger.AppLogger.LogMsg(RenleTro.Logger.LogLevel.Error, "LLRPControl:ThreadMain null mTagEventQueue")
                End If
                If (mLLRPComm Is Nothing) Then
                    RenleTro.Logger.AppLogger.LogMsg(RenleTro.Logger.LogLevel.Error, "LLRPControl:ThreadMain null mLLRPComm")
                End If
                If (mCommandQueue.WaitDequeue Is Nothing) Then
                    RenleTro.Logger.AppLogger.LogMsg(RenleTro.Logger.LogLevel.Error, "LLRPControl:ThreadMain null mCommandQueue.WaitDequeue")
                End If
                If (mTagEventQueue.WaitDequeue Is Nothing) Then
                    RenleTro.Logger.AppLogger.LogMsg(RenleTro.Logger.LogLevel.Error, "LLRPControl:ThreadMain null mTagEventQueue.WaitDequeue")
                End If
                ' Polling shutdown first each pass means a shutdown is seen within 100 ms even
                ' while reconnect attempts keep failing.
                If (ShutdownEvent.WaitOne(100, False)) Then 'another thread has signaled a shutdown, exit
                    done = True
                ElseIf (Not IsConnected) Then
                    ' TryConnection sleeps a second after a failed connect, so a missing reader is
                    ' retried about once per 1.1 s.
                    TryConnection()
                Else
                    'Execute all activities in queues
                    k = 0
                    ' Commands are drained completely before any tag report, so an EnableRead or
                    ' DisableRead queued behind a backlog of reports takes effect before those
                    ' reports are filtered by state. A command that faults the connection leaves
                    ' the rest for the reconnect.
                    Do While (IsConnected AndAlso Not mCommandQueue.IsEmpty)
                        ProcessCommand(mCommandQueue.Dequeue())
                    Loop
                    ' k starts at 0 and the loop stops once k exceeds 100, so one pass handles at
                    ' most 101 batches before going back to check for shutdown and commands.
                    Do Until (mTagEventQueue.IsEmpty OrElse (k > 100))
                        HandleTagReport(mTagEventQueue.Dequeue())
                        k += 1
                    Loop
                    ' Returns at once if a handle is already signalled, so a backlog left by the
                    ' batch limit is worked off on the next pass without waiting.
                    TimeoutID = System.Threading.WaitHandle.WaitAny(h, mWakeupInterval, False)
                    Select Case TimeoutID
                        Case 0 'shutdown event
                            'This will exit the loop
                        Case 1 'command queue not empty
                        Case 2 'tag queue not empty
                        ' The probe runs only after a full wakeup interval with no command or tag
                        ' report, so a reader busy reporting tags is not probed.
                        Case System.Threading.WaitHandle.WaitTimeout
                            'Otherwise do a periodic check of connection
                            If Not (mLLRPComm.GetSupportedVersion(0, 0)) Then
                                ChangeState(CtrlState.Faulted)
                                OnDisconnect()
                            End If
                    End Select
                End If
            Catch ex As Exception
                ' Entering Faulted disconnects through OnStateEntry, so the next pass goes to
                ' TryConnection.
                ChangeState(CtrlState.Faulted)
                RenleTro.Logger.AppLogger.LogMsg(RenleTro.Logger.LogLevel.Error, "LLRPControl:ThreadMain exception:{0}", ex.ToString())
            End Try
        Loop Until done
        ' Disconnecting before entering Stopped leaves the reader reset and the connection closed
        ' by the time subscribers see Stopped.
        OnDisconnect()
        ChangeState(CtrlState.Stopped)
        Return
    End Sub
    ''' <summary>
    ''' Runs one command on the worker thread; each failure path moves to Faulted, which reconnects
    ''' and may queue EnableRead again.
    ''' </summary>
    Private Sub ProcessCommand(ByVal e As CtrlEvent)
        Select Case (e.EventId)
            Case CtrlEventId.ChangeConfigSettings
                If (HandleChangeAntennaSettings()) Then
                Else
                    ChangeState(CtrlState.Faulted)
                End If
            Case CtrlEventId.EnableRead
                ' An EnableRead queued by the Faulted entry carries no data, so the seen list from
                ' before the fault is kept and tags already reported stay filtered.
                If (e.Data IsNot Nothing) Then
                    Select Case (DirectCast(e.Data, InventoryFilterType))
                        Case InventoryFilterType.None
                            mInventorySeenList = Nothing
                        Case InventoryFilterType.ClearFilter
                            mInventorySeenList = New List(Of String)
                        Case InventoryFilterType.FilterNoClear
                            If (mInventorySeenList Is Nothing) Then
                                mInventorySeenList = New List(Of String)
                            End If
                    End Select
                End If
                ' Set before the reader call so that, if it fails, the Faulted entry sees reading
                ' is wanted and queues EnableRead for after the reconnect.
                mReadEnabled = True
                If (HandleEnableRead()) Then
                    ChangeState(CtrlState.Running)
                Else
                    ChangeState(CtrlState.Faulted)
                End If

            Case CtrlEventId.DisableRead
                ' Cleared first so a failed delete that faults the controller does not queue a new
                ' EnableRead.
                mReadEnabled = False
                If (HandleDisableRead()) Then
                    ChangeState(CtrlState.Idle)
                Else
                    ChangeState(CtrlState.Faulted)
                End If

            Case CtrlEventId.ReaderFault
                ChangeState(CtrlState.Faulted)

        End Select
        Return

    End Sub
    ''' <summary>
    ''' Does nothing when the state is unchanged, so repeated failures while Faulted neither rerun
    ''' the entry handler nor raise StatusChange. Handler exceptions are logged and the event is
    ''' still raised.
    ''' </summary>
    Protected Sub ChangeState(ByVal NewState As CtrlState)
        If (mCurState <> NewState) Then
            Try
                OnStateExit(mCurState)
                mPrevState = mCurState
                mCurState = NewState
                OnStateEntry(mCurState)
            Catch ex As Exception
                RenleTro.Logger.AppLogger.LogMsg(RenleTro.Logger.LogLevel.Error, "LLRPControl:ChangeState err: {0}", ex)
            End Try
            RaiseEvent StatusChange(Me, NewState)
        End If
    End Sub

    ''' <summary>
    ''' Only Faulted has work on entry: it drops the connection and may queue EnableRead.
    ''' </summary>
    Protected Sub OnStateEntry(ByVal EnteringState As CtrlState)
        Try
            Select Case (EnteringState)
                Case CtrlState.Faulted
                    OnDisconnect()
                    If (mReadEnabled AndAlso mCommandQueue.IsEmpty) Then
                        ' An entry into Faulted queues an EnableRead while reading is wanted and
                        ' no command waits. Commands run only when connected, so it waits for the
                        ' reconnect; the failed reconnects queue no more, and a command queued
                        ' meanwhile, such as a DisableRead, runs after it and has the last word.
                        mCommandQueue.Enqueue(New CtrlEvent(CtrlEventId.EnableRead))
                    End If

                Case CtrlState.Initializing

                Case CtrlState.Idle

                Case CtrlState.Running

                Case CtrlState.Stopped

            End Select

        Catch ex As Exception
            RenleTro.Logger.AppLogger.LogMsg(RenleTro.Logger.LogLevel.Error, "LLRPControl:OnStateEntry err: {0}", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Every case is empty, so leaving a state does nothing beyond the bookkeeping in ChangeState.
    ''' </summary>
    Protected Sub OnStateExit(ByVal ExitingState As CtrlState)
        Try
            Select Case (ExitingState)
                Case CtrlState.Initializing

                Case CtrlState.Idle

                Case CtrlState.Running

                Case CtrlState.Stopped

                Case CtrlState.Faulted

            End Select

        Catch ex As Exception
            RenleTro.Logger.AppLogger.LogMsg(RenleTro.Logger.LogLevel.Error, "LLRPControl:OnStateExit err: {0}", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Connects, initializes the device and picks Idle or Running from mReadEnabled. A failed
    ''' connect goes to Faulted; a failed InitDevice disconnects but stays in Initializing, and
    ''' either way the next loop pass tries again.
    ''' </summary>
    Private Sub TryConnection()
        ' Each attempt passes through Initializing, so a failed connect re-enters Faulted and
        ' StatusChange reports both states on every attempt.
        ChangeState(CtrlState.Initializing)
        Dim IsConnected As Boolean = False
        If Not (String.IsNullOrEmpty(mIPAddress)) Then
            IsConnected = ConnectEthernet(mIPAddress)
        End If
        ' With no IP address set, IsConnected stays False and the attempt fails like an
        ' unreachable reader.
        If Not (IsConnected) Then
            ChangeState(CtrlState.Faulted)
            System.Threading.Thread.Sleep(1000)
            Return
        End If
        ' On success the caller is told the link is up before the Running or Idle state change is
        ' raised.
        If (InitDevice()) Then
            mWasConnected = True
            RaiseEvent ConnectionStatusChanged(True)
            If (mReadEnabled) Then
                ' Entering Running does not start an inventory by itself. The ROSpec is added and
                ' enabled by the EnableRead command that the earlier Faulted entry queued, unless a
                ' command already waited there.
                ChangeState(CtrlState.Running)
            Else
                ChangeState(CtrlState.Idle)
            End If
        Else
            OnDisconnect()
        End If
        Return
    End Sub
    ''' <summary>
    ''' Creates a connection object and attaches the three handlers only when none exists; an
    ''' existing object is disconnected and reused with its handlers still attached.
    ''' </summary>
    Private Function ConnectEthernet(ByVal IPAddress As String) As Boolean
        If (mLLRPComm Is Nothing) Then
            mLLRPComm = New RFID.EPCglobal.LLRP.LLRPComm()
            AddHandler mLLRPComm.OnRoAccessReportReceived, AddressOf Me.mLLRPComm_OnROAccessReportReceived
            AddHandler mLLRPComm.OnReaderEventNotification, AddressOf Me.mLLRPComm_OnReaderEventNotification
            AddHandler mLLRPComm.OnKeepAlive, AddressOf Me.mLLRPComm_OnKeepAlive
        Else
            mLLRPComm.Disconnect()
        End If
        ' The result decides whether TryConnection continues with InitDevice.
        Return mLLRPComm.ConnectAndWait(IPAddress)
    End Function
    ''' <summary>
    ''' Handlers are detached before disconnecting, so late reports from the dropped object no
    ''' longer reach mTagEventQueue. The object is then discarded, and ConnectEthernet builds a
    ''' fresh one with fresh handlers.
    ''' </summary>
    Private Sub OnDisconnect()
        RaiseEvent ConnectionStatusChanged(False)
        If (mLLRPComm IsNot Nothing) Then
            RemoveHandler mLLRPComm.OnRoAccessReportReceived, AddressOf Me.mLLRPComm_OnROAccessReportReceived
            RemoveHandler mLLRPComm.OnReaderEventNotification, AddressOf Me.mLLRPComm_OnReaderEventNotification
            RemoveHandler mLLRPComm.OnKeepAlive, AddressOf Me.mLLRPComm_OnKeepAlive
            If (mLLRPComm.IsConnected) Then
                ' Resetting before disconnect asks the reader to go back to defaults and delete
                ' all ROSpecs, so it stops inventorying once the link is gone.
                ResetDevice()
                mLLRPComm.Disconnect()
            End If
            mLLRPComm = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Steps run in a fixed order and the first failure skips the rest: reset, vendor extensions,
    ''' capabilities, identification, a sanity check, reader configuration, then report and event
    ''' delivery.
    ''' </summary>
    Protected Function InitDevice() As Boolean
        ' Cleared first so that if capabilities cannot be read, IsValidAntennaId rejects every id.
        mNumAntennas = 0
        Dim result As Boolean = ResetDevice()
        If (result) Then
            result = EnableImpinjExtensions()
        End If
        If (result) Then
            result = GetReaderCapabilities()
        End If
        If (result) Then
            result = GetReaderIdentification()
        End If
        If (result) Then
            ' Requires at least one antenna and a non-empty transmit power table, since the power
            ' index lookups in later steps use that table.
            result = ((mNumAntennas > 0) AndAlso (mTxPowerList.Count > 0))
        End If
        If (result) Then
            result = SetReaderConfiguration()
        End If
        If (result) Then
            result = mLLRPComm.EnableEventsAndReports()
        End If
        Return result
    End Function
    ''' <summary>
    ''' Returns False if either step fails; ROSpec id 0 addresses every ROSpec on the reader under
    ''' LLRP.
    ''' </summary>
    Protected Function ResetDevice() As Boolean
        Dim result As Boolean = mLLRPComm.ResetToFactoryDefaults()
        If (result) Then
            result = mLLRPComm.DeleteROSpec(0)
        End If
        Return result
    End Function
    ''' <summary>
    ''' Result is True only for a response of the expected type with a success status; a response of
    ''' any other type gives False without a log entry.
    ''' </summary>
    Protected Function EnableImpinjExtensions() As Boolean
        Dim msg As RFID.Impinj.LLRP.IMPINJ_ENABLE_EXTENSIONS = New RFID.Impinj.LLRP.IMPINJ_ENABLE_EXTENSIONS(0)
        Dim resp As Message = Nothing
        Dim ErrorResp As ERROR_MESSAGE = Nothing
        'This must be the first function sent to the reader
        mLLRPComm.SendMessage(msg, resp, ErrorResp)
        Dim result As Boolean = False
        If (resp IsNot Nothing) Then
            Dim typed_resp As RFID.Impinj.LLRP.IMPINJ_ENABLE_EXTENSIONS_RESPONSE = TryCast(resp, RFID.Impinj.LLRP.IMPINJ_ENABLE_EXTENSIONS_RESPONSE)
            If (typed_resp IsNot Nothing) Then
                If (typed_resp.LLRPStatus.StatusCode = StatusCode.M_Success) Then
                    result = True
                Else
                    RenleTro.Logger.AppLogger.LogMsg(RenleTro.Logger.LogLevel.Warn, "EnableImpinjExtensions failed: {0}", typed_resp.LLRPStatus.ToString())
                End If
            End If
        ElseIf (ErrorResp IsNot Nothing) Then
            RenleTro.Logger.AppLogger.LogMsg(RenleTro.Logger.LogLevel.Warn, "EnableImpinjExtensions failed: {0}-{1}, {2}", CUShort(ErrorResp.LLRPStatus.StatusCode), ErrorResp.LLRPStatus.StatusCode.ToString(), ErrorResp.LLRPStatus.ErrorDescription)
        Else
            RenleTro.Logger.AppLogger.LogMsg(RenleTro.Logger.LogLevel.Error, "EnableImpinjExtensions got no response")
        End If
        Return result
    End Function
    ''' <summary>
    ''' Turns the identification parameter into mId with a label showing the id type; for EPC ids
    ''' the length in bits is the byte count times 8, for example 12 bytes give "EPC96:". A
    ''' successful query without an identification parameter returns True and leaves mId unchanged.
    ''' </summary>
    Protected Function GetReaderIdentification() As Boolean
        Dim reqItems As List(Of RFID.EPCglobal.LLRP.Parameter) = Nothing
        If (mLLRPComm.GetReaderConfig(RFID.EPCglobal.LLRP.GetReaderConfigRequestedData.Identification, reqItems, 0, 0, 0)) Then
            For Each Param As RFID.EPCglobal.LLRP.Parameter In reqItems
                Select Case (Param.Type)
                    Case RFID.EPCglobal.LLRP.ParameterType.C218_Identification
                        Dim Ident As RFID.EPCglobal.LLRP.Identification = CType(Param, RFID.EPCglobal.LLRP.Identification)
                        Select Case (Ident.IDType)
                            Case RFID.EPCglobal.LLRP.IdentificationType.MAC_EUI48
                                mId = Utility.ArrayEx.AsString(Ident.ReaderID.ToArray(), ")", "(MAC48:")
                            Case RFID.EPCglobal.LLRP.IdentificationType.EPC
                                mId = String.Format("EPC{0}:{1}", (Ident.ReaderID.Count * 8), Utility.ArrayEx.AsString(Ident.ReaderID.ToArray(), ")", ""))
                            Case Else
                                mId = Utility.ArrayEx.AsString(Ident.ReaderID.ToArray(), ")", "(UNK:")
                        End Select
                End Select
            Next
            Return True
        End If
        RenleTro.Logger.AppLogger.LogMsg(RenleTro.Logger.LogLevel.Error, "GetReaderIdentification failed")
        Return False
    End Function
    ''' <summary>
    ''' Rebuilds the capability fields and the power and sensitivity tables from one capabilities
    ''' query; parameter types not listed are ignored.
    ''' </summary>
    Protected Function GetReaderCapabilities() As Boolean
        ' Cleared first so a reconnect does not append a second copy of each table entry.
        mTxPowerList.Clear()
        mRxSensitivityList.Clear()
        Dim reqItems As List(Of RFID.EPCglobal.LLRP.Parameter) = Nothing
        If (mLLRPComm.GetReaderCapabilities(RFID.EPCglobal.LLRP.GetReaderCapabilitiesRequestedData.All, reqItems)) Then
            For Each Param As RFID.EPCglobal.LLRP.Parameter In reqItems
                Select Case (Param.Type)
                    Case RFID.EPCglobal.LLRP.ParameterType.C137_GeneralDeviceCapabilities
                        Dim cap As RFID.EPCglobal.LLRP.GeneralDeviceCapabilities = CType(Param, RFID.EPCglobal.LLRP.GeneralDeviceCapabilities)
                        mMfrNameCode = cap.DeviceManufacturerName
                        mModelNameCode = cap.ModelName
                        mFirmwareVersion = cap.ReaderFirmwareVersion
                        ' Capped at MAX_ANTENNAS: a reader reporting 32 antennas gives 8.
                        mNumAntennas = Math.Min(cap.MaxNumberOfAntennaSupported, MAX_ANTENNAS)
                        For Each SubParam As RFID.EPCglobal.LLRP.Parameter In cap.SubParameters
                            If (SubParam.Type = RFID.EPCglobal.LLRP.ParameterType.C139_ReceiveSensitivityTableEntry) Then
                                Dim rvt As RFID.EPCglobal.LLRP.ReceiveSensitivityTableEntry = CType(SubParam, RFID.EPCglobal.LLRP.ReceiveSensitivityTableEntry)
                                mRxSensitivityList.Add(rvt.Index, rvt.ReceiveSensitivityValue)
                            End If
                        Next

                    Case RFID.EPCglobal.LLRP.ParameterType.C143_RegulatoryCapabilities
                        Dim cap As RFID.EPCglobal.LLRP.RegulatoryCapabilities = CType(Param, RFID.EPCglobal.LLRP.RegulatoryCapabilities)
                        For Each subp As RFID.EPCglobal.LLRP.Parameter In cap.SubParameters
                            If (subp.Type = RFID.EPCglobal.LLRP.ParameterType.C144_UHFBandCapabilities) Then
                                Dim band As RFID.EPCglobal.LLRP.UHFBandCapabilities = CType(subp, RFID.EPCglobal.LLRP.UHFBandCapabilities)
                                For Each bp As RFID.EPCglobal.LLRP.Parameter In band.SubParameters
                                    If (bp.Type = RFID.EPCglobal.LLRP.ParameterType.C145_TransmitPowerLevelTableEntry) Then
                                        Dim txpower As RFID.EPCglobal.LLRP.TransmitPowerLevelTableEntry = CType(bp, RFID.EPCglobal.LLRP.TransmitPowerLevelTableEntry)
                                        ' Each entry pairs the reader's table index with its power
                                        ' value; the index is what RFTransmitter later sends.
                                        mTxPowerList.Add(txpower.Index, txpower.TransmitPowerValue)
                                    End If
                                Next
                            End If
                        Next

                    ' Custom parameters are told apart by vendor subtype; only the detailed
                    ' version is kept.
                    Case RFID.EPCglobal.LLRP.ParameterType.C1023_Custom
                        Dim VendorSubtype As UInteger = CType(Param, RFID.EPCglobal.LLRP.CustomParameter).ParameterSubtype
                        If (VendorSubtype = RFID.Impinj.LLRP.ImpinjLLRPConstants.ImpinjDetailedVersion) Then
                            mRdrCap.DetailedVersion = CType(Param, RFID.Impinj.LLRP.ImpinjDetailedVersion)
                        End If

                    Case RFID.EPCglobal.LLRP.ParameterType.C142_LLRPCapabilities
                    Case RFID.EPCglobal.LLRP.ParameterType.C327_C1G2LLRPCapabilities
                End Select


            Next

            Return True
        End If
        RenleTro.Logger.AppLogger.LogMsg(RenleTro.Logger.LogLevel.Error, "GetReaderCapabilities failed")
        Return False
    End Function
    ''' <summary>
    ''' Sends one SET_READER_CONFIG that picks which reader events are reported, sets a default
    ''' antenna configuration, enables two GPI ports and assigns vendor modes to two GPO ports.
    ''' Success needs a typed response with a success status, as in EnableImpinjExtensions.
    ''' </summary>
    Protected Function SetReaderConfiguration() As Boolean
        Dim ENSpec As New RFID.EPCglobal.LLRP.ReaderEventNotificationSpec()
        ENSpec.EventNotificationState.Add(New RFID.EPCglobal.LLRP.EventNotificationState(RFID.EPCglobal.LLRP.NotificationEventType.ROSpec_Event, False))
        ENSpec.EventNotificationState.Add(New RFID.EPCglobal.LLRP.EventNotificationState(RFID.EPCglobal.LLRP.NotificationEventType.Report_Buffer_Fill_Warning, True))
        ENSpec.EventNotificationState.Add(New RFID.EPCglobal.LLRP.EventNotificationState(RFID.EPCglobal.LLRP.NotificationEventType.Reader_Exception_Event, True))
        ENSpec.EventNotificationState.Add(New RFID.EPCglobal.LLRP.EventNotificationState(RFID.EPCglobal.LLRP.NotificationEventType.AISpec_Event, False))
        ENSpec.EventNotificationState.Add(New RFID.EPCglobal.LLRP.EventNotificationState(RFID.EPCglobal.LLRP.NotificationEventType.Antenna_Event, True))
        ' Looks up table indexes for the stored mTxPower_dBm and mRxSensitivity_dBm values.
        Dim txpindex As UInt16 = mTxPowerList.GetTxPowerIndex(mTxPower_dBm)
        Dim rxsindex As UInt16 = mRxSensitivityList.GetRxSensitivityIndex(mRxSensitivity_dBm)
        ' Antenna id 0 applies this configuration to every antenna under LLRP; the per-antenna
        ' settings in the ROSpec come later from BuildAntennaConfiguration.
        Dim antconfig As RFID.EPCglobal.LLRP.AntennaConfiguration = New RFID.EPCglobal.LLRP.AntennaConfiguration(0)
        antconfig.RFReceiver.Add(New RFID.EPCglobal.LLRP.RFReceiver(1))
        ' The first two RFTransmitter arguments differ when EuropeanMode is set; only the power
        ' index comes from the tables.
        If (App.Configuration.EuropeanMode) Then
            antconfig.RFTransmitter.Add(New RFID.EPCglobal.LLRP.RFTransmitter(0, 1, txpindex))
        Else
            antconfig.RFTransmitter.Add(New RFID.EPCglobal.LLRP.RFTransmitter(1, 0, txpindex))
        End If

        'In this section we set the air protocol config settings, the default for most settings is acceptable here
        Dim c1g2ic As RFID.EPCglobal.LLRP.C1G2InventoryCommand = New RFID.EPCglobal.LLRP.C1G2InventoryCommand(False)
        c1g2ic.SubParameters.Add(New RFID.EPCglobal.LLRP.C1G2RFControl(RFIDMode.RFIDModeIdentifier.AutoSet, 0))
        c1g2ic.SubParameters.Add(New RFID.EPCglobal.LLRP.C1G2SingulationControl(RFIDMode.RFIDSession.Session1, 36, 0))
        c1g2ic.SubParameters.Add(New RFID.Impinj.LLRP.ImpinjInventorySearchMode(RFID.Impinj.LLRP.ImpinjInventorySearchType.dual_target))
        antconfig.AirProtocolInventoryCommandSettings.Add(c1g2ic)

        ' GPI ports 3 and 4 are enabled with their state given as Low.
        Dim gpi3 As RFID.EPCglobal.LLRP.GPIPortCurrentState = New RFID.EPCglobal.LLRP.GPIPortCurrentState(3, True, RFID.EPCglobal.LLRP.GPIPortState.Low)
        Dim gpi4 As RFID.EPCglobal.LLRP.GPIPortCurrentState = New RFID.EPCglobal.LLRP.GPIPortCurrentState(4, True, RFID.EPCglobal.LLRP.GPIPortState.Low)
        ' GPO 1 and 2 are handed to the vendor's output modes for connection status and inventory
        ' status.
        Dim gpo1 As RFID.Impinj.LLRP.ImpinjAdvancedGPOConfiguration = New RFID.Impinj.LLRP.ImpinjAdvancedGPOConfiguration(1, RFID.Impinj.LLRP.ImpinjGPOMode.LLRPConnectionStatus)
        Dim gpo2 As RFID.Impinj.LLRP.ImpinjAdvancedGPOConfiguration = New RFID.Impinj.LLRP.ImpinjAdvancedGPOConfiguration(2, RFID.Impinj.LLRP.ImpinjGPOMode.ReaderInventoryStatus)

        Dim msg As RFID.EPCglobal.LLRP.SET_READER_CONFIG = New RFID.EPCglobal.LLRP.SET_READER_CONFIG(0, False)
        msg.SubParameters.Add(ENSpec)
        msg.SubParameters.Add(antconfig)
        msg.SubParameters.Add(gpi3)
        msg.SubParameters.Add(gpi4)
        msg.SubParameters.Add(gpo1)
        msg.SubParameters.Add(gpo2)
        Dim resp As Message = Nothing
        Dim ErrorResp As ERROR_MESSAGE = Nothing
        mLLRPComm.SendMessage(msg, resp, ErrorResp)
        Dim result As Boolean = False
        If (resp IsNot Nothing) Then
            Dim typed_resp As RFID.EPCglobal.LLRP.SET_READER_CONFIG_RESPONSE = TryCast(resp, RFID.EPCglobal.LLRP.SET_READER_CONFIG_RESPONSE)
            If (typed_resp IsNot Nothing) Then
                If (typed_resp.LLRPStatus.StatusCode = RFID.EPCglobal.LLRP.StatusCode.M_Success) Then
                    result = True
                Else
                    RenleTro.Logger.AppLogger.LogMsg(RenleTro.Logger.LogLevel.Warn, "SetReaderConfiguration failed: {0}", typed_resp.LLRPStatus.ToString())
                End If
            End If
        ElseIf (ErrorResp IsNot Nothing) Then
            RenleTro.Logger.AppLogger.LogMsg(RenleTro.Logger.LogLevel.Warn, "SetReaderConfiguration failed: {0}-{1}, {2}", CUShort(ErrorResp.LLRPStatus.StatusCode), ErrorResp.LLRPStatus.StatusCode.ToString(), ErrorResp.LLRPStatus.ErrorDescription)
        Else
            RenleTro.Logger.AppLogger.LogMsg(RenleTro.Logger.LogLevel.Error, "SetReaderConfiguration got no response")
        End If
        Return result
    End Function
    ''' <summary>
    ''' Drives one GPO port through a SET_READER_CONFIG holding a single GPOWriteData, returning
    ''' True for a typed success response.
    ''' </summary>
    Protected Function SetGPOWriteData(ByVal PortNum As UInt16, ByVal State As Boolean) As Boolean
        Dim gpod As RFID.EPCglobal.LLRP.GPOWriteData = New RFID.EPCglobal.LLRP.GPOWriteData(PortNum, State)
        Dim msg As New RFID.EPCglobal.LLRP.SET_READER_CONFIG(0, False)
        msg.SubParameters.Add(gpod)

        Dim resp As Message = Nothing
        Dim ErrorResp As ERROR_MESSAGE = Nothing
        mLLRPComm.SendMessage(msg, resp)
        Dim result As Boolean = False
        If (resp IsNot Nothing) Then
            Dim typed_resp As RFID.EPCglobal.LLRP.SET_READER_CONFIG_RESPONSE = TryCast(resp, RFID.EPCglobal.LLRP.SET_READER_CONFIG_RESPONSE)
            If (typed_resp IsNot Nothing) Then
                If (typed_resp.LLRPStatus.StatusCode = RFID.EPCglobal.LLRP.StatusCode.M_Success) Then
                    result = True
                Else
                    RenleTro.Logger.AppLogger.LogMsg(RenleTro.Logger.LogLevel.Warn, "SetGPOWriteData failed: {0}", typed_resp.LLRPStatus.ToString())
                End If
            End If
        ElseIf (ErrorResp IsNot Nothing) Then
            RenleTro.Logger.AppLogger.LogMsg(RenleTro.Logger.LogLevel.Warn, "SetGPOWriteData failed: {0}-{1}, {2}", CUShort(ErrorResp.LLRPStatus.StatusCode), ErrorResp.LLRPStatus.StatusCode.ToString(), ErrorResp.LLRPStatus.ErrorDescription)
        Else
            RenleTro.Logger.AppLogger.LogMsg(RenleTro.Logger.LogLevel.Error, "SetGPOWriteData got no response")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Only the ROSpec delete decides the result; id 0 addresses every spec of each kind.
    ''' </summary>
    Protected Function DeleteAllSpecs() As Boolean
        mLLRPComm.DeleteAccessSpec(0)
        Return mLLRPComm.DeleteROSpec(0)
    End Function
    ''' <summary>
    ''' Runs on the LLRPComm callback thread: it only hands the batch to the worker through
    ''' mTagEventQueue, with ThreadSleep (250) as the enqueue timeout, so parsing never happens on
    ''' that thread.
    ''' </summary>
    Protected Sub mLLRPComm_OnROAccessReportReceived(ByVal sender As RFID.EPCglobal.LLRP.LLRPComm, ByVal ROAccessReport As RFID.EPCglobal.LLRP.RO_ACCESS_REPORT)
        If (ROAccessReport IsNot Nothing) Then
            mTagEventQueue.Enqueue(ROAccessReport.TagReportData, ThreadSleep)
        End If
    End Sub
    ''' <summary>
    ''' Handlers for reader events and keep-alives are attached but take no action; liveness comes
    ''' from the probe in ThreadMain instead.
    ''' </summary>
    Protected Sub mLLRPComm_OnReaderEventNotification(ByVal sender As RFID.EPCglobal.LLRP.LLRPComm, ByVal ReaderEventNtfData As RFID.EPCglobal.LLRP.ReaderEventNotificationData)
    End Sub
    Protected Sub mLLRPComm_OnKeepAlive(ByVal sender As RFID.EPCglobal.LLRP.LLRPComm)
    End Sub
    ''' <summary>
    ''' Snaps the requested power and sensitivity to the closest table values, then sends their
    ''' table indexes, so a request the reader cannot meet still maps to a valid entry.
    ''' </summary>
    Protected Function BuildAntennaConfiguration(ByVal AntennaId As UInt16, ByVal TxPower_dBm As Double, ByVal RxSensitivity_dBm As Integer, ByVal C1G2IC As RFID.EPCglobal.LLRP.C1G2InventoryCommand) As RFID.EPCglobal.LLRP.AntennaConfiguration
        TxPower_dBm = mTxPowerList.FindClosestTxPower(TxPower_dBm)
        RxSensitivity_dBm = mRxSensitivityList.FindClosestRxSensitivity(RxSensitivity_dBm)
        Dim AntCfg As RFID.EPCglobal.LLRP.AntennaConfiguration = New RFID.EPCglobal.LLRP.AntennaConfiguration(AntennaId)
        AntCfg.RFReceiver.Add(New RFID.EPCglobal.LLRP.RFReceiver(mRxSensitivityList.GetRxSensitivityIndex(RxSensitivity_dBm)))
        If (App.Configuration.EuropeanMode) Then
            AntCfg.RFTransmitter.Add(New RFID.EPCglobal.LLRP.RFTransmitter(1, 1, mTxPowerList.GetTxPowerIndex(TxPower_dBm)))
        Else
            AntCfg.RFTransmitter.Add(New RFID.EPCglobal.LLRP.RFTransmitter(1, 0, mTxPowerList.GetTxPowerIndex(TxPower_dBm)))
        End If
        AntCfg.AirProtocolInventoryCommandSettings.Add(C1G2IC)
        Return AntCfg
    End Function
    ''' <summary>
    ''' Builds a disabled ROSpec that starts as soon as it is enabled and has no stop trigger, so
    ''' inventory runs until the spec is disabled or deleted.
    ''' </summary>
    Protected Function BuildROSpec(ByVal Config As RFIDMode) As RFID.EPCglobal.LLRP.ROSpec
        Dim ROBoundSpec As RFID.EPCglobal.LLRP.ROBoundarySpec = New RFID.EPCglobal.LLRP.ROBoundarySpec()
        ' Immediate start plus Null stop triggers on both the ROSpec and AISpec keep inventory
        ' running indefinitely once enabled.
        ROBoundSpec.ROSpecStartTrigger = New RFID.EPCglobal.LLRP.ROSpecStartTrigger(RFID.EPCglobal.LLRP.ROSpecStartTriggerType.Immediate)
        ROBoundSpec.ROSpecStopTrigger = New RFID.EPCglobal.LLRP.ROSpecStopTrigger(RFID.EPCglobal.LLRP.ROSpecStopTriggerType.Null, 0)
        Dim AISpecStopTrigger As RFID.EPCglobal.LLRP.AISpecStopTrigger = New RFID.EPCglobal.LLRP.AISpecStopTrigger(RFID.EPCglobal.LLRP.AISpecStopTriggerType.Null, 0)
        'This defines the type of tags we read
        Dim C1G2IC As RFID.EPCglobal.LLRP.C1G2InventoryCommand = New RFID.EPCglobal.LLRP.C1G2InventoryCommand(False)
        ' Mode and session come from Config, so SetRFIDConfig changes reach the reader only
        ' through a rebuild.
        C1G2IC.SubParameters.Add(New RFID.EPCglobal.LLRP.C1G2RFControl(Config.ReaderMode, 0))
        C1G2IC.SubParameters.Add(New RFID.EPCglobal.LLRP.C1G2SingulationControl(Config.Session, 100, 0))
        ' Maps the search mode to the vendor search type; an unlisted value falls back to
        ' reader-selected.
        Select Case (Config.SearchMode)
            Case RFIDMode.RFIDSearchMode.Dual_Target
                C1G2IC.SubParameters.Add(New RFID.Impinj.LLRP.ImpinjInventorySearchMode(RFID.Impinj.LLRP.ImpinjInventorySearchType.dual_target))
            Case RFIDMode.RFIDSearchMode.Reader_Selected
                C1G2IC.SubParameters.Add(New RFID.Impinj.LLRP.ImpinjInventorySearchMode(RFID.Impinj.LLRP.ImpinjInventorySearchType.A_to_B_reader_select))
            Case RFIDMode.RFIDSearchMode.Single_Target
                C1G2IC.SubParameters.Add(New RFID.Impinj.LLRP.ImpinjInventorySearchMode(RFID.Impinj.LLRP.ImpinjInventorySearchType.single_target))
            Case RFIDMode.RFIDSearchMode.Single_Target_With_Suppression
                C1G2IC.SubParameters.Add(New RFID.Impinj.LLRP.ImpinjInventorySearchMode(RFID.Impinj.LLRP.ImpinjInventorySearchType.single_target_with_suppression))
            Case Else
                C1G2IC.SubParameters.Add(New RFID.Impinj.LLRP.ImpinjInventorySearchMode(RFID.Impinj.LLRP.ImpinjInventorySearchType.A_to_B_reader_select))
        End Select


        'This defines the channel configurations we support
        Dim AISpec As RFID.EPCglobal.LLRP.AISpec = New RFID.EPCglobal.LLRP.AISpec()
        Dim InventoryParameterSpec As RFID.EPCglobal.LLRP.InventoryParameterSpec = New RFID.EPCglobal.LLRP.InventoryParameterSpec(1, RFID.EPCglobal.LLRP.AirProtocols.EPCGlobalClass1Gen2)
        ' The lock keeps the table steady while it is walked, as caller threads may edit it at the
        ' same time.
        SyncLock mAntennaConfig
            For Each Antenna As KeyValuePair(Of Integer, AntennaControl) In mAntennaConfig
                ' Only enabled antennas are added: entries 1 enabled, 2 disabled, 3 enabled give
                ' AntennaIDs 1 and 3 and two antenna configurations that share one inventory
                ' command object.
                If (Antenna.Value.Enabled) Then
                    AISpec.AntennaIDs.Add(CType(Antenna.Key, UInt16))
                    InventoryParameterSpec.SubParameters.Add(BuildAntennaConfiguration(CType(Antenna.Key, UInt16), Antenna.Value.TxPower_dBm, Antenna.Value.RxSensitivity_dBm, C1G2IC))
                End If
            Next
        End SyncLock
        AISpec.SubParameters.Add(AISpecStopTrigger)
        AISpec.SubParameters.Add(InventoryParameterSpec)



        ' This defines what data we want returned to us
        'We want tag with at least the EPC data and the antenna data
        Dim tag_report_content_selector As RFID.EPCglobal.LLRP.TagReportContentSelector = New RFID.EPCglobal.LLRP.TagReportContentSelector()
        ' Asks for the AccessSpec id, antenna id and peak RSSI, which HandleTagReport reads; the
        ' other per-tag fields are switched off.
        tag_report_content_selector.EnableAccessSpecID = True
        tag_report_content_selector.EnableAntennaID = True
        tag_report_content_selector.EnableChannelIndex = False
        tag_report_content_selector.EnableFirstSeenTimestamp = False
        tag_report_content_selector.EnableInventoryParameterSpecID = False
        tag_report_content_selector.EnableLastSeenTimestamp = False
        tag_report_content_selector.EnablePeakRSSI = True
        tag_report_content_selector.EnableROSpecID = False
        tag_report_content_selector.EnableSpecIndex = False
        tag_report_content_selector.EnableTagSeenCount = False
        ' EPC memory is requested through the memory selector; HandleTagReport accepts both EPC96
        ' and EPCData forms.
        Dim epc_memory_selector As RFID.EPCglobal.LLRP.C1G2EPCMemorySelector = New RFID.EPCglobal.LLRP.C1G2EPCMemorySelector(False, True)
        tag_report_content_selector.SubParameters.Add(epc_memory_selector)

        Dim imp_tag_report_content_selector As RFID.Impinj.LLRP.ImpinjTagReportContentSelector = New RFID.Impinj.LLRP.ImpinjTagReportContentSelector()
        ' The vendor selector turns on serialized TID in reports; HandleTagReport keeps only tags
        ' whose TID passes its check.
        imp_tag_report_content_selector.SubParameters.Add(New RFID.Impinj.LLRP.ImpinjEnableSerializedTID(RFID.Impinj.LLRP.ImpinjSerializedTIDMode.Enabled))

        ' With N = 1 the reader sends a report for each tag, so sightings reach subscribers
        ' without waiting for a larger batch.
        Dim ROReportSpec As RFID.EPCglobal.LLRP.ROReportSpec = New RFID.EPCglobal.LLRP.ROReportSpec(RFID.EPCglobal.LLRP.ROReportTriggerType.Upon_N_Tags_Or_End_Of_ROSpec, 1)
        ROReportSpec.SubParameters.Add(tag_report_content_selector)
        ROReportSpec.SubParameters.Add(imp_tag_report_content_selector)

        'finally, add all the components to our return message
        Dim ROSpec As RFID.EPCglobal.LLRP.ROSpec = New RFID.EPCglobal.LLRP.ROSpec(ROSPEC_ID, 0, RFID.EPCglobal.LLRP.ROSpecState.Disabled)
        ROSpec.SubParameters.Add(ROBoundSpec)
        ROSpec.SubParameters.Add(AISpec)
        ROSpec.SubParameters.Add(ROReportSpec)
        Return ROSpec

    End Function
    ''' <summary>
    ''' Converts one report batch into TagActivity objects and raises them together. The current
    ''' state gates everything: Idle ends the batch at the first tag that passes the TID check,
    ''' Running collects tags, any other state skips them. An exception anywhere ends the batch with
    ''' a warning and raises nothing from it.
    ''' </summary>
    Protected Sub HandleTagReport(ByVal TRDList As List(Of RFID.EPCglobal.LLRP.TagReportData))
        If (TRDList Is Nothing) Then
            RenleTro.Logger.AppLogger.LogMsg(RenleTro.Logger.LogLevel.Error, "LLRPControl:HandleTagReport err: {0}")
        Else
            Try
                Dim AntNum As UInt16
                Dim TagPCBits As UInt16 = 0
                Dim EpcData As UInt16() = Nothing
                Dim RSSI As SByte = 0
                Dim TrueTID As List(Of UInt16)
                Dim TagList As New List(Of TagActivity)
                For Each trd As RFID.EPCglobal.LLRP.TagReportData In TRDList
                    ' Reset for each tag so a field missing from one report does not carry over
                    ' from the previous tag.
                    AntNum = 0
                    TagPCBits = 0
                    EpcData = Nothing
                    TrueTID = Nothing
                    RSSI = 0
                    ' Subparameters are taken in report order; if both EPC forms appear, the later
                    ' one wins.
                    For Each param In trd.SubParameters
                        Select Case (param.Type)
                            Case RFID.EPCglobal.LLRP.ParameterType.C001_AntennaID
                                AntNum = CType(param, RFID.EPCglobal.LLRP.AntennaID).AntennaID
                            Case RFID.EPCglobal.LLRP.ParameterType.C006_PeakRSSI
                                RSSI = CType(param, RFID.EPCglobal.LLRP.PeakRSSI).PeakRSSI
                            Case RFID.EPCglobal.LLRP.ParameterType.C012_C1G2PC
                                TagPCBits = CType(param, RFID.EPCglobal.LLRP.C1G2PC).PCBits
                            Case RFID.EPCglobal.LLRP.ParameterType.C013_EPC96
                                EpcData = CType(param, RFID.EPCglobal.LLRP.EPC96).EPCAsWords
                            Case RFID.EPCglobal.LLRP.ParameterType.C016_AccessSpecID
                                Dim typedp As RFID.EPCglobal.LLRP.AccessSpecID
                                typedp = TryCast(param, RFID.EPCglobal.LLRP.AccessSpecID)
                                If (typedp IsNot Nothing) Then
                                    Dim cookie = typedp.AccessSpecID
                                End If
                            Case RFID.EPCglobal.LLRP.ParameterType.C241_EPCData
                                EpcData = CType(param, RFID.EPCglobal.LLRP.EPCData).EPCAsWords

                            Case RFID.EPCglobal.LLRP.ParameterType.C1023_Custom
                                Dim VendorSubtype As UInteger = CType(param, RFID.EPCglobal.LLRP.CustomParameter).ParameterSubtype
                                Select Case (VendorSubtype)
                                    Case RFID.Impinj.LLRP.ImpinjLLRPConstants.ImpinjSerializedTID
                                        ' Nothing is kept when no serialized TID parameter is
                                        ' present, and VerifySerializedTID decides what happens to
                                        ' such a tag.
                                        TrueTID = CType(param, RFID.Impinj.LLRP.ImpinjSerializedTID).TID
                                End Select
                        End Select
                    Next
                    ' Tags that fail the TID check are dropped before the state is checked.
                    If (Functions.VerifySerializedTID(TrueTID)) Then

                        Dim EPC As EPCEncoding = Nothing
                        If (EpcData IsNot Nothing) Then
                            EPC = EPCEncodingFactory.Create(TagPCBits, EpcData)
                        End If

                        ' Reads mCurState on each tag, so a state change made while the batch is
                        ' handled applies from that tag on.
                        Select Case (mCurState)
                            Case CtrlState.Idle
                                Exit For
                            Case CtrlState.Running
                                Dim tact As TagActivity = New TagActivity(EPC, AntNum, RSSI, TrueTID)
                                ' With filtering on, a TID string is reported once until the list
                                ' is cleared: TIDs A, A, B give two activities, while with
                                ' filtering off all three pass.
                                If (mInventorySeenList IsNot Nothing) Then
                                    If Not (mInventorySeenList.Contains(tact.SerializedTIDString)) Then
                                        mInventorySeenList.Add(tact.SerializedTIDString)
                                        TagList.Add(tact)
                                    End If
                                Else
                                    TagList.Add(tact)
                                End If
                            Case Else
                                Continue For
                        End Select
                    End If
                Next
                ' The state is checked again so that a batch which saw the controller leave
                ' Running is not raised.
                Select Case (mCurState)
                    Case CtrlState.Running
                        If (TagList.Count > 0) Then
                            HandleProductTags(TagList)
                        End If

                End Select
            Catch ex As Exception
                RenleTro.Logger.AppLogger.LogMsg(RenleTro.Logger.LogLevel.Warn, "LLRPControl:HandleTagReport exception: {0}", ex)
            End Try
        End If
        Return
    End Sub
    ''' <summary>
    ''' Replaces any reader specs with a new ROSpec from mConfig and the antenna table; it is
    ''' enabled only while reading is wanted, so an Idle controller keeps the spec added but
    ''' inactive.
    ''' </summary>
    Protected Function HandleChangeAntennaSettings() As Boolean
        Dim result As Boolean = False
        If (DeleteAllSpecs()) Then
            'Then send the ROSpec and enable it
            mROSpec = BuildROSpec(mConfig)
            result = mLLRPComm.AddROSpec(mROSpec)
            If (mReadEnabled) Then
                If (result) Then
                    result = mLLRPComm.EnableROSpec(mROSpec.ROSpecID)
                End If
            End If
        Else
            ' A failed delete faults the controller here, and ProcessCommand's later attempt to
            ' enter Faulted again is then a no-op.
            ChangeState(CtrlState.Faulted)
        End If
        Return result
    End Function


    ''' <summary>
    ''' Always rebuilds the spec before enabling it, so antenna and mode changes made since the last
    ''' build are picked up.
    ''' </summary>
    Protected Function HandleEnableRead() As Boolean
        Dim result As Boolean = False
        If (DeleteAllSpecs()) Then
            'Then send the ROSpec and enable it
            mROSpec = BuildROSpec(mConfig)
            result = mLLRPComm.AddROSpec(mROSpec)
            If (result) Then
                result = mLLRPComm.EnableROSpec(mROSpec.ROSpecID)
            End If
        End If
        Return result
    End Function
    ''' <summary>
    ''' Deletes every spec, which stops inventory; it reports the delete result to ProcessCommand,
    ''' which picks Idle or Faulted from it.
    ''' </summary>
    Protected Function HandleDisableRead() As Boolean
        Dim result As Boolean = DeleteAllSpecs()
        ' Signalled even when the delete failed, so DisableReadWithWait returns promptly. As an
        ' AutoResetEvent, a signal that nobody waits for stays set until DisableReadWithWait clears
        ' it.
        mReadDisabled.Set()
        Return result
    End Function
    ''' <summary>
    ''' Subscribers run on the worker thread, so a slow handler delays the next command and report.
    ''' </summary>
    Protected Sub HandleProductTags(ByVal TagList As List(Of TagActivity))
        RaiseEvent TagsObserved(Me, TagList)
    End Sub
    Protected Sub OnTagRead(ByVal TagAct As TagActivity)
    End Sub
    ''' <summary>
    ''' Deletes all specs and releases a pending DisableReadWithWait; results of the deletes are
    ''' ignored and True is always returned.
    ''' </summary>
    Protected Function HandleCancelReadTagRequest(ByVal ReadTagReq As ReadTagRequest) As Boolean
        mLLRPComm.DeleteROSpec(0)
        mLLRPComm.DeleteAccessSpec(0)
        mReadDisabled.Set()
        Return True
    End Function
    ''' <summary>
    ''' Walks the capability parameters down to the band capabilities, casting each known type;
    ''' nothing is written out.
    ''' </summary>
    Protected Shared Sub DebugPrintReaderCapabilities(ByVal Caps As List(Of RFID.EPCglobal.LLRP.Parameter))
        For Each p In Caps
            Select Case (p.Type)
                Case RFID.EPCglobal.LLRP.ParameterType.C137_GeneralDeviceCapabilities
                    Dim p_typed As RFID.EPCglobal.LLRP.GeneralDeviceCapabilities = CType(p, RFID.EPCglobal.LLRP.GeneralDeviceCapabilities)

                Case RFID.EPCglobal.LLRP.ParameterType.C143_RegulatoryCapabilities
                    Dim typed_p As RFID.EPCglobal.LLRP.RegulatoryCapabilities = CType(p, RFID.EPCglobal.LLRP.RegulatoryCapabilities)
                    For Each sub_p In typed_p.SubParameters

                        Select Case (sub_p.Type)
                            Case RFID.EPCglobal.LLRP.ParameterType.C144_UHFBandCapabilities
                                Dim typed_sub_p As RFID.EPCglobal.LLRP.UHFBandCapabilities = CType(sub_p, RFID.EPCglobal.LLRP.UHFBandCapabilities)

                        End Select
                    Next

                Case RFID.EPCglobal.LLRP.ParameterType.C327_C1G2LLRPCapabilities
                    Dim p_typed As RFID.EPCglobal.LLRP.C1G2LLRPCapabilities = CType(p, RFID.EPCglobal.LLRP.C1G2LLRPCapabilities)

                Case RFID.EPCglobal.LLRP.ParameterType.C142_LLRPCapabilities

            End Select
        Next
        Return
    End Sub
    ''' <summary>
    ''' Registers the vendor parameter and message factories once, before any instance is created or
    ''' a shared member is used.
    ''' </summary>
    Shared Sub New()
        RenleTro.RFID.Impinj.LLRP.ParameterFactory.Register()
        RenleTro.RFID.Impinj.LLRP.MessageFactory.Register()
    End Sub

End Class
End Namespace
