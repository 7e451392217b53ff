Namespace RenroVo.Sydarel.OrderCheck
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkBarcodeRepeaterEnabled = New System.Windows.Forms.CheckBox
        Me.lblComPort = New System.Windows.Forms.Label
        Me.txtBarcodeRepeaterComPort = New System.Windows.Forms.TextBox
        Me.lblEnabled = New System.Windows.Forms.Label
        Me.lblTxPower = New System.Windows.Forms.Label
        Me.lblRxSens = New System.Windows.Forms.Label
        Me.chkAntenna1Enabled = New System.Windows.Forms.CheckBox
        Me.numAntenna1TxPower = New System.Windows.Forms.NumericUpDown
        Me.numAntenna1RxSens = New System.Windows.Forms.NumericUpDown
        Me.chkAntenna2Enabled = New System.Windows.Forms.CheckBox
        Me.numAntenna2TxPower = New System.Windows.Forms.NumericUpDown
        Me.numAntenna2RxSens = New System.Windows.Forms.NumericUpDown
        Me.chkAntenna3Enabled = New System.Windows.Forms.CheckBox
        Me.numAntenna3TxPower = New System.Windows.Forms.NumericUpDown
        Me.numAntenna3RxSens = New System.Windows.Forms.NumericUpDown
        Me.chkAntenna4Enabled = New System.Windows.Forms.CheckBox
        Me.numAntenna4TxPower = New System.Windows.Forms.NumericUpDown
        Me.numAntenna4RxSens = New System.Windows.Forms.NumericUpDown
        Me.grpBarcodeRepeater = New System.Windows.Forms.GroupBox
        Me.grpAntennas = New System.Windows.Forms.GroupBox
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'chkBarcodeRepeaterEnabled
        '
        Me.chkBarcodeRepeaterEnabled.Location = New System.Drawing.Point(20, 40)
        Me.chkBarcodeRepeaterEnabled.Size = New System.Drawing.Size(200, 35)
        Me.chkBarcodeRepeaterEnabled.TabIndex = 1
        Me.chkBarcodeRepeaterEnabled.Text = "Enabled"
        Me.chkBarcodeRepeaterEnabled.Name = "chkBarcodeRepeaterEnabled"
        '
        'lblComPort
        '
        Me.lblComPort.Location = New System.Drawing.Point(240, 42)
        Me.lblComPort.Size = New System.Drawing.Size(140, 35)
        Me.lblComPort.Text = "COM Port"
        Me.lblComPort.Name = "lblComPort"
        '
        'txtBarcodeRepeaterComPort
        '
        Me.txtBarcodeRepeaterComPort.Location = New System.Drawing.Point(390, 38)
        Me.txtBarcodeRepeaterComPort.Size = New System.Drawing.Size(260, 36)
        Me.txtBarcodeRepeaterComPort.TabIndex = 2
        Me.txtBarcodeRepeaterComPort.Name = "txtBarcodeRepeaterComPort"
        '
        'lblEnabled
        '
        Me.lblEnabled.Location = New System.Drawing.Point(20, 40)
        Me.lblEnabled.Size = New System.Drawing.Size(200, 35)
        Me.lblEnabled.Text = "Antenna"
        Me.lblEnabled.Name = "lblEnabled"
        '
        'lblTxPower
        '
        Me.lblTxPower.Location = New System.Drawing.Point(240, 40)
        Me.lblTxPower.Size = New System.Drawing.Size(200, 35)
        Me.lblTxPower.Text = "Tx Power (dBm)"
        Me.lblTxPower.Name = "lblTxPower"
        '
        'lblRxSens
        '
        Me.lblRxSens.Location = New System.Drawing.Point(460, 40)
        Me.lblRxSens.Size = New System.Drawing.Size(240, 35)
        Me.lblRxSens.Text = "Rx Sensitivity (dBm)"
        Me.lblRxSens.Name = "lblRxSens"
        '
        'chkAntenna1Enabled
        '
        Me.chkAntenna1Enabled.Location = New System.Drawing.Point(20, 90)
        Me.chkAntenna1Enabled.Size = New System.Drawing.Size(200, 35)
        Me.chkAntenna1Enabled.TabIndex = 3
        Me.chkAntenna1Enabled.Text = "Antenna 1"
        Me.chkAntenna1Enabled.Name = "chkAntenna1Enabled"
        '
        'numAntenna1TxPower
        '
        Me.numAntenna1TxPower.DecimalPlaces = 2
        Me.numAntenna1TxPower.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.numAntenna1TxPower.Maximum = New Decimal(New Integer() {40, 0, 0, 0})
        Me.numAntenna1TxPower.Location = New System.Drawing.Point(240, 90)
        Me.numAntenna1TxPower.Size = New System.Drawing.Size(180, 36)
        Me.numAntenna1TxPower.TabIndex = 4
        Me.numAntenna1TxPower.Name = "numAntenna1TxPower"
        '
        'numAntenna1RxSens
        '
        Me.numAntenna1RxSens.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numAntenna1RxSens.Maximum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.numAntenna1RxSens.Location = New System.Drawing.Point(460, 90)
        Me.numAntenna1RxSens.Size = New System.Drawing.Size(180, 36)
        Me.numAntenna1RxSens.TabIndex = 5
        Me.numAntenna1RxSens.Name = "numAntenna1RxSens"
        '
        'chkAntenna2Enabled
        '
        Me.chkAntenna2Enabled.Location = New System.Drawing.Point(20, 140)
        Me.chkAntenna2Enabled.Size = New System.Drawing.Size(200, 35)
        Me.chkAntenna2Enabled.TabIndex = 6
        Me.chkAntenna2Enabled.Text = "Antenna 2"
        Me.chkAntenna2Enabled.Name = "chkAntenna2Enabled"
        '
        'numAntenna2TxPower
        '
        Me.numAntenna2TxPower.DecimalPlaces = 2
        Me.numAntenna2TxPower.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.numAntenna2TxPower.Maximum = New Decimal(New Integer() {40, 0, 0, 0})
        Me.numAntenna2TxPower.Location = New System.Drawing.Point(240, 140)
        Me.numAntenna2TxPower.Size = New System.Drawing.Size(180, 36)
        Me.numAntenna2TxPower.TabIndex = 7
        Me.numAntenna2TxPower.Name = "numAntenna2TxPower"
        '
        'numAntenna2RxSens
        '
        Me.numAntenna2RxSens.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numAntenna2RxSens.Maximum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.numAntenna2RxSens.Location = New System.Drawing.Point(460, 140)
        Me.numAntenna2RxSens.Size = New System.Drawing.Size(180, 36)
        Me.numAntenna2RxSens.TabIndex = 8
        Me.numAntenna2RxSens.Name = "numAntenna2RxSens"
        '
        'chkAntenna3Enabled
        '
        Me.chkAntenna3Enabled.Location = New System.Drawing.Point(20, 190)
        Me.chkAntenna3Enabled.Size = New System.Drawing.Size(200, 35)
        Me.chkAntenna3Enabled.TabIndex = 9
        Me.chkAntenna3Enabled.Text = "Antenna 3"
        Me.chkAntenna3Enabled.Name = "chkAntenna3Enabled"
        '
        'numAntenna3TxPower
        '
        Me.numAntenna3TxPower.DecimalPlaces = 2
        Me.numAntenna3TxPower.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.numAntenna3TxPower.Maximum = New Decimal(New Integer() {40, 0, 0, 0})
        Me.numAntenna3TxPower.Location = New System.Drawing.Point(240, 190)
        Me.numAntenna3TxPower.Size = New System.Drawing.Size(180, 36)
        Me.numAntenna3TxPower.TabIndex = 10
        Me.numAntenna3TxPower.Name = "numAntenna3TxPower"
        '
        'numAntenna3RxSens
        '
        Me.numAntenna3RxSens.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numAntenna3RxSens.Maximum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.numAntenna3RxSens.Location = New System.Drawing.Point(460, 190)
        Me.numAntenna3RxSens.Size = New System.Drawing.Size(180, 36)
        Me.numAntenna3RxSens.TabIndex = 11
        Me.numAntenna3RxSens.Name = "numAntenna3RxSens"
        '
        'chkAntenna4Enabled
        '
        Me.chkAntenna4Enabled.Location = New System.Drawing.Point(20, 240)
        Me.chkAntenna4Enabled.Size = New System.Drawing.Size(200, 35)
        Me.chkAntenna4Enabled.TabIndex = 12
        Me.chkAntenna4Enabled.Text = "Antenna 4"
        Me.chkAntenna4Enabled.Name = "chkAntenna4Enabled"
        '
        'numAntenna4TxPower
        '
        Me.numAntenna4TxPower.DecimalPlaces = 2
        Me.numAntenna4TxPower.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.numAntenna4TxPower.Maximum = New Decimal(New Integer() {40, 0, 0, 0})
        Me.numAntenna4TxPower.Location = New System.Drawing.Point(240, 240)
        Me.numAntenna4TxPower.Size = New System.Drawing.Size(180, 36)
        Me.numAntenna4TxPower.TabIndex = 13
        Me.numAntenna4TxPower.Name = "numAntenna4TxPower"
        '
        'numAntenna4RxSens
        '
        Me.numAntenna4RxSens.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numAntenna4RxSens.Maximum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.numAntenna4RxSens.Location = New System.Drawing.Point(460, 240)
        Me.numAntenna4RxSens.Size = New System.Drawing.Size(180, 36)
        Me.numAntenna4RxSens.TabIndex = 14
        Me.numAntenna4RxSens.Name = "numAntenna4RxSens"
        '
        'grpBarcodeRepeater
        '
        Me.grpBarcodeRepeater.Controls.Add(Me.chkBarcodeRepeaterEnabled)
        Me.grpBarcodeRepeater.Controls.Add(Me.lblComPort)
        Me.grpBarcodeRepeater.Controls.Add(Me.txtBarcodeRepeaterComPort)
        Me.grpBarcodeRepeater.Location = New System.Drawing.Point(20, 20)
        Me.grpBarcodeRepeater.Size = New System.Drawing.Size(720, 100)
        Me.grpBarcodeRepeater.Name = "grpBarcodeRepeater"
        Me.grpBarcodeRepeater.Text = "Barcode Repeater"
        '
        'grpAntennas
        '
        Me.grpAntennas.Controls.Add(Me.lblEnabled)
        Me.grpAntennas.Controls.Add(Me.lblTxPower)
        Me.grpAntennas.Controls.Add(Me.lblRxSens)
        Me.grpAntennas.Controls.Add(Me.chkAntenna1Enabled)
        Me.grpAntennas.Controls.Add(Me.numAntenna1TxPower)
        Me.grpAntennas.Controls.Add(Me.numAntenna1RxSens)
        Me.grpAntennas.Controls.Add(Me.chkAntenna2Enabled)
        Me.grpAntennas.Controls.Add(Me.numAntenna2TxPower)
        Me.grpAntennas.Controls.Add(Me.numAntenna2RxSens)
        Me.grpAntennas.Controls.Add(Me.chkAntenna3Enabled)
        Me.grpAntennas.Controls.Add(Me.numAntenna3TxPower)
        Me.grpAntennas.Controls.Add(Me.numAntenna3RxSens)
        Me.grpAntennas.Controls.Add(Me.chkAntenna4Enabled)
        Me.grpAntennas.Controls.Add(Me.numAntenna4TxPower)
        Me.grpAntennas.Controls.Add(Me.numAntenna4RxSens)
        Me.grpAntennas.Location = New System.Drawing.Point(20, 140)
        Me.grpAntennas.Size = New System.Drawing.Size(720, 300)
        Me.grpAntennas.Name = "grpAntennas"
        Me.grpAntennas.Text = "Antennas"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(380, 460)
        Me.btnSave.Size = New System.Drawing.Size(170, 70)
        Me.btnSave.TabIndex = 15
        Me.btnSave.Text = "Save"
        Me.btnSave.Name = "btnSave"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(570, 460)
        Me.btnCancel.Size = New System.Drawing.Size(170, 70)
        Me.btnCancel.TabIndex = 16
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.Name = "btnCancel"
        '
        'frmOptions
        '
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(760, 550)
        Me.Controls.Add(Me.grpBarcodeRepeater)
        Me.Controls.Add(Me.grpAntennas)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnCancel)
        Me.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Options"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkBarcodeRepeaterEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents lblComPort As System.Windows.Forms.Label
    Friend WithEvents txtBarcodeRepeaterComPort As System.Windows.Forms.TextBox
    Friend WithEvents lblEnabled As System.Windows.Forms.Label
    Friend WithEvents lblTxPower As System.Windows.Forms.Label
    Friend WithEvents lblRxSens As System.Windows.Forms.Label
    Friend WithEvents chkAntenna1Enabled As System.Windows.Forms.CheckBox
    Friend WithEvents numAntenna1TxPower As System.Windows.Forms.NumericUpDown
    Friend WithEvents numAntenna1RxSens As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkAntenna2Enabled As System.Windows.Forms.CheckBox
    Friend WithEvents numAntenna2TxPower As System.Windows.Forms.NumericUpDown
    Friend WithEvents numAntenna2RxSens As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkAntenna3Enabled As System.Windows.Forms.CheckBox
    Friend WithEvents numAntenna3TxPower As System.Windows.Forms.NumericUpDown
    Friend WithEvents numAntenna3RxSens As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkAntenna4Enabled As System.Windows.Forms.CheckBox
    Friend WithEvents numAntenna4TxPower As System.Windows.Forms.NumericUpDown
    Friend WithEvents numAntenna4RxSens As System.Windows.Forms.NumericUpDown
    Friend WithEvents grpBarcodeRepeater As System.Windows.Forms.GroupBox
    Friend WithEvents grpAntennas As System.Windows.Forms.GroupBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
End Namespace
