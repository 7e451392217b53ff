' Drives a full-screen check station that takes a container barcode, fetches the matching order
' from the core service, counts RFID tags seen by an LLRP reader against that order, and posts the
' picked items back to the core. Barcodes from the scanner engine, the Enter key and the lookup
' button all pass through BarcodeHandler to ProcessBarcode, which acts only in the OrderLookup
' state. ChangeState runs OnStateExit for the old state and then OnStateEntry for the new one.
' Entering ScanOrder turns the reader on and leaving it turns the reader off, so tag batches reach
' ProcessTagEntry once an order and a pallet group have been loaded. Device and core callbacks
' arrive off the UI thread and re-post themselves with BeginInvoke before they touch any control.
' The core client is built only after the reader first connects, because the key it needs comes
' from the reader.
Imports RenleTro.Threading
Imports RenleTro.Logger
Imports RenleTro.RenroVo.Sydarel.Core
Imports RenleTro.Windows.Forms
Imports System.Text.RegularExpressions
Imports RenleTro.Zebra.BarcodeEngine
Imports RenleTro.RFID.Impinj
Imports RenleTro.RFID.EPCglobal
Imports RenleTro.RFID.EPCglobal.TDS
Imports RenleTro.RFID.Impinj.Tags
Imports RenleTro.Communications
Imports System.IO
Imports System.Windows.Automation


Namespace RenroVo.Sydarel.OrderCheck
Public Class frmMain

#Region " CONSTANTS "
    ''' <summary>
    ''' Accepts exactly 20 digits whose first seven are one of two fixed prefixes, anchored at both
    ''' ends. Example: 00374471234567890123 matches, but the same value with a trailing space fails,
    ''' and so does 0037447123, which has only ten digits. The same pattern drives both the lookup
    ''' button's enabled state through the validator and the check in ProcessBarcode.
    ''' </summary>
    Const SuperSerialSpec = "^((0037447[0-9]{13})|(9999999[0-9]{13}))$"
#End Region

#Region " Main Form Variables "
    ''' <summary>
    ''' Single engine instance. Its events are attached in StartTheBarcodeEngine and detached in
    ''' StopTheBarcodeEngine.
    ''' </summary>
    Private BarcodeEngine As BarcodeEngine
    ''' <summary>
    ''' The one scanner that the enable and disable helpers act on. When several scanners are
    ''' connected at startup, it ends up holding the last one enumerated. A disconnect event from
    ''' any scanner sets it back to Nothing.
    ''' </summary>
    Private BarcodeScanner As scanner = Nothing

    ''' <summary>
    ''' Created in OnLoad. Its connection events drive the move out of Startup or Fault, and
    ''' ScanOrder entry and exit switch its reading on and off.
    ''' </summary>
    Private ReaderControl As LLRPControl
    ''' <summary>
    ''' Stays Nothing until the reader first reports a connection. Code that calls it directly
    ''' assumes that connection has already happened.
    ''' </summary>
    Private Core As CoreClientControl
    ''' <summary>
    ''' Checks txtBarcode against SuperSerialSpec. Its result only sets whether btnLookUp is
    ''' enabled.
    ''' </summary>
    Private validator As FormValidator

    ''' <summary>
    ''' Both fields start at Startup. PreviousState is written only by ChangeState and is read on
    ''' ScanOrder entry to decide whether the reader filter is cleared.
    ''' </summary>
    Private CurrentState As RunState = frmMain.RunState.Startup
    Private PreviousState As RunState = frmMain.RunState.Startup
    ''' <summary>
    ''' Set in ProcessBarcode and cleared on OrderLookup entry. ProcessTagEntry and the rescan and
    ''' confirm handlers dereference it without a check.
    ''' </summary>
    Private CurrentOrder As SydarelOrder = Nothing
    ''' <summary>
    ''' ExpectedQty comes from the core's RFID count for the order. ScannedQty counts only the tags
    ''' that AddTag accepted with result 1. btnConfirmPick compares the two.
    ''' </summary>
    Private ExpectedQty As Integer = 0
    Private ScannedQty As Integer = 0
    ''' <summary>
    ''' Recreated empty when an order is loaded, and rebuilt from the pallet group's line items on
    ''' confirm.
    ''' </summary>
    Private CurrentGalaxyOrder As GalaxyOrder = Nothing

    ''' <summary>
    ''' Holds the tag observations for the current order. It is created with the order in
    ''' ProcessBarcode and is never reset to Nothing in this form, so SetInvalidTagColor needs an
    ''' order to have been loaded before it first runs.
    ''' </summary>
    Private CurrentPalletGroup As PalletGroup = Nothing

    ''' <summary>
    ''' Maps the item key returned by AddTag to that item's row index in dgvCartContents, so
    ''' repeated tags for one item update a single row. Rows are never removed one by one. Each grid
    ''' clear is matched by a clear of this list before the list is used again.
    ''' </summary>
    Private ItemToDGVIndex As SortedList(Of String, Integer) = New SortedList(Of String, Integer)

    ''' <summary>
    ''' Optional serial link that receives a copy of every barcode. It is Nothing when the repeater
    ''' is disabled or has been stopped.
    ''' </summary>
    Private GalaxyRFManager As SerialConnection

#End Region

#Region " Form Initialization / Closing "

    ''' <summary>
    ''' Goes full screen and hides the tab headers, so pages change only when OnStateEntry sets
    ''' XtraTabControl1.SelectedTabPage.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Call Bootstrap.LauncherApplication.MakeFullScreen(Me)
        XtraTabControl1.ShowTabHeader = DevExpress.Utils.DefaultBoolean.False
        bsiVersion.Caption = "Version: " & My.Application.Info.Version.ToString

    End Sub

    ''' <summary>
    ''' Startup runs in this order: status bar, clock timer, validator, barcode engine, repeater,
    ''' then the reader. All steps share one Try, so an exception in any step skips every later one
    ''' and is only logged. The form then stays on the startup page until a connection event changes
    ''' state.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        Try
            ' This loads the skin by forcing the parent automation element's creation.
            '   Otherwise, the sub forms do not get the skin applied to them.
            AutomationElement.FromHandle(Me.Handle)
            ' set the logging level
            SetLoggingLevel()
            ' Shows the status of the RFID engine
            Call SetStatusRFID()
            ' shows the configuration state for the barcode engine
            Call SetStatusBarcode()
            ' Shows the status of the core
            Call SetStatusCore()
            ' Shows the current date and time.
            Call SetCurrentTime()
            ' Begin periodic updates.
            tmrPeriodic.Interval = 500
            ' A WinForms timer with a 500 ms interval, so the clock caption is at most about half
            ' a second stale.
            tmrPeriodic.Enabled = True
            'Start form validator
            validator = New FormValidator
            AddHandler validator.ControlValidated, AddressOf validator_ControlValidated
            validator.AddCustomRegEx(txtBarcode, "", SuperSerialSpec, True)
            ' disable the lookup button
            btnLookUp.Enabled = False
            ' Setup and start the barcode engine
            Call StartTheBarcodeEngine()
            ' Start the repeater
            Call StartTheRepeater()
            ' Setup and start the LLRP control.
            AppLogger.LogMsg(RenleTro.Logger.LogLevel.Note, "Activating the reader interface")
            ' The reader gets all four antenna ports set with a clear-then-set sequence before
            ' Start. The options handler replays the same sequence after its dialog closes, so the
            ' two places must change together.
            ReaderControl = New LLRPControl(App.Configuration.ReaderIPAdrs)
            ReaderControl.ClearAntennaConfiguration()
            ReaderControl.SetAntennaConfiguration(1, App.Configuration.Antenna1Enabled, App.Configuration.Antenna1TxPower, App.Configuration.Antenna1RxSens)
            ReaderControl.SetAntennaConfiguration(2, App.Configuration.Antenna2Enabled, App.Configuration.Antenna2TxPower, App.Configuration.Antenna2RxSens)
            ReaderControl.SetAntennaConfiguration(3, App.Configuration.Antenna3Enabled, App.Configuration.Antenna3TxPower, App.Configuration.Antenna3RxSens)
            ReaderControl.SetAntennaConfiguration(4, App.Configuration.Antenna4Enabled, App.Configuration.Antenna4TxPower, App.Configuration.Antenna4RxSens)

            ' The handlers are attached before Start so that events raised once the reader starts
            ' reach this form. ConnectionStatusChanged is what later creates the core client and
            ' leaves Startup.
            AddHandler ReaderControl.ConnectionStatusChanged, AddressOf ReaderControl_ConnectionStatusChanged
            AddHandler ReaderControl.TagsObserved, AddressOf ReaderControl_TagsObserved
            ReaderControl.Start()
            AppLogger.LogMsg(RenleTro.Logger.LogLevel.Note, "Activation of the LLRP Service returned")
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "Exception in application startup: {0}", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Re-reads validity from the validator instead of using the passed value, so the button always
    ''' follows txtBarcode whichever control raised the event.
    ''' </summary>
    Private Sub validator_ControlValidated(sender As Control, value As Boolean)
        btnLookUp.Enabled = validator.IsControlValid(txtBarcode)
    End Sub
    ' called when the form is closed.
    Protected Overrides Sub OnFormClosed(e As System.Windows.Forms.FormClosedEventArgs)
        MyBase.OnFormClosed(e)
    End Sub

    ' called when the form is closing; stops the devices and threads
    Protected Overrides Sub OnFormClosing(e As System.Windows.Forms.FormClosingEventArgs)
        ' Shutdown order is barcode engine events and engine first, then the serial repeater, then
        ' the core and reader controls through ThreadManager. Core can still be Nothing at this
        ' point if the reader never connected.
        MyBase.OnFormClosing(e)
        Call StopTheBarcodeEngine()
        Call StopTheRepeater()
        ThreadManager.ShutdownThreads(5000, Core, ReaderControl)
    End Sub

#End Region

#Region " Key Press Events "

    ''' <summary>
    ''' Takes the same path as a hardware scan, including forwarding to the repeater.
    ''' </summary>
    Private Sub btnLookUp_Click(sender As System.Object, e As System.EventArgs) Handles btnLookUp.Click
        AppLogger.LogMsg(LogLevel.Note, "On Screen LookUp button clicked")
        Call BarcodeHandler(txtBarcode.Text)
    End Sub

    ''' <summary>
    ''' Barcode status is not part of readiness. The form leaves Startup or Fault once the reader
    ''' and the core are both connected, whether or not a scanner is present.
    ''' </summary>
    Public ReadOnly Property AppReady As Boolean
        Get
            Return (RFIDReady = True AndAlso CoreConnected = True)
        End Get
    End Property

    ''' <summary>
    ''' Null-guarded because the reader control is created in OnLoad and the core only after the
    ''' first reader connection.
    ''' </summary>
    Public ReadOnly Property RFIDReady As Boolean
        Get
            If ReaderControl Is Nothing Then Return False

            Return ReaderControl.IsConnected

        End Get
    End Property
    Public ReadOnly Property CoreConnected As Boolean
        Get
            If Core Is Nothing Then Return False

            Return Core.IsConnected

        End Get
    End Property

    ''' <summary>
    ''' Reflects only whether a scanner is currently held. SetStatusBarcode instead uses the
    ''' engine's count of connected scanners.
    ''' </summary>
    Public ReadOnly Property BarcodeConnected As Boolean
        Get
            Return (BarcodeScanner IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' All three conditions must hold. A repeater whose Connect failed in StartTheRepeater leaves
    ''' this False, and barcodes are then processed without being forwarded.
    ''' </summary>
    Private ReadOnly Property IsUsingBarcodeRepeater As Boolean
        Get
            Return GalaxyRFManager IsNot Nothing AndAlso
                GalaxyRFManager.IsConnected AndAlso
                App.Configuration.BarcodeRepeaterEnabled
        End Get
    End Property

    ''' <summary>
    ''' Opens the configured COM port at 9600 baud, 8 data bits, no parity and one stop bit. If
    ''' Connect throws, the failure is logged and GalaxyRFManager keeps the unconnected instance. If
    ''' the constructor throws, the field stays as it was.
    ''' </summary>
    Private Sub StartTheRepeater()
        If App.Configuration.BarcodeRepeaterEnabled Then
            Try
                GalaxyRFManager = New SerialConnection(App.Configuration.BarcodeRepeaterComPort, 9600, System.IO.Ports.Parity.None, 8, System.IO.Ports.StopBits.One)
                GalaxyRFManager.Connect()
            Catch ex As Exception
                AppLogger.LogMsg(LogLevel.Error, "Exception on Galaxy RF Manager Startup: {0}", ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Disconnects and disposes before dropping the reference. When nothing is open it does
    ''' nothing, so the options handler can call it unconditionally.
    ''' </summary>
    Private Sub StopTheRepeater()
        If GalaxyRFManager IsNot Nothing Then
            GalaxyRFManager.Disconnect()
            GalaxyRFManager.Dispose()
            GalaxyRFManager = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Start the barcode engine
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub StartTheBarcodeEngine()

        ' Handlers are attached after Open. Each connected scanner in turn becomes BarcodeScanner
        ' and is enabled, so every scanner receives ScanEnable but only the last one stays
        ' referenced. With no scanners connected, the status bar keeps its OnLoad value, and a
        ' later connection event fills BarcodeScanner.
        Try
            ' start the barcode engine
            BarcodeEngine = New BarcodeEngine
            BarcodeEngine.Open()
            ' attached to connected and disconnect changed events
            AddHandler BarcodeEngine.ScannerConnectionChange, AddressOf BarcodeEngine_ScannerConnectionChange
            AddHandler BarcodeEngine.BarcodeRead, AddressOf BarcodeEngine_BarcodeRead
            ' check if there are any scanners connected
            If BarcodeEngine.NumberOfConnectedScanners > 0 Then
                ' set up each connected scanner
                For Each connectedScanner As scanner In BarcodeEngine.ConnectedScanners
                    BarcodeScanner = connectedScanner
                    ' set it up to be used
                    EnableTheBarcodeScanner()
                Next
                ' show that the scanners are connected
                Call SetStatusBarcode()

            End If
        Catch ex As Exception
            AppLogger.LogMsg(RenleTro.Logger.LogLevel.Error, "{0}: Exception on {1}: {2}", Me.Name, "StartupBarcodeEngine", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Stop the barcode engine
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub StopTheBarcodeEngine()
        ' If the engine was never created, RemoveHandler throws on the Nothing reference. That
        ' error and any close failure are logged and swallowed, so form closing carries on to the
        ' repeater and thread shutdown.
        Try
            RemoveHandler BarcodeEngine.ScannerConnectionChange, AddressOf BarcodeEngine_ScannerConnectionChange
            RemoveHandler BarcodeEngine.BarcodeRead, AddressOf BarcodeEngine_BarcodeRead
            BarcodeEngine.Close()
        Catch ex As Exception
            AppLogger.LogMsg(RenleTro.Logger.LogLevel.Error, "{0}: Exception on {1}: {2}", Me.Name, "CleanupBarcodeEngine", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Engine callbacks come from another thread. BeginInvoke re-enters this method on the UI
    ''' thread with the same arguments and returns at once, so the engine is never blocked. The data
    ''' is trimmed before use, so surrounding whitespace from the scanner cannot defeat the anchored
    ''' SuperSerialSpec match.
    ''' </summary>
    Private Sub BarcodeEngine_BarcodeRead(scanner As scanner, ScanData As BarcodeScanData)
        If Me.InvokeRequired = True Then
            BeginInvoke(
                New BarcodeEngine.BarcodeReadDelegate(AddressOf BarcodeEngine_BarcodeRead),
                {scanner, ScanData})
            Exit Sub
        End If
        ' push the barcode into the interface
        BarcodeHandler(ScanData.BarcodeData.Trim)
    End Sub

    ''' <summary>
    ''' A disconnect from any scanner sets BarcodeScanner to Nothing. After that, the enable and
    ''' disable helpers do nothing until a connect event supplies a scanner again. The log call
    ''' reads the scanner's details from the event argument, so it works for both connects and
    ''' disconnects.
    ''' </summary>
    Private Sub BarcodeEngine_ScannerConnectionChange(scanner As scanner, IsConnected As Boolean)
        If Me.InvokeRequired = True Then
            BeginInvoke(
                New BarcodeEngine.ScannerConnectionChangeDelegate(AddressOf BarcodeEngine_ScannerConnectionChange),
                {scanner, IsConnected})
            Exit Sub
        End If
        ' check if the scanner was connected
        If IsConnected = True Then
            BarcodeScanner = scanner
        Else
            BarcodeScanner = Nothing
        End If
        ' show that the scanners are connected
        Call SetStatusBarcode()
        ' report the connections
        AppLogger.LogMsg(RenleTro.Logger.LogLevel.Note, "Scanner {0} is {3};  Model: {1}  Serial: {2}", scanner.ScannerId, scanner.ModelNumber, scanner.SerialNumber, IIf(IsConnected = True, "CONNECTED", "DISCONNECTED"))
    End Sub

    ''' <summary>
    ''' Called before each modal message box in this form and paired with EnableTheBarcodeScanner
    ''' after it. Trigger decides only whether ScanDisable is sent; the virtual trigger actions are
    ''' sent either way. For a cascaded scanner, only the first entry of cascadedScanners is
    ''' handled. Errors are logged, not thrown, so callers can go straight on to the dialog.
    ''' </summary>
    Private Sub DisableTheBarcodeScanner(Optional ByVal Trigger As Boolean = True)
        Try
            If BarcodeScanner IsNot Nothing Then
                If BarcodeScanner.IsCascaded = False Then
                    ' Disable the main scanner
                    If Trigger = True Then BarcodeEngine.ScanDisable(BarcodeScanner.ScannerId)
                    BarcodeEngine.SetAction(BarcodeScanner.ScannerId, ActionCommand.SE4750_VirtualTriggerPull)
                    BarcodeEngine.SetAction(BarcodeScanner.ScannerId, ActionCommand.VirtualTriggerRelease)

                Else
                    ' disable both main and cascaded scanners
                    If Trigger = True Then BarcodeEngine.ScanDisable(BarcodeScanner.ScannerId)
                    BarcodeEngine.SetAction(BarcodeScanner.ScannerId, ActionCommand.SE4750_VirtualTriggerPull)
                    BarcodeEngine.SetAction(BarcodeScanner.cascadedScanners(0).ScannerId, ActionCommand.SE4750_VirtualTriggerPull)
                    BarcodeEngine.SetAction(BarcodeScanner.cascadedScanners(0).ScannerId, ActionCommand.VirtualTriggerRelease)

                End If
            End If

        Catch ex As Exception
            AppLogger.LogMsg(RenleTro.Logger.LogLevel.Error, "{0}: Exception on DisableTheBarcodeScanner: {1}", Me.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the disable helper: ScanEnable plus a virtual trigger release on the main scanner
    ''' and, when cascaded, on cascadedScanners(0). Does nothing when BarcodeScanner is Nothing.
    ''' </summary>
    Private Sub EnableTheBarcodeScanner()
        Try
            If BarcodeScanner IsNot Nothing Then
                If BarcodeScanner.IsCascaded = False Then
                    ' Enable the main scanner
                    BarcodeEngine.ScanEnable(BarcodeScanner.ScannerId)
                    BarcodeEngine.SetAction(BarcodeScanner.ScannerId, ActionCommand.SE4750_VirtualTriggerRelease)
                Else
                    ' enable both main and cascaded scanners
                    BarcodeEngine.ScanEnable(BarcodeScanner.ScannerId)
                    BarcodeEngine.SetAction(BarcodeScanner.ScannerId, ActionCommand.SE4750_VirtualTriggerRelease)
                    BarcodeEngine.SetAction(BarcodeScanner.cascadedScanners(0).ScannerId, ActionCommand.SE4750_VirtualTriggerRelease)
                End If
            End If
        Catch ex As Exception
            AppLogger.LogMsg(RenleTro.Logger.LogLevel.Error, "{0}: Exception on EnableTheBarcodeScanner: {1}", Me.Name, ex.Message)
        End Try
    End Sub

#End Region

#Region " Load Options On Start Up "

    ''' <summary>
    ''' Replaces all loggers with a single file logger. Its level is Error normally and Note when
    ''' verbose logging is configured.
    ''' </summary>
    Public Sub SetLoggingLevel()
        Dim LoggingConfigCurrentLevel As LogLevel = LogLevel.Error
        AppLogger.Clear()
        ' start with a file logger
        If App.Configuration.VerboseLoggingEnabled = True Then LoggingConfigCurrentLevel = LogLevel.Note
        AppLogger.Add(New FileLogger(LoggingConfigCurrentLevel))
    End Sub

#End Region

#Region " Main State Machine "
    ''' <summary>
    ''' Run States for the Main Form
    ''' </summary>
    ''' <remarks></remarks>
    Protected Enum RunState
        ''' <summary>
        ''' Startup and Fault both show the startup page. Only ScanOrder has entry and exit work on
        ''' the reader, and only OrderLookup has entry resets and an exit action.
        ''' </summary>
        Startup
        OrderLookup
        ScanOrder
        PauseOrder
        VerifyPick
        Fault
    End Enum

    ' Selects the Appropriate Tab to Show
    Protected Function GetTabControlPageForState(ByVal State As RunState) As DevExpress.XtraTab.XtraTabPage
        ' Fault shares the startup page with Startup. Any value outside the enum falls through to
        ' Nothing.
        Select Case State
            Case RunState.Startup
                Return tabStartup
            Case RunState.OrderLookup
                Return tabEnterOrderNumber
            Case RunState.ScanOrder
                Return tabScanOrder
            Case RunState.PauseOrder
                Return tabPausePallet
            Case RunState.VerifyPick
                Return tabVerifyPick
            Case RunState.Fault
                Return tabStartup
        End Select
        Return Nothing
    End Function

    ' Control the change of state
    Protected Sub ChangeState(ByVal NewState As RunState)
        ' Order matters here. Exit actions run while CurrentState still holds the old state,
        ' PreviousState is captured before the switch, and entry actions then see both values.
        ' Re-entering the same state still runs exit and entry, so ChangeState(ScanOrder) while
        ' already scanning disables the reader and re-enables it with the filter kept.
        Try
            OnStateExit(CurrentState)
            PreviousState = CurrentState
            CurrentState = NewState
            OnStateEntry(CurrentState)
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Fatal, "Exception in ChangeState: {0}", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the entry actions, then switches the page at the end. Exceptions are logged as Fatal
    ''' and swallowed, so a failing reader call leaves CurrentState on the new value but the visible
    ''' page unchanged.
    ''' </summary>
    Protected Sub OnStateEntry(ByVal EnteringState As RunState)
        Try
            AppLogger.LogMsg(LogLevel.Note, "OnStateEntry: {0}", EnteringState.ToString)
            Select Case EnteringState
                Case RunState.OrderLookup
                    ' Entering lookup discards the previous order and the row map. The grid rows
                    ' themselves are cleared later, when the next order is loaded.
                    CurrentOrder = Nothing
                    CurrentGalaxyOrder = Nothing
                    ItemToDGVIndex.Clear()
                    lblNonRFIDOrder.Visible = False
                    txtBarcode.Text = String.Empty
                    tabEnterOrderNumber.Show()
                    ActiveControl = txtBarcode
                    txtBarcode.Focus()
                    txtBarcode.SelectAll()
                    lblInvalidTagCount.Text = "0"

                    ScannedQty = 0
                    ' lblScannedQty.Tag holds the format pattern and the count fills it. The same
                    ' pattern is reused wherever the count changes.
                    lblScannedQty.Text = String.Format(lblScannedQty.Tag.ToString, ScannedQty.ToString)

                Case RunState.ScanOrder
                    ' Coming from OrderLookup means a new order, so ClearFilter is used. Any other
                    ' origin (PauseOrder, VerifyPick or ScanOrder itself) resumes with
                    ' FilterNoClear. Example: lookup then scan clears the filter; scan, then
                    ' pause, then scan keeps it.
                    If PreviousState = RunState.OrderLookup Then
                        AppLogger.LogMsg(LogLevel.Note, "Booting the main read option")
                        ' start the reader in the read from the main loop
                        ReaderControl.EnableRead(LLRPControl.InventoryFilterType.ClearFilter)
                        AppLogger.LogMsg(LogLevel.Note, "Reader enabled")
                    Else
                        AppLogger.LogMsg(LogLevel.Note, "Booting the main read pause option")
                        ' restart the reader
                        ReaderControl.EnableRead(LLRPControl.InventoryFilterType.FilterNoClear)
                        AppLogger.LogMsg(LogLevel.Note, "Reader enabled")
                    End If

                Case RunState.Startup
                    ' do nothing
                Case RunState.PauseOrder
                    'do nothing

                Case RunState.VerifyPick
                    'do nothing

                Case RunState.Fault
                    'do nothing
            End Select
            XtraTabControl1.SelectedTabPage = GetTabControlPageForState(CurrentState)
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Fatal, "Exception in ChangeState-OnStateEntry: {0}", ex)
        End Try
    End Sub

    Protected Sub OnStateExit(ByVal ExitingState As RunState)
        Try

            ' Leaving ScanOrder for any state, including Fault after a lost connection, stops
            ' reading, so tag batches stop while no scanning page is shown.
            Select Case ExitingState
                Case RunState.OrderLookup
                    ' Zeroes the count on leaving lookup. OnStateEntry for lookup zeroes it too,
                    ' so each order starts ScannedQty at 0 whatever path led there.
                    ScannedQty = 0
                Case RunState.ScanOrder
                    AppLogger.LogMsg(LogLevel.Note, "Closing the main read loop")
                    ReaderControl.DisableRead()
                    AppLogger.LogMsg(LogLevel.Note, "main loop disabled")
                Case RunState.Startup
                    'do nothing
                Case RunState.PauseOrder
                    'do nothing

                Case RunState.VerifyPick
                    'do nothing

                Case RunState.Fault
                    'do nothing
            End Select
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Fatal, "Exception in OnStateExit: {0}", ex)
        End Try
    End Sub

#End Region

#Region " Process the Barcode Once Data was Obtained "

    ''' <summary>
    ''' Only OrderLookup reacts; in other states the barcode is ignored here, although
    ''' BarcodeHandler has already forwarded it to the repeater. The flow is: pattern check, then
    ''' Order_Exists. An existing container needs a Yes and a successful delete before the order is
    ''' requested. GetOrderInformation then loads the order and moves to ScanOrder.
    ''' </summary>
    Private Sub ProcessBarcode(ByVal data As String)
        AppLogger.LogMsg(LogLevel.Note, "" & data)
        Select Case CurrentState
            Case RunState.Startup
                ' do nothing
            Case RunState.OrderLookup
                If Regex.IsMatch(data, SuperSerialSpec) Then
                    ' check whether the container already has data
                    Dim ExistsResult As OrderExistsResponse = Nothing
                    ' A match has 20 digits, about 1E20, well inside Decimal range, so CDec cannot
                    ' overflow here. Leading zeros are lost: 00374471234567890123 becomes
                    ' 374471234567890123. GetOrderInformation below still receives the original
                    ' string.
                    Dim ContainerID As Decimal = CDec(data)
                    ' Three outcomes: the call fails, the response is missing or flagged as an
                    ' error, or a valid answer comes back. The first two show the same message and
                    ' stop. Only a valid answer continues, and OrderExists False skips the delete
                    ' prompt entirely.
                    If Core.Order_Exists(ContainerID, ExistsResult) Then
                        If ExistsResult IsNot Nothing AndAlso Not ExistsResult.IsError Then
                            If ExistsResult.OrderExists Then
                                If BarcodeScanner IsNot Nothing Then
                                    DisableTheBarcodeScanner()
                                End If
                                If BigMessageBox.Show("",
                                               "",
                                               MessageBoxButtons.YesNo,
                                               MessageBoxIcon.Exclamation,
                                               MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                                    ' DeleteContainerData shows its own error and re-enables the
                                    ' scanner on failure, so this path only needs to stop. On
                                    ' success, the scanner is enabled again and processing falls
                                    ' through to the order request below.
                                    If Not DeleteContainerData(ContainerID) Then
                                        Exit Sub
                                    End If
                                    EnableTheBarcodeScanner()
                                Else
                                    ' Declining leaves the scanned text selected in the box, so
                                    ' the next scan or typed entry replaces it. The state stays
                                    ' OrderLookup.
                                    txtBarcode.Focus()
                                    txtBarcode.SelectAll()
                                    EnableTheBarcodeScanner()
                                    Exit Sub
                                End If
                            End If
                        Else
                            DisableTheBarcodeScanner()
                            BigMessageBox.Show("",
                                           "ReturnedDeleteProblem",
                                           MessageBoxButtons.OK,
                                           MessageBoxIcon.None,
                                           MessageBoxDefaultButton.Button1)
                            EnableTheBarcodeScanner()
                            Exit Sub
                        End If
                    Else
                        DisableTheBarcodeScanner()
                        BigMessageBox.Show("",
                                       "ReturnedDeleteProblem",
                                       MessageBoxButtons.OK,
                                       MessageBoxIcon.None,
                                       MessageBoxDefaultButton.Button1)
                        EnableTheBarcodeScanner()
                        Exit Sub
                    End If

                    ' ask the core for the order information
                    Dim OrderResult As CoreOrderResponse = Nothing
                    AppLogger.LogMsg(LogLevel.Note, "" & data)
                    ' A False return leads to the branch that flags the order as non-RFID, keeps
                    ' the scanned text in the box and shows the returned error text.
                    If Core.GetOrderInformation(data, OrderResult) Then
                        CurrentOrder = OrderResult.Order
                        ExpectedQty = OrderResult.RFID_Count
                        ' A negative RFID count is treated as unusable: an error box appears, the
                        ' text is cleared and the state stays OrderLookup. Zero is accepted, so an
                        ' order expecting 0 tags still goes on to scanning.
                        If ExpectedQty >= 0 Then
                            dgvCartContents.Rows.Clear()
                            Dim OrderNumber As String = String.Empty
                            ' When the core returns no order object, the scanned ID is shown as
                            ' the order number, and an empty order under it takes the tags.
                            If CurrentOrder Is Nothing Then
                                OrderNumber = data
                                CurrentOrder = New SydarelOrder With {.OrderNumber = data}
                            Else
                                OrderNumber = CurrentOrder.OrderNumber
                            End If
                            dgvCartContents.ClearSelection()
                            lblOrderNumber.Text = "Order #: " & OrderNumber
                            lblExpectedQty.Text = String.Format(lblExpectedQty.Tag.ToString, OrderResult.RFID_Count.ToString)
                            ' The pallet group must exist before SetInvalidTagColor and before
                            ' ChangeState turns the reader on, because both the colour refresh and
                            ' ProcessTagEntry dereference it.
                            CurrentGalaxyOrder = New GalaxyOrder
                            CurrentPalletGroup = New PalletGroup(CurrentOrder)
                            Call SetInvalidTagColor()
                            ' Coming from OrderLookup, this clears the reader filter and starts
                            ' reading (see OnStateEntry). Exiting lookup also zeroes ScannedQty.
                            ChangeState(RunState.ScanOrder)
                        Else
                            BigMessageBox.Show("",
                                           "",
                                           MessageBoxButtons.OK,
                                           MessageBoxIcon.Error,
                                           MessageBoxDefaultButton.Button1)
                            txtBarcode.Text = String.Empty
                            CurrentOrder = Nothing
                            ExpectedQty = 0
                        End If
                    Else
                        ' Lookup failure: the order fields are cleared, the text stays in the box
                        ' for correction and the state does not change.
                        CurrentOrder = Nothing
                        CurrentGalaxyOrder = Nothing
                        lblNonRFIDOrder.Visible = True
                        txtBarcode.Text = data
                        DisableTheBarcodeScanner()
                        BigMessageBox.Show(OrderResult.ErrMsg,
                                       "",
                                       MessageBoxButtons.OK,
                                       MessageBoxIcon.None,
                                       MessageBoxDefaultButton.Button1)
                        EnableTheBarcodeScanner()
                    End If
                Else
                    ' Non-matching input, such as typed text that the validator would also reject,
                    ' only shows a message between a scanner disable and enable.
                    DisableTheBarcodeScanner()
                    BigMessageBox.Show("",
                                   "",
                                   MessageBoxButtons.OK,
                                   MessageBoxIcon.None,
                                   MessageBoxDefaultButton.Button1)
                    EnableTheBarcodeScanner()
                End If
            Case RunState.ScanOrder
                ' do nothing
            Case RunState.PauseOrder
                ' do nothing
        End Select
    End Sub

    ''' <summary>
    ''' Single entry point for every barcode source. The repeater gets the text first, even in
    ''' states where ProcessBarcode ignores it or when the text fails the pattern.
    ''' </summary>
    Private Sub BarcodeHandler(ByVal data As String)
        ' pass the barcode on to the repeater
        If IsUsingBarcodeRepeater Then
            GalaxyRFManager.Send(data + "")
        End If
        ProcessBarcode(data)
    End Sub

#End Region


#Region " Core Interface "


    ''' <summary>
    ''' Builds the core client from the configured endpoint, the reader's activation key and this
    ''' build's version, wires its two events, then starts it. Called on the first reader connection
    ''' and again when the core drops while the reader is still connected.
    ''' </summary>
    Private Sub SetupCore(apiKey As String)
        Core = New CoreClientControl(App.Configuration.CoreEndPointName, apiKey, My.Application.Info.Version.ToString)
        AddHandler Core.ConnectionStatusChanged, AddressOf Core_ConnectionStatusChanged
        AddHandler Core.AuthenticationChanged, AddressOf Core_AuthenticationChanged

        Core.Start()

    End Sub
#End Region

#Region " LLRP Interface "

    ''' <summary>
    ''' Runs on the UI thread after re-posting itself. On connect it deletes any existing
    ''' ReaderInfo.keyn in the common app data folder and writes two lines: the reader's activation
    ''' key, then that key Base64-encoded from its UTF-8 bytes. It then creates the core if none
    ''' exists and leaves Startup or Fault only when both the reader and the core are up. On
    ''' disconnect it enters Fault, and that change stops reading if the form was scanning.
    ''' </summary>
    Private Sub ReaderControl_ConnectionStatusChanged(connected As Boolean)
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New LLRPControl.ConnectionStatusChangedDelegate(AddressOf ReaderControl_ConnectionStatusChanged),
                               {connected})
            Else
                SetStatusRFID()
                If connected Then

                    Dim key As String = ReaderControl.ActivationKey

                    Dim encoded As String = System.Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(key))
                    Dim pathName As String = Path.Combine(App.CommonAppDataPath, "ReaderInfo.keyn")
                    If File.Exists(pathName) Then
                        File.Delete(pathName)
                    End If
                    Dim configOutput As StreamWriter = New StreamWriter(pathName)
                    configOutput.WriteLine(key)
                    configOutput.WriteLine(encoded)
                    configOutput.Flush()
                    configOutput.Close()
                    configOutput.Dispose()
                    If Core Is Nothing Then
                        SetupCore(ReaderControl.ActivationKey)
                    End If
                    ' If the core is not yet connected here, the later authentication event runs
                    ' the same check and makes the transition.
                    If AppReady = True And (CurrentState = RunState.Fault Or CurrentState = RunState.Startup) Then
                        ChangeState(RunState.OrderLookup)
                    End If
                Else
                    ChangeState(RunState.Fault)
                End If
            End If

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "Error Processing LLRP Connection Status: {0}", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Tags are processed on the UI thread. BeginInvoke queues each batch, so batches are handled
    ''' in the order they were posted and the reader thread is not blocked.
    ''' </summary>
    Private Sub ReaderControl_TagsObserved(ByVal sender As Object, ByVal tags As List(Of LLRPControl.TagActivity))
        If Me.InvokeRequired Then
            Me.BeginInvoke(New LLRPControl.TagsObservedDelegate(AddressOf ReaderControl_TagsObserved),
                           {sender, tags})
        Else
            ProcessTagEntry(tags)
        End If
    End Sub

    ''' <summary>
    ''' A non-error authentication repeats the readiness check. Whichever of reader connect and core
    ''' authentication completes second moves the form to OrderLookup.
    ''' </summary>
    Private Sub Core_AuthenticationChanged(sender As Object, AuthInfo As CoreAuthResponse)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New CoreClientControl.AuthenticationChangedDelegate(AddressOf Core_AuthenticationChanged),
                           {sender, AuthInfo})
        Else
            Call SetStatusCore()
            If AuthInfo.IsError = False Then
                If AppReady = True And (CurrentState = RunState.Fault Or CurrentState = RunState.Startup) Then
                    ChangeState(RunState.OrderLookup)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' When the core is lost, the form enters Fault. If the reader is still connected, the client
    ''' is shut down and replaced with a new one built from the same activation key, and that
    ''' client's events can later bring the form back to OrderLookup.
    ''' </summary>
    Private Sub Core_ConnectionStatusChanged(sender As Object, connected As Boolean)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New CoreClientControl.ConnectionStatusChangedDelegate(AddressOf Core_ConnectionStatusChanged),
                           {sender, connected})
        Else
            Call SetStatusCore()
            If connected = False Then
                ChangeState(RunState.Fault)
                If ReaderControl.IsConnected Then
                    Core.Shutdown()
                    Core = Nothing
                    SetupCore(ReaderControl.ActivationKey)
                End If
            End If
        End If
    End Sub
#End Region

#Region " Update The Current Time Every Second "

    ''' <summary>
    ''' Every second update the current time.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' This event is wired up in the designer.
    ''' </remarks>
    Private Sub tmrPeriodic_Tick(sender As Object, e As System.EventArgs) Handles tmrPeriodic.Tick
        Call SetCurrentTime()
    End Sub

    ''' <summary>
    ''' One-shot timer: a successful container delete starts it, and its first tick switches it off
    ''' and blanks the success message. The label's visibility is not changed here.
    ''' </summary>
    Private Sub tmrNonRFIDLabel_Tick(sender As Object, e As System.EventArgs) Handles tmrNonRFIDLabel.Tick
        tmrNonRFIDLabel.Enabled = False
        lblNonRFIDOrder.Text = String.Empty
    End Sub

#End Region

#Region " Add Tags to the Grid "

    ' updates the color of the Data Grid View Rows
    Private Sub SetDGVRowColors(dgvRow As DataGridViewRow, BackColor As Drawing.Color, ForeColor As Drawing.Color,
                                SelectedBackColor As Drawing.Color, SelectedForeColor As Drawing.Color)
        dgvRow.DefaultCellStyle.BackColor = BackColor
        dgvRow.DefaultCellStyle.ForeColor = ForeColor
        dgvRow.DefaultCellStyle.SelectionBackColor = SelectedBackColor
        dgvRow.DefaultCellStyle.SelectionForeColor = SelectedForeColor
    End Sub

    ''' <summary>
    ''' For each observed tag: try the SGTIN-96 conversion, build a TagObservation stamped with the
    ''' current order number, and hand it to the pallet group, whose AddTag result decides the
    ''' screen update. A tag that fails conversion gets an empty GTIN and its own modal error box,
    ''' yet is still passed to AddTag. CurrentOrder and CurrentPalletGroup are used without checks,
    ''' so tag batches must arrive only after ScanOrder entry has enabled reading.
    ''' </summary>
    Private Sub ProcessTagEntry(tags As List(Of LLRPControl.TagActivity))
        ' add all the tags with this one time
        For Each t In tags
            ' handle the tag
            Dim SGTIN96Tag As SGTIN96 = Nothing
            Dim GTIN As String = String.Empty
            Try
                ' If the conversion to SGTIN96 throws, SGTIN96Tag stays Nothing and the tag is
                ' treated as the wrong type.
                SGTIN96Tag = t.EPCTag
            Catch
                ' The log line reads the EPC and TID from the raw activity, which is still
                ' available when the conversion has failed.
                AppLogger.LogMsg(LogLevel.Note, "Tag EPC {0} did not parse as a type 96 tag: {1}", t.EPCTag.GetHexStringFull, t.SerializedTIDString)
            End Try
            If SGTIN96Tag Is Nothing Then
                BigMessageBox.Show(
                               "It is requried that every tag passed through this check point has an SGTIN-96 tag applied to it.  The tag that was read in is not an SGTIN-96 tag and was rejected.  This must be corrected to proceed.",
                               "Incorrect Tag Type",
                               MessageBoxButtons.OK,
                               MessageBoxIcon.Error,
                               MessageBoxDefaultButton.Button1)
            Else
                ' The item reference field of the SGTIN-96 is the value this form uses as its GTIN
                ' string.
                GTIN = SGTIN96Tag.ItemReference.ToString
                AppLogger.LogMsg(LogLevel.Note, "Tag EPC {0} is GTIN {1}", t.EPCTag.GetHexStringFull, GTIN)
            End If

            ' create a tagobservation object
            Dim obs As New TagObservation(DateTime.Now, t.EPCTag, t.SerializedTIDString, "", 1, t.Antenna,
                                                      CurrentOrder.OrderNumber, GTIN, TagObservation.ObservationType.Visibility)
            Dim GTINstr As String = Nothing
            ' AddTag fills GTINstr, which becomes the grid row key. Result 0 refreshes the
            ' invalid-tag count and colour. Result 1 adds or updates the item row and increments
            ' ScannedQty. Results -1 and -2 change nothing on screen.
            Dim result As Integer = CurrentPalletGroup.AddTag(obs, GTINstr)
            Select Case result
                Case 0
                    ' update the invalid tag count
                    lblInvalidTagCount.Text = CurrentPalletGroup.BadTagCount.ToString
                    Call SetInvalidTagColor()
                Case 1
                    ' tag added as a new item
                    Dim Item As SydarelItem = CurrentPalletGroup.GetLineItem(obs.GTINVal)
                    ' PickQty follows QtyScanned on every accepted tag for that item.
                    Item.PickQty = Item.QtyScanned

                    If Not ItemToDGVIndex.ContainsKey(GTINstr) Then
                        ' A new row starts with the key in the first column and 0 in the second.
                        ' The scanned quantity lives in column index 3, written on the next line
                        ' for both new and existing rows. Example: the first tag for key K adds
                        ' row n and writes its quantity; a later tag for K finds n in
                        ' ItemToDGVIndex and overwrites column 3 with the new quantity.
                        Dim newindex As Integer = dgvCartContents.Rows.Add(GTINstr, 0)
                        ItemToDGVIndex.Add(GTINstr, newindex)
                    End If
                    dgvCartContents.Rows.Item(ItemToDGVIndex.Item(GTINstr)).Cells.Item(3).Value = Item.QtyScanned
                    ' Counts accepted tags across all items. This is the figure compared with
                    ' ExpectedQty on confirm.
                    ScannedQty += 1
                    lblScannedQty.Text = String.Format(lblScannedQty.Tag.ToString, ScannedQty.ToString)
                    dgvCartContents.ClearSelection()
                Case -2, -1
            End Select

        Next
    End Sub

#End Region

#Region " Change Status Message Functions "

    ''' <summary>
    ''' Returns True only when Order_Deleted succeeds with a non-error response; that path also
    ''' shows a temporary success text and starts tmrNonRFIDLabel. Every failure path shows a
    ''' message between a scanner disable and enable. An exception is logged and returns False
    ''' without any message. Each Exit Try jumps straight to the Return.
    ''' </summary>
    Protected Function DeleteContainerData(ContainerID As Decimal) As Boolean
        Dim DeleteSucceed As Boolean = False

        Try
            ' ask the core to delete the container data
            Dim DeleteResult As OrderDeletedResponse = Nothing
            If Core.Order_Deleted(ContainerID, DeleteResult) Then
                If DeleteResult IsNot Nothing Then
                    If DeleteResult.IsError = True Then
                        DisableTheBarcodeScanner()
                        BigMessageBox.Show(String.Format("Unable to delete the data for container {0}.  Message: ({1})", ContainerID, DeleteResult.ErrMsg),
                                   "ReturnedDeleteProblem",
                                   MessageBoxButtons.OK,
                                   MessageBoxIcon.None,
                                   MessageBoxDefaultButton.Button1)
                        EnableTheBarcodeScanner()
                        Exit Try

                    Else
                        ' data was deleted successfully
                        DeleteSucceed = True
                        tmrNonRFIDLabel.Enabled = True
                        lblNonRFIDOrder.Text = "Non-RFID Order - Order Removed Successfully"
                        Exit Try

                    End If
                Else
                    DisableTheBarcodeScanner()
                    BigMessageBox.Show(String.Format("Error Attempting to delete container {0}. Please verify that you wish to delete this container and try again.", ContainerID),
                                   "ReturnedDeleteProblem",
                                   MessageBoxButtons.OK,
                                   MessageBoxIcon.None,
                                   MessageBoxDefaultButton.Button1)
                    EnableTheBarcodeScanner()
                    Exit Try
                End If
            Else
                DisableTheBarcodeScanner()
                BigMessageBox.Show(String.Format("Error Attempting to delete container {0}. Please verify that you wish to delete this container and try again.", ContainerID),
                               "ReturnedDeleteProblem",
                               MessageBoxButtons.OK,
                               MessageBoxIcon.None,
                               MessageBoxDefaultButton.Button1)
                EnableTheBarcodeScanner()
                Exit Try
            End If

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Fatal, "Unexpected exception occurred in DeleteContainerData(): {0}", ex.Message)
        End Try
        Return DeleteSucceed
    End Function

    ''' <summary>
    ''' Hashes the entered text with the SHA-256 utility and compares the result to the stored
    ''' string. Cancelled becomes True only when the dialog is not closed with OK. A wrong password
    ''' shows a message, returns False and leaves Cancelled False, so callers can tell a cancel
    ''' apart from a wrong entry.
    ''' </summary>
    Protected Function CheckPasswordEntry(ByVal EncryptedValidPassword As String, Optional ByRef Cancelled As Boolean = False) As Boolean
        Dim Retval As Boolean = False

        Using dlg As New frmEnterPassword
            If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                If RenleTro.Utility.Security.EncryptStringSHA256(dlg.Password) = EncryptedValidPassword Then
                    ' Password was entered successfully
                    Retval = True
                Else
                    MessageBox.Show("Incorrect Password", "Password Entry", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                Cancelled = True
            End If
        End Using
        Return Retval
    End Function
    ''' <summary>
    ''' Set the Invalid Tag Field Background to Red if there is at least one Invalid Tag
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetInvalidTagColor()
        ' Dereferences CurrentPalletGroup, so it needs an order to have been loaded first.
        If CurrentPalletGroup.BadTagCount > 0 Then
            lblInvalidTag.BackColor = Drawing.Color.Red
        Else
            lblInvalidTag.BackColor = Drawing.Color.Transparent
        End If
    End Sub
    ''' <summary>
    ''' Change the information in the Showing the State of Core
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetStatusCore()
        ' Reports Offline while Core is Nothing. The detailed message label is written only for
        ' the two error codes below, and nothing here clears it once written.
        Dim connected As Boolean = False

        If Core IsNot Nothing Then
            connected = Core.IsConnected
            If Not connected Then
                If Core.LastErrorCode = ErrorCode.SecurityFailure Or Core.LastErrorCode = ErrorCode.InstallationNotActivated Then
                    lblLogOnStatusMessage.Text = "Could not establish a connection to the Core:" +
                             String.Format("Error: {0}", Core.LastErrorMessage)
                End If
            End If
        End If
        Dim msg = String.Format("Core {0}", If(connected, "Online", "Offline"))

        bsiCoreStatus.Caption = msg
        bsiCoreStatus.ItemAppearance.Normal.ForeColor = If(connected, Drawing.Color.White, Drawing.Color.White)
        bsiCoreStatus.ItemAppearance.Normal.BackColor = If(connected, Drawing.Color.Green, Drawing.Color.Red)
    End Sub

    ''' <summary>
    ''' Shows the reader's serial number, or ??? before the reader control exists. The colour
    ''' follows RFIDReady.
    ''' </summary>
    Private Sub SetStatusRFID()
        Dim connected As Boolean = False
        Dim RFIDSerialNumber As String = "???"
        If ReaderControl IsNot Nothing Then
            connected = Me.RFIDReady
            RFIDSerialNumber = ReaderControl.SerialNumber
        End If
        Dim msg = String.Format("RFID {0}", RFIDSerialNumber)
        bsiRFIDStatus.Caption = msg
        bsiRFIDStatus.ItemAppearance.Normal.ForeColor = If(connected, Drawing.Color.White, Drawing.Color.White)
        bsiRFIDStatus.ItemAppearance.Normal.BackColor = If(connected, Drawing.Color.Green, Drawing.Color.Red)
    End Sub
    ' Barcode scanner status
    Private Sub SetStatusBarcode()
        ' Online means the engine reports at least one connected scanner, which can differ from
        ' whether BarcodeScanner is set.
        Dim connected As Boolean = False
        If BarcodeEngine IsNot Nothing Then
            connected = (BarcodeEngine.NumberOfConnectedScanners > 0)
        End If
        Dim msg = String.Format("Barcode Reader {0}", If(connected, "Online", "Offline"))
        bsiBarcodeStatus.Caption = msg
        bsiBarcodeStatus.ItemAppearance.Normal.ForeColor = If(connected, Drawing.Color.White, Drawing.Color.White)
        bsiBarcodeStatus.ItemAppearance.Normal.BackColor = If(connected, Drawing.Color.Green, Drawing.Color.Red)
    End Sub
    ' Display the current time on the form
    Private Sub SetCurrentTime()
        ' updates the time in the correct area
        bsiCurrentTime.Caption = DateTime.Now.ToString
    End Sub

#End Region

#Region " Form Button Handlers - General "

    ''' <summary>
    ''' Form Only - Abort Button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' This event is wired in the designer.
    ''' </remarks>
    Private Sub btnAbortScan_Click(sender As System.Object, e As System.EventArgs) Handles btnAbortScan.Click
        ' if the operator has chosen to abort, do so, reseting the system.
        ChangeState(RunState.OrderLookup)
    End Sub

    ''' <summary>
    ''' Stops reading and waits one second on the UI thread, so the form does not respond during
    ''' that time. It then clears the pallet group's tags, the order's item list, the grid and the
    ''' counters, and rebuilds the row map from the order's item list. Reading restarts with a
    ''' cleared filter, as for a new order. The state stays ScanOrder throughout.
    ''' </summary>
    Private Sub btnRescan_Click(sender As System.Object, e As System.EventArgs) Handles btnRescan.Click
        Try
            ' Disable the reader
            AppLogger.LogMsg(RenleTro.Logger.LogLevel.Note, "Closing the main read loop")
            ReaderControl.DisableRead()
            AppLogger.LogMsg(RenleTro.Logger.LogLevel.Note, "main loop disabled")
            ' pause the machine for second
            System.Threading.Thread.Sleep(1000)
            ' clear the tags
            CurrentPalletGroup.Clear()

            ' clear the order information
            CurrentOrder.ItemList.Clear()

            ' clear the grid
            dgvCartContents.Rows.Clear()

            ' zero the form elements
            lblInvalidTagCount.Text = "0"
            ScannedQty = 0
            lblScannedQty.Text = String.Format(lblScannedQty.Tag.ToString, ScannedQty.ToString)

            ' reset all the invalid tags
            Call SetInvalidTagColor()
            ' clear the tag list
            ItemToDGVIndex.Clear()
            ' reset the dgv
            For Each oli As SydarelItem In CurrentOrder.ItemList
                Dim newindex As Integer = dgvCartContents.Rows.Add(oli.ItemNumber, 0)
                ItemToDGVIndex.Add(oli.ItemNumber, newindex)
            Next
            dgvCartContents.ClearSelection()
            ' restart it
            AppLogger.LogMsg(RenleTro.Logger.LogLevel.Note, "Booting the main read option")
            ' start the reader in the read from the main loop
            ReaderControl.EnableRead(LLRPControl.InventoryFilterType.ClearFilter)
            AppLogger.LogMsg(RenleTro.Logger.LogLevel.Note, "Reader enabled")

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "Exception in Rescan function: {0}", ex.Message)
        End Try
    End Sub

    Private Sub btnPauseScan_Click(sender As System.Object, e As System.EventArgs) Handles btnPauseScan.Click
        ChangeState(RunState.PauseOrder)
    End Sub

    ''' <summary>
    ''' Leaving ScanOrder stops the reader, so no tags are counted while the verify page is up.
    ''' </summary>
    Private Sub btnCompleteScan_Click(sender As System.Object, e As System.EventArgs) Handles btnCompleteScan.Click
        ChangeState(RunState.VerifyPick)
    End Sub

    ''' <summary>
    ''' Both buttons and the exit bar item close the form, which runs the device shutdown in
    ''' OnFormClosing.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click, barbtnExit.ItemClick, Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Resuming from pause keeps the reader filter, because PreviousState is PauseOrder.
    ''' </summary>
    Private Sub btnResumeScan_Click(sender As System.Object, e As System.EventArgs) Handles btnResumeScan.Click
        ChangeState(RunState.ScanOrder)
    End Sub

    ''' <summary>
    ''' Returns to scanning with the filter kept, the same as a resume.
    ''' </summary>
    Private Sub btnCancelVerify_Click(sender As System.Object, e As System.EventArgs) Handles btnCancelVerify.Click
        ChangeState(RunState.ScanOrder)
    End Sub

    Private Sub btnConfirmPick_Click(sender As System.Object, e As System.EventArgs) Handles btnConfirmPick.Click
        ' This state is used to verify that the items selected
        ' from the current order were picked.  At this point,
        ' the cart is covered and no additional items can be
        ' scanned/placed in the cart.
        Try
            ' Mismatch example: expected 12 and scanned 10 shows both figures. OK submits anyway,
            ' and Cancel goes back to ScanOrder with the filter kept. Equal counts skip the
            ' prompt.
            If Not ExpectedQty = ScannedQty Then
                If BigMessageBox.Show(
                                "Total number of cart items differ from expectected order quantity." +
                                   vbNewLine + vbNewLine +
                                   "Expected Quanitity = " + ExpectedQty.ToString + vbNewLine +
                                   "Tags Scanned into Cart = " + ScannedQty.ToString + vbNewLine + vbNewLine +
                                   "Please continue to ensure accurate cart quantities.",
                               "Cart Quantity Verification",
                               MessageBoxButtons.OKCancel,
                               MessageBoxIcon.Exclamation,
                               MessageBoxDefaultButton.Button1) = DialogResult.Cancel Then
                    ChangeState(RunState.ScanOrder)
                    Exit Sub
                End If
            End If

            ' press confirm to send finalized pick information
            CurrentGalaxyOrder = New GalaxyOrder
            ' CDec throws for a non-numeric order number. The Catch below then logs it and shows
            ' the error, and the state stays VerifyPick.
            CurrentGalaxyOrder.CustOrderNumber = CDec(CurrentOrder.OrderNumber)
            CurrentGalaxyOrder.PickListNumber = CurrentOrder.PickListNumber
            ' Copies each line item collected during scanning into the newly built order, so the
            ' list always starts empty.
            For Each oTagObs In CurrentPalletGroup.PalletLineItems.Values
                CurrentGalaxyOrder.ItemList.Add(oTagObs)
            Next
            ' Log order fulfillment data
            Dim resp As CoreResponse = Nothing
            ' Whether the core accepts the pick, rejects it or cannot be reached, the form returns
            ' to OrderLookup after any message. Only an exception keeps it on the verify page.
            If Core.LogOrderFulfillment(CurrentGalaxyOrder, resp) = True Then
                ' Check to see if there was an error in the pick information that was passed to the core
                If resp.IsError Then
                    BigMessageBox.Show("Failed to complete the pick information.  The following Error was Reported by Core:" + vbNewLine + resp.ErrMsg + vbNewLine + ".  Repick required.",
                              "Failed to complete",
                              MessageBoxButtons.OK,
                              MessageBoxIcon.None,
                              MessageBoxDefaultButton.Button1)
                End If
            Else
                BigMessageBox.Show("Failed to complete the pick information.  Repick required.",
                              "Failed to complete",
                              MessageBoxButtons.OK,
                              MessageBoxIcon.None,
                              MessageBoxDefaultButton.Button1)
            End If

            ' open the field again
            ChangeState(RunState.OrderLookup)
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "Exception in btnConfirmPick_Click: {0}", ex.Message)
            MsgBox("Error Processing Complete Pick." + vbNewLine + ex.Message)
        End Try
    End Sub

#End Region

#Region " Initialize Options Form"

    Private Sub barbtnOptions_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barbtnOptions.ItemClick
        Try
            Dim bPasswordCancelled As Boolean = False
            ' A wrong password is not a cancel. It still opens the options form, passing True,
            ' while the right password passes False. Only dismissing the password dialog skips the
            ' options form.
            Dim EnterOptionsNoPassword As Boolean = Not CheckPasswordEntry(App.Configuration.InstalledResourceCode, bPasswordCancelled)

            ' User cancelled
            If bPasswordCancelled = True Then Exit Sub

            ' Show the options form
            Using OformOptions As New frmOptions(EnterOptionsNoPassword)
                ' Store some state from before options are changed
                Dim bOrigBarcodeRepeaterEnabled As Boolean = App.Configuration.BarcodeRepeaterEnabled
                Dim sOrigBarcodeRepeaterComPort As String = App.Configuration.BarcodeRepeaterComPort
                ' Show the options
                Call OformOptions.ShowDialog()

                ' Apply the new options state
                Call StopTheRepeater()
                If App.Configuration.BarcodeRepeaterEnabled Then Call StartTheRepeater()

                AppLogger.LogMsg(RenleTro.Logger.LogLevel.Note, "Deactivating the reader interface")
                ' Reapplies the antenna settings from configuration with the same sequence as
                ' OnLoad. The reader itself is not stopped or restarted here.
                ReaderControl.ClearAntennaConfiguration()
                ReaderControl.SetAntennaConfiguration(1, App.Configuration.Antenna1Enabled, App.Configuration.Antenna1TxPower, App.Configuration.Antenna1RxSens)
                ReaderControl.SetAntennaConfiguration(2, App.Configuration.Antenna2Enabled, App.Configuration.Antenna2TxPower, App.Configuration.Antenna2RxSens)
                ReaderControl.SetAntennaConfiguration(3, App.Configuration.Antenna3Enabled, App.Configuration.Antenna3TxPower, App.Configuration.Antenna3RxSens)
                ReaderControl.SetAntennaConfiguration(4, App.Configuration.Antenna4Enabled, App.Configuration.Antenna4TxPower, App.Configuration.Antenna4RxSens)

                AppLogger.LogMsg(RenleTro.Logger.LogLevel.Note, "Deactivation of the LLRP Service returned")
            End Using
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "Error Processing frmMain Options Menu: {0}", ex.Message)
        End Try
    End Sub

#End Region

#Region " When ENTER key is pressed "
    ''' <summary>
    ''' Handle the pressing of the enter key in the barcode input
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtBarcode_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txtBarcode.KeyUp
        ' Enter processes whatever is in the box, even while the lookup button is disabled, and
        ' ProcessBarcode's own pattern check then rejects invalid text. Only carriage returns are
        ' trimmed, so a trailing space, for example, makes the match fail.
        If e.KeyValue = Keys.Enter Then
            ' remove a trailing carriage return that comes from entering text
            BarcodeHandler(txtBarcode.Text.TrimEnd(Chr(13)))
        End If
    End Sub
#End Region

End Class
End Namespace
