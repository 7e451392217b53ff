' Keeps a duplex service client connected on a background thread and offers a few calls over it.
' ThreadMain loops until the shutdown event fires, subscribing while the client isn't open,
' raising ConnectionStatusChanged on each change, and calling GetVersion when a wait times out
' while connected. DisconnectClient clears uiClient and sets m_TriggerConnect, which the loop
' answers by building a fresh client on the shared instance context.
Imports System
Imports System.Collections.Generic
Imports System.ServiceModel
Imports System.Threading
Imports RenleTro
Imports RenleTro.JSON
Imports RenleTro.Logger
Imports RenleTro.GS1
Imports RenleTro.RFID.EPCglobal
Imports RenleTro.Threading

Public Class CoreUIClientControl
	Inherits ThreadManager

	Private EndPointName As String = "CoreUEndPoint"

	Private Const PingInterval As Integer = 15000

	Private Const UIUpdateMS_5Sec As Integer = 5000
	Private Const UIUpdateMS_1Hr As Integer = 3600000
	Private Const UIUpdateMS_24Hr As Integer = 86400000

	''' <summary>
	''' Time in ms the client must stay down before a connect attempt. ThreadMain sets it to 1,
	''' which leaves the pacing to the WaitAny timeout.
	''' </summary>
	Private m_LoopTime As Integer = UIUpdateMS_5Sec

	Private m_TriggerConnect As ManualResetEvent = New ManualResetEvent(False)

	'Instance context for client returned by handler
	Private CoreInstanceContext As InstanceContext

	'Client obj passed into constructor
	Private uiClient As CoreUIClient
	Private EndPointAddress As Uri

	Private _UpdateStationResults As String
	Private m_CurrentStation As StationMaster
	Private m_CachedError As ErrorCode = ErrorCode.Success
	Private _UpdateDBResults As String = ""


	Private mTimeLastUpdate As DateTime
	Private mTimeLastCheck As DateTime

	Public Event ConnectionStatusChanged As ConnectionStatusChangedDelegate

	Private m_EvtConnect As ManualResetEvent
	Private m_EvtDisconnect As ManualResetEvent


	Public Overrides ReadOnly Property Name As String
		Get
			Return "CoreUIClientControl"
		End Get
	End Property

	''' <summary>
	''' True only while a client exists and its channel is Opened, so it reads False between
	''' DisconnectClient and the next Subscribe.
	''' </summary>
	Public ReadOnly Property IsConnected As Boolean
		Get
			Return (uiClient IsNot Nothing AndAlso uiClient.State = CommunicationState.Opened)
		End Get
	End Property

	Public Sub New(EndPointName As String)
		Me.EndPointName = EndPointName
		m_EvtConnect = New ManualResetEvent(False)
		m_EvtDisconnect = New ManualResetEvent(False)
		' Built once and reused for every client the thread recreates, so callbacks keep reaching
		' this one handler.
		CoreInstanceContext = New InstanceContext(New CoreUICallbackHandler())
		uiClient = New CoreUIClient(CoreInstanceContext, EndPointName)
	End Sub


	Protected Sub Connect()
	End Sub

	Public Function GetAllStations() As List(Of StationInfo)
		Try
			If Me.IsConnected = True Then
				Return uiClient.GetAllStations
			End If

		Catch ex As Exception

		End Try

		Return New List(Of StationInfo)
	End Function
	''' <summary>
	''' Unlike the other wrappers this has no connection check or catch, so any failure reaches the
	''' caller.
	''' </summary>
	Public Sub UpdateDBConfig(DataSource As String, catalog As String, UID As String, pw As String, IntegratedSec As String)

		AppLogger.LogMsgUncond(LogLevel.Info, "CoreUIClientControl.UpdateDBConfig - Updating DB config..")
		uiClient.UpdateDBConfig(DataSource, catalog, UID, pw, IntegratedSec)
		AppLogger.LogMsgUncond(LogLevel.Info, "CoreUIClientControl.UpdateDBConfig - Updated DB config")
	End Sub

	Public Sub UpdateStationList()
		Try

			If Me.IsConnected = True Then
				uiClient.UpdateStationList()
			End If

		Catch ex As Exception

		End Try
	End Sub

	Public Function GetServiceStatuses() As List(Of ServiceStatus)
		Try
			If Me.IsConnected = True Then
				Return uiClient.GetServiceStatuses
			End If

		Catch ex As Exception
		End Try

		Return Nothing
	End Function

	Public Function SetLoggerLevel(Level As LogLevel) As Boolean
		Try
			If Me.IsConnected = True Then
				Return uiClient.SetLogLevel(Level)
			End If

		Catch ex As Exception

		End Try

		Return False
	End Function
	Protected Overrides Sub ThreadMain()
		If True Then
			mTimeLastUpdate = DateTime.Now
			mTimeLastCheck = DateTime.Now.Subtract(New TimeSpan(0, 0, 10))
			Dim wHndls() As WaitHandle = {m_EvtDisconnect, m_TriggerConnect, ShutdownEvent}
			Dim fShutdown As Boolean = False
			Dim fWasConnected As Boolean = False
			Dim iWaitHandle As Integer = UIUpdateMS_5Sec
			Dim sw As New Stopwatch()

			m_LoopTime = 1
			sw.Start()

			Do
				Try
					If ShutdownEvent.WaitOne(100, False) = True Then
						fShutdown = True

					Else
						If m_TriggerConnect.WaitOne(0, False) = True Then
							DisconnectClient()

							' Reset must follow DisconnectClient because that method sets the
							' trigger itself. The other order would leave the trigger set and
							' rebuild the client on every pass.
							m_TriggerConnect.Reset()
							RaiseEvent ConnectionStatusChanged(Me, False)
							uiClient = New CoreUIClient(CoreInstanceContext, EndPointName)
							sw = Stopwatch.StartNew()
						End If


						If (IsConnected <> True) Then
							If (fWasConnected = True) Then
								sw = Stopwatch.StartNew()
								RaiseEvent ConnectionStatusChanged(Me, False)
								fWasConnected = False
							End If

							' After a failed Subscribe, DisconnectClient sets the trigger and
							' WaitAny returns at once. The next pass builds a new client and
							' restarts sw, and a later pass retries.
							If (sw.ElapsedMilliseconds > m_LoopTime) Then
								sw.Reset()
								Dim fConnected As Boolean = TryConnect()

								If (fConnected <> True) Then
									sw = Stopwatch.StartNew()
								Else
									fWasConnected = True
									RaiseEvent ConnectionStatusChanged(Me, True)
								End If
							End If
						Else
							iWaitHandle = PingInterval
						End If

						Dim handleSig = WaitHandle.WaitAny(wHndls, iWaitHandle, False)

						' A timeout means no handle fired. If the GetVersion call throws, the
						' catch logs it, and a faulted channel reads as disconnected on the next
						' pass.
						If (handleSig = WaitHandle.WaitTimeout AndAlso IsConnected = True) Then
							uiClient.GetVersion()

						End If
					End If

				Catch ex As Exception
					AppLogger.LogMsg(LogLevel.Severe, "CoreUIClientControl - Managed exception in main loop: {0}", ex)

				End Try
			Loop Until fShutdown = True

			DisconnectClient()
		End If
	End Sub


	Private Function TryConnect() As Boolean
		Try
			' The first call on a new client also opens its channel, so a failure here covers both
			' opening and subscribing.
			uiClient.Subscribe()
			Return True
		Catch ex As Exception
			DisconnectClient()
		End Try

		Return False
	End Function

	Private Sub DisconnectClient()
		Try

			If Me.uiClient IsNot Nothing Then

				' A faulted channel throws on Close, so it is aborted instead. Unsubscribe goes
				' out only while the channel is Opened.
				If uiClient.State <> CommunicationState.Faulted Then

					If IsConnected = True Then
						uiClient.Unsubscribe()
					End If

					uiClient.Close()
				Else
					uiClient.Abort()
				End If
			End If

		Catch ex As Exception
			uiClient.Abort()
		Finally
			Me.uiClient = Nothing
		End Try

		m_TriggerConnect.Set()
	End Sub

	Public Delegate Sub ConnectionStatusChangedDelegate(sender As Object, IsConnected As Boolean)


End Class
