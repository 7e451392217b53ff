Namespace RenroVo.Sydarel.OrderCheck
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.XtraTabControl1 = New DevExpress.XtraTab.XtraTabControl
        Me.tabStartup = New DevExpress.XtraTab.XtraTabPage
        Me.Button1 = New System.Windows.Forms.Button
        Me.ProgressPanel1 = New DevExpress.XtraWaitForm.ProgressPanel
        Me.lblLogOnStatusMessage = New System.Windows.Forms.Label
        Me.tabEnterOrderNumber = New DevExpress.XtraTab.XtraTabPage
        Me.lblNonRFIDOrder = New System.Windows.Forms.Label
        Me.Button2 = New System.Windows.Forms.Button
        Me.btnLookUp = New System.Windows.Forms.Button
        Me.txtBarcode = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.tabScanOrder = New DevExpress.XtraTab.XtraTabPage
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
        Me.lblOrderNumber = New DevExpress.XtraEditors.LabelControl
        Me.lblExpectedQty = New DevExpress.XtraEditors.LabelControl
        Me.lblScannedQty = New DevExpress.XtraEditors.LabelControl
        Me.dgvCartContents = New System.Windows.Forms.DataGridView
        Me.colItemNumberDGV = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colDescriptionDGV = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.QtyOrdered = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colQuantityScannedDGV = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblInvalidTagCount = New System.Windows.Forms.Label
        Me.lblInvalidTag = New System.Windows.Forms.Label
        Me.btnCompleteScan = New System.Windows.Forms.Button
        Me.btnPauseScan = New System.Windows.Forms.Button
        Me.btnRescan = New System.Windows.Forms.Button
        Me.btnAbortScan = New System.Windows.Forms.Button
        Me.tabPausePallet = New DevExpress.XtraTab.XtraTabPage
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnResumeScan = New System.Windows.Forms.Button
        Me.tabVerifyPick = New DevExpress.XtraTab.XtraTabPage
        Me.btnCancelVerify = New System.Windows.Forms.Button
        Me.btnConfirmPick = New System.Windows.Forms.Button
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar3 = New DevExpress.XtraBars.Bar
        Me.bsiCoreStatus = New DevExpress.XtraBars.BarStaticItem
        Me.bsiRFIDStatus = New DevExpress.XtraBars.BarStaticItem
        Me.bsiBarcodeStatus = New DevExpress.XtraBars.BarStaticItem
        Me.bsiCurrentTime = New DevExpress.XtraBars.BarStaticItem
        Me.BarSubItem1 = New DevExpress.XtraBars.BarSubItem
        Me.barbtnOptions = New DevExpress.XtraBars.BarButtonItem
        Me.barbtnExit = New DevExpress.XtraBars.BarButtonItem
        Me.bsiVersion = New DevExpress.XtraBars.BarStaticItem
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl
        Me.tmrPeriodic = New System.Windows.Forms.Timer(Me.components)
        Me.tmrNonRFIDLabel = New System.Windows.Forms.Timer(Me.components)
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabControl1.SuspendLayout()
        Me.tabStartup.SuspendLayout()
        Me.tabEnterOrderNumber.SuspendLayout()
        Me.tabScanOrder.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        CType(Me.dgvCartContents, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.tabPausePallet.SuspendLayout()
        Me.tabVerifyPick.SuspendLayout()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DefaultLookAndFeel1
        '
        Me.DefaultLookAndFeel1.LookAndFeel.SkinName = "Blue"
        '
        'XtraTabControl1
        '
        Me.XtraTabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.XtraTabControl1.Location = New System.Drawing.Point(0, 0)
        Me.XtraTabControl1.Name = "XtraTabControl1"
        Me.XtraTabControl1.SelectedTabPage = Me.tabStartup
        Me.XtraTabControl1.Size = New System.Drawing.Size(1366, 727)
        Me.XtraTabControl1.TabIndex = 0
        Me.XtraTabControl1.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.tabStartup, Me.tabEnterOrderNumber, Me.tabScanOrder, Me.tabPausePallet, Me.tabVerifyPick})
        '
        'tabStartup
        '
        Me.tabStartup.Controls.Add(Me.Button1)
        Me.tabStartup.Controls.Add(Me.ProgressPanel1)
        Me.tabStartup.Controls.Add(Me.lblLogOnStatusMessage)
        Me.tabStartup.Name = "tabStartup"
        Me.tabStartup.Size = New System.Drawing.Size(1364, 695)
        Me.tabStartup.Text = "Startup"
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button1.Font = New System.Drawing.Font("Tahoma", 22.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(18, 954)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(245, 105)
        Me.Button1.TabIndex = 14
        Me.Button1.Text = "Exit"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'ProgressPanel1
        '
        Me.ProgressPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressPanel1.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.ProgressPanel1.Appearance.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProgressPanel1.Appearance.Options.UseBackColor = True
        Me.ProgressPanel1.Appearance.Options.UseFont = True
        Me.ProgressPanel1.AppearanceCaption.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProgressPanel1.AppearanceCaption.Options.UseFont = True
        Me.ProgressPanel1.AppearanceDescription.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProgressPanel1.AppearanceDescription.Options.UseFont = True
        Me.ProgressPanel1.Location = New System.Drawing.Point(499, 103)
        Me.ProgressPanel1.Name = "ProgressPanel1"
        Me.ProgressPanel1.ShowDescription = False
        Me.ProgressPanel1.Size = New System.Drawing.Size(730, 399)
        Me.ProgressPanel1.TabIndex = 13
        Me.ProgressPanel1.Text = "ProgressPanel1"
        '
        'lblLogOnStatusMessage
        '
        Me.lblLogOnStatusMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLogOnStatusMessage.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLogOnStatusMessage.Location = New System.Drawing.Point(3, 505)
        Me.lblLogOnStatusMessage.Name = "lblLogOnStatusMessage"
        Me.lblLogOnStatusMessage.Size = New System.Drawing.Size(1358, 156)
        Me.lblLogOnStatusMessage.TabIndex = 12
        Me.lblLogOnStatusMessage.Text = "Starting Up"
        Me.lblLogOnStatusMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tabEnterOrderNumber
        '
        Me.tabEnterOrderNumber.Controls.Add(Me.lblNonRFIDOrder)
        Me.tabEnterOrderNumber.Controls.Add(Me.Button2)
        Me.tabEnterOrderNumber.Controls.Add(Me.btnLookUp)
        Me.tabEnterOrderNumber.Controls.Add(Me.txtBarcode)
        Me.tabEnterOrderNumber.Controls.Add(Me.Label1)
        Me.tabEnterOrderNumber.Name = "tabEnterOrderNumber"
        Me.tabEnterOrderNumber.Size = New System.Drawing.Size(1364, 695)
        Me.tabEnterOrderNumber.Text = "Enter Pallet ID"
        '
        'lblNonRFIDOrder
        '
        Me.lblNonRFIDOrder.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblNonRFIDOrder.BackColor = System.Drawing.Color.Transparent
        Me.lblNonRFIDOrder.Font = New System.Drawing.Font("Tahoma", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNonRFIDOrder.ForeColor = System.Drawing.Color.Red
        Me.lblNonRFIDOrder.Location = New System.Drawing.Point(292, 481)
        Me.lblNonRFIDOrder.Name = "lblNonRFIDOrder"
        Me.lblNonRFIDOrder.Size = New System.Drawing.Size(818, 114)
        Me.lblNonRFIDOrder.TabIndex = 16
        Me.lblNonRFIDOrder.Tag = ""
        Me.lblNonRFIDOrder.Text = "Order not found - Non-RFID"
        Me.lblNonRFIDOrder.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblNonRFIDOrder.Visible = False
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button2.Font = New System.Drawing.Font("Tahoma", 22.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.Location = New System.Drawing.Point(18, 954)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(245, 105)
        Me.Button2.TabIndex = 15
        Me.Button2.Text = "Exit"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'btnLookUp
        '
        Me.btnLookUp.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnLookUp.Enabled = False
        Me.btnLookUp.Font = New System.Drawing.Font("Tahoma", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLookUp.Location = New System.Drawing.Point(474, 324)
        Me.btnLookUp.Name = "btnLookUp"
        Me.btnLookUp.Size = New System.Drawing.Size(454, 123)
        Me.btnLookUp.TabIndex = 12
        Me.btnLookUp.Tag = "Press to the Look Up Button to Continue."
        Me.btnLookUp.Text = "Look Up"
        Me.btnLookUp.UseVisualStyleBackColor = True
        '
        'txtBarcode
        '
        Me.txtBarcode.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtBarcode.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBarcode.Location = New System.Drawing.Point(357, 199)
        Me.txtBarcode.Name = "txtBarcode"
        Me.txtBarcode.Size = New System.Drawing.Size(688, 45)
        Me.txtBarcode.TabIndex = 11
        Me.txtBarcode.Text = "37447000000117499"
        Me.txtBarcode.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(292, 103)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(818, 61)
        Me.Label1.TabIndex = 10
        Me.Label1.Tag = "Enter a Pallet ID and Click Look Up to Continue"
        Me.Label1.Text = "Enter Pallet ID"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tabScanOrder
        '
        Me.tabScanOrder.Controls.Add(Me.TableLayoutPanel1)
        Me.tabScanOrder.Controls.Add(Me.btnCompleteScan)
        Me.tabScanOrder.Controls.Add(Me.btnPauseScan)
        Me.tabScanOrder.Controls.Add(Me.btnRescan)
        Me.tabScanOrder.Controls.Add(Me.btnAbortScan)
        Me.tabScanOrder.Name = "tabScanOrder"
        Me.tabScanOrder.Size = New System.Drawing.Size(1364, 695)
        Me.tabScanOrder.Text = "Scan Order"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 206.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.FlowLayoutPanel1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.dgvCartContents, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 1, 0)
        Me.TableLayoutPanel1.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.23596!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 88.76405!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1358, 614)
        Me.TableLayoutPanel1.TabIndex = 20
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.lblOrderNumber)
        Me.FlowLayoutPanel1.Controls.Add(Me.lblExpectedQty)
        Me.FlowLayoutPanel1.Controls.Add(Me.lblScannedQty)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(1146, 62)
        Me.FlowLayoutPanel1.TabIndex = 21
        '
        'lblOrderNumber
        '
        Me.lblOrderNumber.Appearance.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOrderNumber.Appearance.Options.UseFont = True
        Me.lblOrderNumber.Location = New System.Drawing.Point(3, 3)
        Me.lblOrderNumber.Name = "lblOrderNumber"
        Me.lblOrderNumber.Size = New System.Drawing.Size(209, 41)
        Me.lblOrderNumber.TabIndex = 1
        Me.lblOrderNumber.Text = "Order #: "
        '
        'lblExpectedQty
        '
        Me.lblExpectedQty.Appearance.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExpectedQty.Appearance.Options.UseFont = True
        Me.lblExpectedQty.Location = New System.Drawing.Point(218, 3)
        Me.lblExpectedQty.Name = "lblExpectedQty"
        Me.lblExpectedQty.Padding = New System.Windows.Forms.Padding(50, 0, 0, 0)
        Me.lblExpectedQty.Size = New System.Drawing.Size(300, 41)
        Me.lblExpectedQty.TabIndex = 3
        Me.lblExpectedQty.Tag = "Expected Qty: {0}"
        Me.lblExpectedQty.Text = "Expected Qty: "
        '
        'lblScannedQty
        '
        Me.lblScannedQty.Appearance.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScannedQty.Appearance.Options.UseFont = True
        Me.lblScannedQty.Location = New System.Drawing.Point(524, 3)
        Me.lblScannedQty.Name = "lblScannedQty"
        Me.lblScannedQty.Padding = New System.Windows.Forms.Padding(50, 0, 0, 0)
        Me.lblScannedQty.Size = New System.Drawing.Size(300, 41)
        Me.lblScannedQty.TabIndex = 2
        Me.lblScannedQty.Tag = "Scanned Qty: {0}"
        Me.lblScannedQty.Text = "Scanned Qty: "
        '
        'dgvCartContents
        '
        Me.dgvCartContents.AllowUserToAddRows = False
        Me.dgvCartContents.AllowUserToDeleteRows = False
        Me.dgvCartContents.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvCartContents.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvCartContents.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvCartContents.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colItemNumberDGV, Me.colDescriptionDGV, Me.QtyOrdered, Me.colQuantityScannedDGV})
        Me.TableLayoutPanel1.SetColumnSpan(Me.dgvCartContents, 2)
        Me.dgvCartContents.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvCartContents.Location = New System.Drawing.Point(4, 72)
        Me.dgvCartContents.Margin = New System.Windows.Forms.Padding(4)
        Me.dgvCartContents.Name = "dgvCartContents"
        Me.dgvCartContents.ReadOnly = True
        Me.dgvCartContents.RowHeadersVisible = False
        Me.dgvCartContents.RowHeadersWidth = 51
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.Gainsboro
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        Me.dgvCartContents.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvCartContents.RowTemplate.Height = 32
        Me.dgvCartContents.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvCartContents.Size = New System.Drawing.Size(1350, 538)
        Me.dgvCartContents.TabIndex = 18
        '
        'colItemNumberDGV
        '
        Me.colItemNumberDGV.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colItemNumberDGV.HeaderText = "Item Number"
        Me.colItemNumberDGV.MinimumWidth = 450
        Me.colItemNumberDGV.Name = "colItemNumberDGV"
        Me.colItemNumberDGV.ReadOnly = True
        Me.colItemNumberDGV.Width = 450
        '
        'colDescriptionDGV
        '
        Me.colDescriptionDGV.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colDescriptionDGV.HeaderText = "Item Description"
        Me.colDescriptionDGV.MinimumWidth = 500
        Me.colDescriptionDGV.Name = "colDescriptionDGV"
        Me.colDescriptionDGV.ReadOnly = True
        Me.colDescriptionDGV.Visible = False
        '
        'QtyOrdered
        '
        Me.QtyOrdered.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.QtyOrdered.HeaderText = "Ordered Qty"
        Me.QtyOrdered.MinimumWidth = 140
        Me.QtyOrdered.Name = "QtyOrdered"
        Me.QtyOrdered.ReadOnly = True
        Me.QtyOrdered.Visible = False
        Me.QtyOrdered.Width = 140
        '
        'colQuantityScannedDGV
        '
        Me.colQuantityScannedDGV.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colQuantityScannedDGV.HeaderText = "RFID Qty"
        Me.colQuantityScannedDGV.MinimumWidth = 145
        Me.colQuantityScannedDGV.Name = "colQuantityScannedDGV"
        Me.colQuantityScannedDGV.ReadOnly = True
        Me.colQuantityScannedDGV.Width = 180
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblInvalidTagCount)
        Me.Panel1.Controls.Add(Me.lblInvalidTag)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(1155, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(200, 62)
        Me.Panel1.TabIndex = 22
        '
        'lblInvalidTagCount
        '
        Me.lblInvalidTagCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInvalidTagCount.BackColor = System.Drawing.Color.White
        Me.lblInvalidTagCount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblInvalidTagCount.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInvalidTagCount.Location = New System.Drawing.Point(131, 32)
        Me.lblInvalidTagCount.Name = "lblInvalidTagCount"
        Me.lblInvalidTagCount.Size = New System.Drawing.Size(52, 28)
        Me.lblInvalidTagCount.TabIndex = 22
        Me.lblInvalidTagCount.Text = "0"
        Me.lblInvalidTagCount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblInvalidTag
        '
        Me.lblInvalidTag.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInvalidTag.AutoSize = True
        Me.lblInvalidTag.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInvalidTag.Location = New System.Drawing.Point(127, 3)
        Me.lblInvalidTag.Name = "lblInvalidTag"
        Me.lblInvalidTag.Size = New System.Drawing.Size(70, 28)
        Me.lblInvalidTag.TabIndex = 23
        Me.lblInvalidTag.Text = "Invalids"
        '
        'btnCompleteScan
        '
        Me.btnCompleteScan.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCompleteScan.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCompleteScan.Image = My.Resources.Resources.box_closed
        Me.btnCompleteScan.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCompleteScan.Location = New System.Drawing.Point(1085, 623)
        Me.btnCompleteScan.Name = "btnCompleteScan"
        Me.btnCompleteScan.Size = New System.Drawing.Size(276, 63)
        Me.btnCompleteScan.TabIndex = 11
        Me.btnCompleteScan.Text = "Complete"
        Me.btnCompleteScan.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCompleteScan.UseVisualStyleBackColor = True
        '
        'btnPauseScan
        '
        Me.btnPauseScan.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPauseScan.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPauseScan.Image = My.Resources.Resources.box_add
        Me.btnPauseScan.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnPauseScan.Location = New System.Drawing.Point(844, 623)
        Me.btnPauseScan.Name = "btnPauseScan"
        Me.btnPauseScan.Size = New System.Drawing.Size(235, 63)
        Me.btnPauseScan.TabIndex = 10
        Me.btnPauseScan.Text = "Pause"
        Me.btnPauseScan.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnPauseScan.UseVisualStyleBackColor = True
        '
        'btnRescan
        '
        Me.btnRescan.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRescan.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRescan.Image = My.Resources.Resources.refresh
        Me.btnRescan.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRescan.Location = New System.Drawing.Point(234, 623)
        Me.btnRescan.Name = "btnRescan"
        Me.btnRescan.Size = New System.Drawing.Size(251, 63)
        Me.btnRescan.TabIndex = 9
        Me.btnRescan.Text = "Rescan"
        Me.btnRescan.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnRescan.UseVisualStyleBackColor = True
        '
        'btnAbortScan
        '
        Me.btnAbortScan.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAbortScan.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAbortScan.Image = My.Resources.Resources.error48
        Me.btnAbortScan.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAbortScan.Location = New System.Drawing.Point(3, 623)
        Me.btnAbortScan.Name = "btnAbortScan"
        Me.btnAbortScan.Size = New System.Drawing.Size(225, 63)
        Me.btnAbortScan.TabIndex = 7
        Me.btnAbortScan.Text = "Abort"
        Me.btnAbortScan.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAbortScan.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAbortScan.UseVisualStyleBackColor = True
        '
        'tabPausePallet
        '
        Me.tabPausePallet.Controls.Add(Me.Label3)
        Me.tabPausePallet.Controls.Add(Me.btnResumeScan)
        Me.tabPausePallet.Name = "tabPausePallet"
        Me.tabPausePallet.Size = New System.Drawing.Size(1364, 695)
        Me.tabPausePallet.Text = "Pallet Paused"
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BackColor = System.Drawing.Color.White
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 65.0!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(42, 76)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(1284, 201)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Pallet Paused"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnResumeScan
        '
        Me.btnResumeScan.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnResumeScan.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnResumeScan.Image = My.Resources.Resources.box_into
        Me.btnResumeScan.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnResumeScan.Location = New System.Drawing.Point(416, 427)
        Me.btnResumeScan.Name = "btnResumeScan"
        Me.btnResumeScan.Size = New System.Drawing.Size(561, 197)
        Me.btnResumeScan.TabIndex = 10
        Me.btnResumeScan.Text = "Resume"
        Me.btnResumeScan.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnResumeScan.UseVisualStyleBackColor = True
        '
        'tabVerifyPick
        '
        Me.tabVerifyPick.Controls.Add(Me.btnCancelVerify)
        Me.tabVerifyPick.Controls.Add(Me.btnConfirmPick)
        Me.tabVerifyPick.Name = "tabVerifyPick"
        Me.tabVerifyPick.Size = New System.Drawing.Size(1364, 695)
        Me.tabVerifyPick.Text = "Verify Pick"
        '
        'btnCancelVerify
        '
        Me.btnCancelVerify.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelVerify.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancelVerify.Image = My.Resources.Resources.box_previous
        Me.btnCancelVerify.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCancelVerify.Location = New System.Drawing.Point(43, 189)
        Me.btnCancelVerify.Name = "btnCancelVerify"
        Me.btnCancelVerify.Size = New System.Drawing.Size(558, 231)
        Me.btnCancelVerify.TabIndex = 12
        Me.btnCancelVerify.Text = "Cancel"
        Me.btnCancelVerify.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCancelVerify.UseVisualStyleBackColor = True
        '
        'btnConfirmPick
        '
        Me.btnConfirmPick.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnConfirmPick.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnConfirmPick.Image = My.Resources.Resources.package_ok
        Me.btnConfirmPick.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnConfirmPick.Location = New System.Drawing.Point(745, 189)
        Me.btnConfirmPick.Name = "btnConfirmPick"
        Me.btnConfirmPick.Size = New System.Drawing.Size(587, 231)
        Me.btnConfirmPick.TabIndex = 11
        Me.btnConfirmPick.Text = "Confirm"
        Me.btnConfirmPick.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnConfirmPick.UseVisualStyleBackColor = True
        '
        'BarManager1
        '
        Me.BarManager1.AllowCustomization = False
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar3})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.bsiCoreStatus, Me.bsiRFIDStatus, Me.bsiBarcodeStatus, Me.bsiCurrentTime, Me.BarSubItem1, Me.barbtnOptions, Me.barbtnExit, Me.bsiVersion})
        Me.BarManager1.MaxItemId = 9
        Me.BarManager1.StatusBar = Me.Bar3
        '
        'Bar3
        '
        Me.Bar3.BarAppearance.Hovered.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bar3.BarAppearance.Hovered.Options.UseFont = True
        Me.Bar3.BarAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bar3.BarAppearance.Normal.Options.UseFont = True
        Me.Bar3.BarAppearance.Pressed.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bar3.BarAppearance.Pressed.Options.UseFont = True
        Me.Bar3.BarName = "StatusBar"
        Me.Bar3.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Bottom
        Me.Bar3.DockCol = 0
        Me.Bar3.DockRow = 0
        Me.Bar3.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom
        Me.Bar3.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bsiCoreStatus), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.bsiRFIDStatus, "Status", True), New DevExpress.XtraBars.LinkPersistInfo(Me.bsiBarcodeStatus, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bsiCurrentTime, True), New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.bsiVersion, True)})
        Me.Bar3.OptionsBar.AllowQuickCustomization = False
        Me.Bar3.OptionsBar.DisableClose = True
        Me.Bar3.OptionsBar.DisableCustomization = True
        Me.Bar3.OptionsBar.DrawDragBorder = False
        Me.Bar3.OptionsBar.UseWholeRow = True
        Me.Bar3.Text = "StatusBar"
        '
        'bsiCoreStatus
        '
        Me.bsiCoreStatus.Caption = "Core Status"
        Me.bsiCoreStatus.Id = 0
        Me.bsiCoreStatus.ItemAppearance.Normal.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.bsiCoreStatus.ItemAppearance.Normal.ForeColor = System.Drawing.Color.Black
        Me.bsiCoreStatus.ItemAppearance.Normal.Options.UseBackColor = True
        Me.bsiCoreStatus.ItemAppearance.Normal.Options.UseForeColor = True
        Me.bsiCoreStatus.Name = "bsiCoreStatus"
        Me.bsiCoreStatus.TextAlignment = System.Drawing.StringAlignment.Center
        '
        'bsiRFIDStatus
        '
        Me.bsiRFIDStatus.Caption = "Status"
        Me.bsiRFIDStatus.Id = 1
        Me.bsiRFIDStatus.ItemAppearance.Normal.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.bsiRFIDStatus.ItemAppearance.Normal.ForeColor = System.Drawing.Color.Black
        Me.bsiRFIDStatus.ItemAppearance.Normal.Options.UseBackColor = True
        Me.bsiRFIDStatus.ItemAppearance.Normal.Options.UseForeColor = True
        Me.bsiRFIDStatus.Name = "bsiRFIDStatus"
        '
        'bsiBarcodeStatus
        '
        Me.bsiBarcodeStatus.Caption = "Barcode Status"
        Me.bsiBarcodeStatus.Id = 2
        Me.bsiBarcodeStatus.ItemAppearance.Normal.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.bsiBarcodeStatus.ItemAppearance.Normal.ForeColor = System.Drawing.Color.Black
        Me.bsiBarcodeStatus.ItemAppearance.Normal.Options.UseBackColor = True
        Me.bsiBarcodeStatus.ItemAppearance.Normal.Options.UseForeColor = True
        Me.bsiBarcodeStatus.Name = "bsiBarcodeStatus"
        Me.bsiBarcodeStatus.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'bsiCurrentTime
        '
        Me.bsiCurrentTime.AutoSize = DevExpress.XtraBars.BarStaticItemSize.Spring
        Me.bsiCurrentTime.Caption = "Date / Time"
        Me.bsiCurrentTime.Id = 4
        Me.bsiCurrentTime.Name = "bsiCurrentTime"
        Me.bsiCurrentTime.Size = New System.Drawing.Size(32, 0)
        Me.bsiCurrentTime.TextAlignment = System.Drawing.StringAlignment.Center
        Me.bsiCurrentTime.Width = 32
        '
        'BarSubItem1
        '
        Me.BarSubItem1.Caption = "Menu"
        Me.BarSubItem1.Id = 6
        Me.BarSubItem1.ItemInMenuAppearance.Hovered.Font = New System.Drawing.Font("Tahoma", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BarSubItem1.ItemInMenuAppearance.Hovered.Options.UseFont = True
        Me.BarSubItem1.ItemInMenuAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BarSubItem1.ItemInMenuAppearance.Normal.Options.UseFont = True
        Me.BarSubItem1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.barbtnOptions), New DevExpress.XtraBars.LinkPersistInfo(Me.barbtnExit, True)})
        Me.BarSubItem1.Name = "BarSubItem1"
        '
        'barbtnOptions
        '
        Me.barbtnOptions.Caption = "Options"
        Me.barbtnOptions.Id = 7
        Me.barbtnOptions.ItemInMenuAppearance.Hovered.Font = New System.Drawing.Font("Tahoma", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.barbtnOptions.ItemInMenuAppearance.Hovered.Options.UseFont = True
        Me.barbtnOptions.ItemInMenuAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.barbtnOptions.ItemInMenuAppearance.Normal.Options.UseFont = True
        Me.barbtnOptions.Name = "barbtnOptions"
        '
        'barbtnExit
        '
        Me.barbtnExit.Caption = "Exit"
        Me.barbtnExit.Id = 8
        Me.barbtnExit.ItemInMenuAppearance.Hovered.Font = New System.Drawing.Font("Tahoma", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.barbtnExit.ItemInMenuAppearance.Hovered.Options.UseFont = True
        Me.barbtnExit.ItemInMenuAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.barbtnExit.ItemInMenuAppearance.Normal.Options.UseFont = True
        Me.barbtnExit.Name = "barbtnExit"
        '
        'bsiVersion
        '
        Me.bsiVersion.Border = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.bsiVersion.Caption = "Version: 0.01"
        Me.bsiVersion.Id = 3
        Me.bsiVersion.ItemAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bsiVersion.ItemAppearance.Normal.Options.UseFont = True
        Me.bsiVersion.Name = "bsiVersion"
        Me.bsiVersion.TextAlignment = System.Drawing.StringAlignment.Far
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Manager = Me.BarManager1
        Me.barDockControlTop.Size = New System.Drawing.Size(1366, 0)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 723)
        Me.barDockControlBottom.Manager = Me.BarManager1
        Me.barDockControlBottom.Size = New System.Drawing.Size(1366, 45)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlLeft.Manager = Me.BarManager1
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 723)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(1366, 0)
        Me.barDockControlRight.Manager = Me.BarManager1
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 723)
        '
        'tmrPeriodic
        '
        '
        'tmrNonRFIDLabel
        '
        Me.tmrNonRFIDLabel.Interval = 5000
        '
        'frmMain
        '
        Me.Appearance.Options.UseFont = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1366, 768)
        Me.Controls.Add(Me.XtraTabControl1)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IconOptions.Icon = CType(resources.GetObject("frmMain.IconOptions.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sydarel Assy - Order Check"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabControl1.ResumeLayout(False)
        Me.tabStartup.ResumeLayout(False)
        Me.tabEnterOrderNumber.ResumeLayout(False)
        Me.tabEnterOrderNumber.PerformLayout()
        Me.tabScanOrder.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        CType(Me.dgvCartContents, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.tabPausePallet.ResumeLayout(False)
        Me.tabVerifyPick.ResumeLayout(False)
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents XtraTabControl1 As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents tabStartup As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents tabEnterOrderNumber As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar3 As DevExpress.XtraBars.Bar
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents bsiCoreStatus As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents bsiRFIDStatus As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents bsiBarcodeStatus As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents bsiCurrentTime As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents bsiVersion As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents ProgressPanel1 As DevExpress.XtraWaitForm.ProgressPanel
    Friend WithEvents lblLogOnStatusMessage As System.Windows.Forms.Label
    Friend WithEvents tabScanOrder As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents btnLookUp As System.Windows.Forms.Button
    Friend WithEvents txtBarcode As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblScannedQty As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblOrderNumber As DevExpress.XtraEditors.LabelControl
    Friend WithEvents tmrPeriodic As System.Windows.Forms.Timer
    Friend WithEvents btnCompleteScan As System.Windows.Forms.Button
    Friend WithEvents btnPauseScan As System.Windows.Forms.Button
    Friend WithEvents btnRescan As System.Windows.Forms.Button
    Friend WithEvents btnAbortScan As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents tabPausePallet As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents btnResumeScan As System.Windows.Forms.Button
    Friend WithEvents dgvCartContents As System.Windows.Forms.DataGridView
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents BarSubItem1 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents barbtnOptions As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barbtnExit As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents lblExpectedQty As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblInvalidTagCount As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblInvalidTag As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tabVerifyPick As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents btnConfirmPick As System.Windows.Forms.Button
    Friend WithEvents btnCancelVerify As System.Windows.Forms.Button
    Friend WithEvents lblNonRFIDOrder As System.Windows.Forms.Label
    Friend WithEvents tmrNonRFIDLabel As System.Windows.Forms.Timer
    Friend WithEvents colItemNumberDGV As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDescriptionDGV As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents QtyOrdered As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colQuantityScannedDGV As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
End Namespace
