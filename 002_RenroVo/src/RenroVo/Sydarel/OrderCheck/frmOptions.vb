Namespace RenroVo.Sydarel.OrderCheck
''' <summary>
''' The dialog copies App.Configuration's barcode repeater and four antenna settings into its
''' controls when it is built. Only the Save button writes them back, so closing the dialog any
''' other way leaves the configuration as it was.
''' </summary>
Public Class frmOptions

    ''' <summary>
    ''' Shows the barcode repeater and antenna settings. With NoPassword True nothing can be changed
    ''' or saved; the caller reapplies the settings after the dialog closes either way.
    ''' </summary>
    Public Sub New(ByVal NoPassword As Boolean)
        InitializeComponent()
        ' The controls are filled first, so a dialog opened with NoPassword True still shows the
        ' current values; only its groups and Save button are disabled.
        With App.Configuration
            chkBarcodeRepeaterEnabled.Checked = .BarcodeRepeaterEnabled
            txtBarcodeRepeaterComPort.Text = .BarcodeRepeaterComPort
            SetAntenna(chkAntenna1Enabled, numAntenna1TxPower, numAntenna1RxSens, .Antenna1Enabled, .Antenna1TxPower, .Antenna1RxSens)
            SetAntenna(chkAntenna2Enabled, numAntenna2TxPower, numAntenna2RxSens, .Antenna2Enabled, .Antenna2TxPower, .Antenna2RxSens)
            SetAntenna(chkAntenna3Enabled, numAntenna3TxPower, numAntenna3RxSens, .Antenna3Enabled, .Antenna3TxPower, .Antenna3RxSens)
            SetAntenna(chkAntenna4Enabled, numAntenna4TxPower, numAntenna4RxSens, .Antenna4Enabled, .Antenna4TxPower, .Antenna4RxSens)
        End With
        ' Disabling the group boxes disables every control inside them, so no value can be
        ' changed, although every value is still visible.
        grpBarcodeRepeater.Enabled = Not NoPassword
        grpAntennas.Enabled = Not NoPassword
        btnSave.Enabled = Not NoPassword
    End Sub

    Private Shared Sub SetAntenna(chk As CheckBox, numTx As NumericUpDown, numRx As NumericUpDown, Enabled As Boolean, TxPower As Double, RxSens As Integer)
        chk.Checked = Enabled
        ' Setting NumericUpDown.Value outside Minimum..Maximum throws ArgumentOutOfRangeException,
        ' so the stored value is clamped first. For example, a stored 35 with a Maximum of 30
        ' shows as 30.
        numTx.Value = Math.Min(numTx.Maximum, Math.Max(numTx.Minimum, CDec(TxPower)))
        ' The Integer is widened to Decimal for the comparison. A clamped value is what Save later
        ' writes back, even for an antenna nobody touched.
        numRx.Value = Math.Min(numRx.Maximum, Math.Max(numRx.Minimum, RxSens))
    End Sub

    ''' <summary>
    ''' Every field is copied from the controls, not just the ones that changed, so a value clamped
    ''' on loading is saved in its clamped form.
    ''' </summary>
    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
        With App.Configuration
            .BarcodeRepeaterEnabled = chkBarcodeRepeaterEnabled.Checked
            .BarcodeRepeaterComPort = txtBarcodeRepeaterComPort.Text.Trim
            .Antenna1Enabled = chkAntenna1Enabled.Checked
            .Antenna1TxPower = numAntenna1TxPower.Value
            .Antenna1RxSens = numAntenna1RxSens.Value
            .Antenna2Enabled = chkAntenna2Enabled.Checked
            .Antenna2TxPower = numAntenna2TxPower.Value
            .Antenna2RxSens = numAntenna2RxSens.Value
            .Antenna3Enabled = chkAntenna3Enabled.Checked
            .Antenna3TxPower = numAntenna3TxPower.Value
            .Antenna3RxSens = numAntenna3RxSens.Value
            .Antenna4Enabled = chkAntenna4Enabled.Checked
            .Antenna4TxPower = numAntenna4TxPower.Value
            .Antenna4RxSens = numAntenna4RxSens.Value
            ' This persists the settings. It runs before DialogResult is set, so if Write throws,
            ' the dialog does not close as OK.
            .Write()
        End With
        ' On a modal dialog, setting DialogResult closes the form and returns OK to the caller.
        DialogResult = DialogResult.OK
    End Sub

End Class
End Namespace
