''' <summary>
''' The station program's main window, as an operator uses it, against the stand-ins.
''' </summary>
<Collection("Stand-ins")>
Public Class StationTests
    Implements IDisposable

    ''' <summary>
    ''' Pallet1 resolves in CoreData.xml to order 500001, which expects quantity 5.
    ''' </summary>
    Private Const Pallet1 As String = "00374470000000000001"
    Private Const Pallet2 As String = "00374470000000000002"
    Private ReadOnly Fx As StandIns
    ''' <summary>
    ''' Both fields are kept so Dispose can close whatever a test opened.
    ''' </summary>
    Private Station As frmMain
    Private Scanner As TcpClient

    ''' <summary>
    ''' The station is not opened here. Some tests open it without waiting for it to come online,
    ''' and one runs the program as a separate process.
    ''' </summary>
    Public Sub New(Fx As StandIns)
        Me.Fx = Fx
        Fx.Feed("clear")
    End Sub

    ''' <summary>
    ''' The form is created and shown on the UI thread, which then owns it. ReaderIPAdrs is set
    ''' first so the form connects to the local reader.
    ''' </summary>
    Private Function Open() As frmMain
        Station = UI.Run(Function()
                             StationApp.Configuration.ReaderIPAdrs = "127.0.0.1"
                             Dim f As New frmMain()
                             f.Show()
                             Return f
                         End Function)
        Return Station
    End Function

    ''' <summary>
    ''' Opens the station and waits until reader and Core are up and the Pallet ID page shows.
    ''' </summary>
    Private Function Online() As frmMain
        Dim f = Open()
        ' The wait polls the selected page on the UI thread for up to 20 s.
        Assert.True(UI.WaitFor(Function() f.XtraTabControl1.SelectedTabPage Is f.tabEnterOrderNumber), "station did not get online")
        Return f
    End Function

    Private Sub Scan(Barcode As String)
        ' One connection to the station's scanner port is opened on first use and reused for the
        ' whole test. Dispose closes it.
        If Scanner Is Nothing Then Scanner = New TcpClient("127.0.0.1", 5090)
        ' Each barcode is sent as one CR LF terminated line.
        Dim bytes = Text.Encoding.ASCII.GetBytes(Barcode & vbCrLf)
        Scanner.GetStream().Write(bytes, 0, bytes.Length)
    End Sub

    Private Function Showing(f As frmMain, Page As DevExpress.XtraTab.XtraTabPage) As Boolean
        Return UI.WaitFor(Function() f.XtraTabControl1.SelectedTabPage Is Page)
    End Function

    ''' <summary>
    ''' The menu click is posted because it opens a modal password dialog, and a blocking Invoke
    ''' would not return. A Nothing password presses Cancel instead of OK.
    ''' </summary>
    Private Shared Sub OpenOptions(f As frmMain, Password As String)
        UI.Post(Sub()
                    Dim strip = f.barDockControlBottom.Controls.OfType(Of ToolStrip)().First()
                    Dim menu = strip.Items.OfType(Of ToolStripDropDownItem)().First(Function(i) i.Text = "Menu")
                    menu.DropDownItems.Cast(Of ToolStripItem)().First(Function(i) i.Text = "Options").PerformClick()
                End Sub)
        Dim pw = UI.Dialog(Of frmEnterPassword)()
        UI.Run(Sub()
                   pw.txtPassword.Text = Password
                   If Password Is Nothing Then pw.btnCancel.PerformClick() Else pw.btnOK.PerformClick()
               End Sub)
    End Sub

    <Fact>
    Public Sub Start_ShowsTheStartupPage_ThenReaderAndCoreComeOnline()
        Dim f As frmMain = Nothing
        ' Everything runs in one Invoke, which holds the UI thread. The startup page and the
        ' offline status are therefore checked before any queued message can bring things online.
        ' Open's nested Invoke runs directly because it is already on the owning thread.
        UI.Run(Sub()
                   f = Open()
                   Assert.Same(f.tabStartup, f.XtraTabControl1.SelectedTabPage)
                   Assert.Equal("Core Offline", f.bsiCoreStatus.Caption)
                   Assert.Equal(Drawing.Color.Red, f.bsiCoreStatus.ItemAppearance.Normal.BackColor)
                   Assert.StartsWith("Version: ", f.bsiVersion.Caption)
                   Dim now As Date
                   Assert.True(Date.TryParse(f.bsiCurrentTime.Caption, now))
               End Sub)
        Assert.True(Showing(f, f.tabEnterOrderNumber))
        UI.Run(Sub()
                   Assert.Equal("RFID 37017090123", f.bsiRFIDStatus.Caption)
                   Assert.Equal(Drawing.Color.Green, f.bsiRFIDStatus.ItemAppearance.Normal.BackColor)
                   Assert.Equal("Core Online", f.bsiCoreStatus.Caption)
               End Sub)
        Dim key = File.ReadAllLines(Path.Combine(StationApp.CommonAppDataPath, "ReaderInfo.keyn"))
        ' The key file holds two lines: the activation key, then the Base64 of its UTF-8 bytes.
        Assert.Equal({StandIns.ActivationKey, Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(StandIns.ActivationKey))}, key)
    End Sub

    <Fact>
    Public Sub Pallet_IsScannedConfirmedAndLogged_AndItsScansCanBeDeleted()
        Dim f = Online()
        Scan(Pallet1)
        Assert.True(Showing(f, f.tabScanOrder))
        UI.Run(Sub()
                   Assert.Equal("Order #: 500001", f.lblOrderNumber.Text)
                   Assert.Equal("Expected Qty: 5", f.lblExpectedQty.Text)
               End Sub)
        Fx.Feed("1 303400C0E461A84000000001 E2801105200074CF0B2F0001", "1 303400C0E461A84000000002 E2801105200074CF0B2F0002",
                "1 303400C0E461A88000000001 E2801105200074CF0B2F0004")
        ' The three tags below are all fed on antenna 1.
        Assert.True(UI.WaitFor(Function() f.lblScannedQty.Text = "Scanned Qty: 3"))
        UI.Run(Sub()
                   ' Three tags fold into two cart rows. The first row shows "100001" with count
                   ' 2, so two of the tags share that row.
                   Assert.Equal(2, f.dgvCartContents.Rows.Count)
                   Assert.Equal({"100001", "2"}, {f.dgvCartContents.Rows(0).Cells(0).Value.ToString(), f.dgvCartContents.Rows(0).Cells(3).Value.ToString()})
                   ' The clicks are synchronous, so each page switch can be asserted as soon as
                   ' PerformClick returns.
                   f.btnPauseScan.PerformClick()
                   Assert.Same(f.tabPausePallet, f.XtraTabControl1.SelectedTabPage)
                   f.btnResumeScan.PerformClick()
                   Assert.Same(f.tabScanOrder, f.XtraTabControl1.SelectedTabPage)
                   f.btnCompleteScan.PerformClick()
                   Assert.Same(f.tabVerifyPick, f.XtraTabControl1.SelectedTabPage)
               End Sub)
        ' Posted because confirming opens a message box, which would block a synchronous Invoke.
        UI.Post(Sub() f.btnConfirmPick.PerformClick())
        UI.Answer(DialogResult.OK) ' 3 tags where 5 were expected: send anyway
        Assert.True(Showing(f, f.tabEnterOrderNumber))
        Dim info As TagInfoResponse = Nothing
        ' The fixture's signed-in client checks that the Core logged the second tag under order
        ' 500001.
        Fx.Station.GetTagInfoByTID("E2801105200074CF0B2F0002", info)
        Assert.Equal("500001", Assert.Single(info.TagList).CustOrderNumber.ToString())

        ' The same pallet again: its logged scans are deleted and it opens anew.
        Scan(Pallet1)
        ' Yes accepts deleting the pallet's logged scans.
        UI.Answer(DialogResult.Yes)
        Assert.True(Showing(f, f.tabScanOrder))
        Dim exists As OrderExistsResponse = Nothing
        Fx.Station.Order_Exists(CDec(Pallet1), exists)
        Assert.False(exists.OrderExists)
        UI.Run(Sub() f.btnAbortScan.PerformClick())
        Assert.True(Showing(f, f.tabEnterOrderNumber))
        Scan(Pallet2)
        Assert.True(Showing(f, f.tabScanOrder), "the scanner stays on after a delete")
    End Sub

    ''' <summary>
    ''' The program in its own process, where a worker thread's exception ends it: the Core away from the
    ''' start and again after sign-in. Its verbose log tells the pages it enters.
    ''' </summary>
    <Fact>
    Public Sub CoreGoingAway_FaultsTheStation_UntilItSignsInAgain()
        ' lastPage takes the last word of the latest "OnStateEntry: " line, giving the page most
        ' recently entered.
        Dim log = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RenroVo.log")
        Dim lastPage = Function() If(File.Exists(log), File.ReadAllLines(log), {}).Where(Function(l) l.Contains("OnStateEntry: ")).Select(Function(l) l.Split(" "c).Last()).LastOrDefault()
        ' Removing the old log keeps stale lines from satisfying the waits.
        File.Delete(log)
        StationApp.Configuration.ReaderIPAdrs = "127.0.0.1"
        StationApp.Configuration.VerboseLoggingEnabled = True
        ' The settings are written to disk so the separate process reads them.
        StationApp.Configuration.Write()
        Dim app = Process.Start(New ProcessStartInfo("mono", "RenroVo.exe") With {.UseShellExecute = False, .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory})
        Try
            ' In round one the Core is away from the start. The host opened in round one is
            ' aborted at its end, so round two meets a Core lost after sign-in.
            For Each round In {1, 2}
                Assert.True(StandIns.WaitFor(Function() lastPage() = "Fault"), "no Fault page")
                ' Failed sign-ins get 3 s to happen. The process must still be running afterwards.
                Threading.Thread.Sleep(3000) ' sign-ins fail while the Core is down
                Assert.False(app.HasExited, "the station died with the Core away")
                Dim host = CoreServer.CoreService.CreateHost(New CoreServer.CoreService("CoreData.xml"), CoreServer.Program.DefaultAddress)
                host.Open()
                Assert.True(StandIns.WaitFor(Function() lastPage() = "OrderLookup"), "did not sign in again")
                host.Abort()
            Next
        Finally
            ' Cleanup sits in Finally so a failed round neither leaves the process running nor
            ' verbose logging switched on.
            If Not app.HasExited Then app.Kill()
            StationApp.Configuration.VerboseLoggingEnabled = False
            StationApp.Configuration.Write()
        End Try
    End Sub

    ''' <summary>
    ''' A Core that sends a pallet's reply without its order record.
    ''' </summary>
    <ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single, ConcurrencyMode:=ConcurrencyMode.Multiple)>
    Public Class OrderlessCore
        Inherits CoreServer.CoreService
        Implements ICoreService

        Public Sub New()
            MyBase.New("CoreData.xml")
        End Sub

        ''' <summary>
        ''' Shadows together with Implements re-maps ICoreService.GetOrderInformation to this
        ''' method, so the service's calls land here. The base reply is returned with its Order
        ''' removed.
        ''' </summary>
        Public Shadows Function GetOrderInformation(Token As String, OrderNumber As String) As CoreOrderResponse Implements ICoreService.GetOrderInformation
            Dim reply = MyBase.GetOrderInformation(Token, OrderNumber)
            reply.Order = Nothing
            Return reply
        End Function
    End Class

    <Fact>
    Public Sub PalletWithoutOrderRecord_CountsItsTagsUnderThePalletId()
        ' The fixture's Core is stopped to free its endpoint for OrderlessCore. Finally restarts
        ' it for the later tests.
        Fx.StopCore()
        Dim host = CoreServer.CoreService.CreateHost(New OrderlessCore(), StandIns.Address)
        host.Open()
        Try
            Dim f = Online()
            Scan(Pallet1)
            Assert.True(Showing(f, f.tabScanOrder))
            ' Without an order record, the order label shows the pallet ID itself.
            Assert.Equal("Order #: " & Pallet1, UI.Run(Function() f.lblOrderNumber.Text))
            Fx.Feed("1 303400C0E461A84000000001 E2801105200074CF0B2F0001")
            Assert.True(UI.WaitFor(Function() f.lblScannedQty.Text = "Scanned Qty: 1"))
        Finally
            host.Abort()
            Fx.StartCore()
        End Try
    End Sub

    <Fact>
    Public Sub NonSgtinTag_IsCountedInvalid_AndRescanStartsOver()
        Dim f = Online()
        Scan(Pallet2)
        Assert.True(Showing(f, f.tabScanOrder))
        Fx.Feed("1 350000001000001000000001 E2801105200074CF0B2F0006")
        ' The station raises a message box for the non-SGTIN tag, which must be answered before
        ' counting continues.
        UI.Answer(DialogResult.OK) ' not an SGTIN-96 tag
        Assert.True(UI.WaitFor(Function() f.lblInvalidTagCount.Text = "1"))
        Assert.Equal(Drawing.Color.Red, UI.Run(Function() f.lblInvalidTag.BackColor))
        ' Clearing first keeps the invalid tag from being read again with the valid one.
        Fx.Feed("clear", "1 303400C0E461A8C000000001 E2801105200074CF0B2F0011")
        Assert.True(UI.WaitFor(Function() f.lblScannedQty.Text = "Scanned Qty: 1"))
        UI.Run(Sub()
                   ' Rescan must zero both counts and drop the red marking.
                   f.btnRescan.PerformClick()
                   Assert.Equal("0", f.lblInvalidTagCount.Text)
                   Assert.Equal("Scanned Qty: 0", f.lblScannedQty.Text)
                   Assert.NotEqual(Drawing.Color.Red, f.lblInvalidTag.BackColor)
               End Sub)
        ' The valid tag is still in the field, so it is counted again after the reset.
        Assert.True(UI.WaitFor(Function() f.lblScannedQty.Text = "Scanned Qty: 1"), "tags in the field are read again")
        UI.Run(Sub() f.btnAbortScan.PerformClick())
        Assert.True(Showing(f, f.tabEnterOrderNumber))
    End Sub

    <Fact>
    Public Sub Options_TakeThePassword_ToChangeAndSaveSettings()
        Dim saved = StationApp.Configuration.InstalledResourceCode
        ' The stored code is the EncryptStringSHA256 form of "secret". The test expects that
        ' password to unlock saving and any other to lock it.
        StationApp.Configuration.InstalledResourceCode = RenleTro.Utility.Security.EncryptStringSHA256("secret")
        Try
            Dim f = Open()
            OpenOptions(f, "secret")
            Dim dlg = UI.Dialog(Of frmOptions)()
            UI.Run(Sub()
                       Assert.True(dlg.btnSave.Enabled)
                       dlg.chkAntenna2Enabled.Checked = True
                       dlg.numAntenna2TxPower.Value = 25.5D
                       dlg.btnSave.PerformClick()
                   End Sub)
            ' Saving closes the dialog, and only then are the configuration values checked.
            Assert.True(UI.WaitFor(Function() Not dlg.Visible))
            Assert.True(StationApp.Configuration.Antenna2Enabled)
            Assert.Equal(25.5, StationApp.Configuration.Antenna2TxPower)
            Dim xml = File.ReadAllText(Path.Combine(StationApp.CommonAppDataPath, "AppSettings.xml"))
            Assert.Contains("<Antenna2Enabled>True</Antenna2Enabled>", xml)

            ' A wrong password brings a message box, and Options then opens read-only: Save and
            ' the antenna group are disabled, but the saved values still show.
            OpenOptions(f, "guess")
            UI.Answer(DialogResult.OK) ' incorrect password
            dlg = UI.Dialog(Of frmOptions)()
            UI.Run(Sub()
                       Assert.False(dlg.btnSave.Enabled)
                       Assert.False(dlg.grpAntennas.Enabled)
                       Assert.True(dlg.chkAntenna2Enabled.Checked)
                       dlg.btnCancel.PerformClick()
                   End Sub)

            OpenOptions(f, Nothing)
            ' A cancelled password should open no Options dialog; one second gives a wrong one
            ' time to appear.
            Threading.Thread.Sleep(1000)
            Assert.Empty(UI.Run(Function() Application.OpenForms.OfType(Of frmOptions)().ToList()))
        Finally
            ' Settings are restored and written in Finally, so later tests and the settings file
            ' start from the same values.
            StationApp.Configuration.InstalledResourceCode = saved
            StationApp.Configuration.Antenna2Enabled = False
            StationApp.Configuration.Antenna2TxPower = 22
            StationApp.Configuration.Write()
        End Try
    End Sub

    <Fact>
    Public Sub ScannedBarcodes_AreRepeatedOnTheSerialPort()
        ' Links left from an earlier run are removed before socat creates them again.
        File.Delete("/tmp/renrovo-repeater")
        File.Delete("/tmp/renrovo-peer")
        ' socat links two raw pseudo-terminals. The station writes to the repeater end, and cat
        ' prints what reaches the peer end.
        Using socat = Process.Start(New ProcessStartInfo("socat", "pty,raw,echo=0,link=/tmp/renrovo-repeater pty,raw,echo=0,link=/tmp/renrovo-peer") With {.UseShellExecute = False})
            Assert.True(StandIns.WaitFor(Function() File.Exists("/tmp/renrovo-peer")))
            Using peer = Process.Start(New ProcessStartInfo("cat", "/tmp/renrovo-peer") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                StationApp.Configuration.BarcodeRepeaterEnabled = True
                StationApp.Configuration.BarcodeRepeaterComPort = "/tmp/renrovo-repeater"
                Try
                    Dim f = Online()
                    Scan("12345")
                    ' The read is waited on for at most 10 s, and the line's trailing CR is
                    ' trimmed before comparing.
                    Dim line = peer.StandardOutput.ReadLineAsync()
                    Assert.True(line.Wait(10000))
                    Assert.Equal("12345", line.Result.TrimEnd(ChrW(13)))
                    ' "12345" is not a pallet ID, so the station's message box is answered.
                    UI.Answer(DialogResult.OK) ' not a pallet ID
                Finally
                    StationApp.Configuration.BarcodeRepeaterEnabled = False
                    If Not peer.HasExited Then peer.Kill()
                End Try
            End Using
            If Not socat.HasExited Then socat.Kill()
        End Using
        File.Delete("/tmp/renrovo-repeater")
        File.Delete("/tmp/renrovo-peer")
    End Sub

    <Fact>
    Public Sub LookUp_IsEnabledOnlyForA20DigitPalletId()
        Dim f = Open()
        UI.Run(Sub()
                   ' Nineteen digits and a trailing space are rejected. One 20-digit value is
                   ' rejected too, so length alone does not decide.
                   For Each c In {(Pallet1, True), ("99999990000000000001", True), ("0037447000000000001", False),
                                  (Pallet1 & " ", False), ("12345670000000000001", False)}
                       f.txtBarcode.Text = c.Item1
                       Assert.Equal(c.Item2, f.btnLookUp.Enabled)
                   Next
               End Sub)
    End Sub

    <Fact>
    Public Sub Settings_StartFromDefaults_AndADamagedFileIsSetAside()
        Dim file = Path.Combine(StationApp.CommonAppDataPath, "AppSettings.xml")
        ' A new AppConfig shows the defaults without reading any file.
        Dim fresh As New AppConfig()
        Assert.Equal("172.16.0.5", fresh.ReaderIPAdrs)
        Assert.Equal("netTcp_Core", fresh.CoreEndPointName)
        Assert.Equal({True, False, False, False}, {fresh.Antenna1Enabled, fresh.Antenna2Enabled, fresh.Antenna3Enabled, fresh.Antenna4Enabled})
        Assert.Equal(22.0, fresh.Antenna4TxPower)
        Assert.False(fresh.BarcodeRepeaterEnabled)
        Assert.Equal("COM1", fresh.BarcodeRepeaterComPort)

        ' The file is cut short and holds a non-numeric power, so loading it must fail.
        IO.File.WriteAllText(file, "<AppConfig><Antenna1TxPower>loud</Antenna1TxPower>")
        ' Earlier set-aside copies are deleted so the count below sees only this one.
        For Each bad In Directory.GetFiles(StationApp.CommonAppDataPath, "AppSettings.Bad.*.xml")
            IO.File.Delete(bad)
        Next
        ' Invoking the type initializer reruns StationApp's Shared constructor, which reloads the
        ' configuration from the damaged file.
        GetType(StationApp).TypeInitializer.Invoke(Nothing, Nothing)
        Assert.Single(Directory.GetFiles(StationApp.CommonAppDataPath, "AppSettings.Bad.*.xml"))
        ' After the damaged file is set aside, defaults are loaded and written back, so the file
        ' again holds a power of 22.
        Assert.Equal(22.0, StationApp.Configuration.Antenna1TxPower)
        Assert.Contains("<Antenna1TxPower>22</Antenna1TxPower>", IO.File.ReadAllText(file))
        IO.File.Delete(Directory.GetFiles(StationApp.CommonAppDataPath, "AppSettings.Bad.*.xml").Single())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Scanner IsNot Nothing Then Scanner.Close()
        If Station IsNot Nothing Then
            ' A box left open by a failed test is closed first.
            UI.Run(Sub() Application.OpenForms.Cast(Of Form)().Where(Function(d) d.Modal).ToList().ForEach(Sub(d) d.DialogResult = DialogResult.Cancel))
            ' The form belongs to the UI thread, so it is closed and disposed there.
            UI.Run(Sub()
                       Station.Close()
                       Station.Dispose()
                   End Sub)
        End If
        ' The field is cleared last so the next test starts with no tags.
        Fx.Feed("clear")
    End Sub
End Class
