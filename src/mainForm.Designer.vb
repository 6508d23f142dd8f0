Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class mainForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの破棄をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mainForm))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OperationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpLoadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DownLoadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VisibleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VisibleToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.VisibleToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.CSVLoad = New System.Windows.Forms.ToolStripButton()
        Me.CSVSave = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.UpLoad = New System.Windows.Forms.ToolStripButton()
        Me.DownLoad = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.Report = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.cmbPortName = New System.Windows.Forms.ToolStripComboBox()
        Me.CommuatioPortToolStripLabel = New System.Windows.Forms.ToolStripLabel()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.CommunicationResult = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ReciveToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SendToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusStripYMD = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusStripHS = New System.Windows.Forms.ToolStripStatusLabel()
        Me.saveCSVFiledlg = New System.Windows.Forms.SaveFileDialog()
        Me.openCSVFiledlg = New System.Windows.Forms.OpenFileDialog()
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.StatusStrip2 = New System.Windows.Forms.StatusStrip()
        Me.CharColorToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.CharToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.CharToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.CharToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.CharToolStripStatusLabel4 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel8 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.BGColorToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusBColor2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel9 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusBColor1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel7 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PILCToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SerNoToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.VerToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.DataGridView1 = New PXELoader.DataGridViewEx()
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.StatusStrip2.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.OperationToolStripMenuItem, Me.VisibleToolStripMenuItem, Me.ReportToolStripMenuItem, Me.OptionsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(6, 6, 0, 3)
        Me.MenuStrip1.Size = New System.Drawing.Size(1008, 28)
        Me.MenuStrip1.Stretch = False
        Me.MenuStrip1.TabIndex = 2
        Me.MenuStrip1.TabStop = True
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LoadToolStripMenuItem, Me.SaveToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(39, 19)
        Me.FileToolStripMenuItem.Text = "&File"
        Me.FileToolStripMenuItem.ToolTipText = "File"
        '
        'LoadToolStripMenuItem
        '
        Me.LoadToolStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.LoadToolStripMenuItem.Name = "LoadToolStripMenuItem"
        Me.LoadToolStripMenuItem.Size = New System.Drawing.Size(102, 22)
        Me.LoadToolStripMenuItem.Text = "&Load"
        Me.LoadToolStripMenuItem.ToolTipText = "CSV Load"
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(102, 22)
        Me.SaveToolStripMenuItem.Text = "&Save"
        Me.SaveToolStripMenuItem.ToolTipText = "CSV Save"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(102, 22)
        Me.ExitToolStripMenuItem.Text = "&Exit"
        '
        'OperationToolStripMenuItem
        '
        Me.OperationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UpLoadToolStripMenuItem, Me.DownLoadToolStripMenuItem})
        Me.OperationToolStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.OperationToolStripMenuItem.Name = "OperationToolStripMenuItem"
        Me.OperationToolStripMenuItem.Size = New System.Drawing.Size(73, 19)
        Me.OperationToolStripMenuItem.Text = "O&peration"
        '
        'UpLoadToolStripMenuItem
        '
        Me.UpLoadToolStripMenuItem.Name = "UpLoadToolStripMenuItem"
        Me.UpLoadToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.UpLoadToolStripMenuItem.Text = "PX&E->PC"
        '
        'DownLoadToolStripMenuItem
        '
        Me.DownLoadToolStripMenuItem.Name = "DownLoadToolStripMenuItem"
        Me.DownLoadToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.DownLoadToolStripMenuItem.Text = "P&C->PXE"
        '
        'VisibleToolStripMenuItem
        '
        Me.VisibleToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VisibleToolStripMenuItem1, Me.VisibleToolStripMenuItem2})
        Me.VisibleToolStripMenuItem.Name = "VisibleToolStripMenuItem"
        Me.VisibleToolStripMenuItem.Size = New System.Drawing.Size(58, 19)
        Me.VisibleToolStripMenuItem.Text = "表示(&V)"
        '
        'VisibleToolStripMenuItem1
        '
        Me.VisibleToolStripMenuItem1.Checked = True
        Me.VisibleToolStripMenuItem1.CheckOnClick = True
        Me.VisibleToolStripMenuItem1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.VisibleToolStripMenuItem1.Name = "VisibleToolStripMenuItem1"
        Me.VisibleToolStripMenuItem1.Size = New System.Drawing.Size(189, 22)
        Me.VisibleToolStripMenuItem1.Text = "説明列の表示"
        '
        'VisibleToolStripMenuItem2
        '
        Me.VisibleToolStripMenuItem2.Checked = True
        Me.VisibleToolStripMenuItem2.CheckOnClick = True
        Me.VisibleToolStripMenuItem2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.VisibleToolStripMenuItem2.Name = "VisibleToolStripMenuItem2"
        Me.VisibleToolStripMenuItem2.Size = New System.Drawing.Size(189, 22)
        Me.VisibleToolStripMenuItem2.Text = "形式、シリアル№の表示"
        '
        'ReportToolStripMenuItem
        '
        Me.ReportToolStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ReportToolStripMenuItem.Name = "ReportToolStripMenuItem"
        Me.ReportToolStripMenuItem.Size = New System.Drawing.Size(56, 19)
        Me.ReportToolStripMenuItem.Text = "&Report"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(62, 19)
        Me.OptionsToolStripMenuItem.Text = "&Options"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem1, Me.HelpToolStripMenuItem2})
        Me.HelpToolStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(45, 19)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'HelpToolStripMenuItem1
        '
        Me.HelpToolStripMenuItem1.Name = "HelpToolStripMenuItem1"
        Me.HelpToolStripMenuItem1.Size = New System.Drawing.Size(143, 22)
        Me.HelpToolStripMenuItem1.Text = "ヘルプの表示"
        '
        'HelpToolStripMenuItem2
        '
        Me.HelpToolStripMenuItem2.Name = "HelpToolStripMenuItem2"
        Me.HelpToolStripMenuItem2.Size = New System.Drawing.Size(143, 22)
        Me.HelpToolStripMenuItem2.Text = "バージョン情報"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.AllowDrop = True
        Me.ToolStrip1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStrip1.GripMargin = New System.Windows.Forms.Padding(2, 2, 0, 0)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CSVLoad, Me.CSVSave, Me.ToolStripSeparator1, Me.UpLoad, Me.DownLoad, Me.ToolStripSeparator2, Me.Report, Me.ToolStripSeparator3, Me.ToolStripLabel2, Me.cmbPortName, Me.CommuatioPortToolStripLabel})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 28)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Padding = New System.Windows.Forms.Padding(0, 4, 0, 8)
        Me.ToolStrip1.Size = New System.Drawing.Size(1008, 47)
        Me.ToolStrip1.TabIndex = 3
        Me.ToolStrip1.TabStop = True
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'CSVLoad
        '
        Me.CSVLoad.Image = CType(resources.GetObject("CSVLoad.Image"), System.Drawing.Image)
        Me.CSVLoad.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CSVLoad.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.CSVLoad.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CSVLoad.Margin = New System.Windows.Forms.Padding(0)
        Me.CSVLoad.Name = "CSVLoad"
        Me.CSVLoad.Size = New System.Drawing.Size(39, 35)
        Me.CSVLoad.Text = "Load"
        Me.CSVLoad.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CSVLoad.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'CSVSave
        '
        Me.CSVSave.Image = CType(resources.GetObject("CSVSave.Image"), System.Drawing.Image)
        Me.CSVSave.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CSVSave.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.CSVSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CSVSave.Margin = New System.Windows.Forms.Padding(0)
        Me.CSVSave.Name = "CSVSave"
        Me.CSVSave.Size = New System.Drawing.Size(38, 35)
        Me.CSVSave.Text = "Save"
        Me.CSVSave.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CSVSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 35)
        '
        'UpLoad
        '
        Me.UpLoad.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.UpLoad.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.UpLoad.Image = My.Resources.Resources.UpLoad
        Me.UpLoad.ImageTransparentColor = System.Drawing.Color.White
        Me.UpLoad.Margin = New System.Windows.Forms.Padding(0)
        Me.UpLoad.Name = "UpLoad"
        Me.UpLoad.Size = New System.Drawing.Size(62, 35)
        Me.UpLoad.Text = "PXE->PC"
        Me.UpLoad.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.UpLoad.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'DownLoad
        '
        Me.DownLoad.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.DownLoad.Image = My.Resources.Resources.DownLoad
        Me.DownLoad.ImageTransparentColor = System.Drawing.Color.White
        Me.DownLoad.Margin = New System.Windows.Forms.Padding(0)
        Me.DownLoad.Name = "DownLoad"
        Me.DownLoad.Size = New System.Drawing.Size(62, 35)
        Me.DownLoad.Text = "PC->PXE"
        Me.DownLoad.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.DownLoad.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 35)
        '
        'Report
        '
        Me.Report.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Report.Image = CType(resources.GetObject("Report.Image"), System.Drawing.Image)
        Me.Report.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Report.Margin = New System.Windows.Forms.Padding(0)
        Me.Report.Name = "Report"
        Me.Report.Size = New System.Drawing.Size(48, 35)
        Me.Report.Text = "Report"
        Me.Report.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Report.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 35)
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(10, 32)
        Me.ToolStripLabel2.Text = " "
        '
        'cmbPortName
        '
        Me.cmbPortName.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.cmbPortName.AutoSize = False
        Me.cmbPortName.AutoToolTip = True
        Me.cmbPortName.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.cmbPortName.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.cmbPortName.Name = "cmbPortName"
        Me.cmbPortName.Size = New System.Drawing.Size(100, 23)
        '
        'CommuatioPortToolStripLabel
        '
        Me.CommuatioPortToolStripLabel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.CommuatioPortToolStripLabel.Name = "CommuatioPortToolStripLabel"
        Me.CommuatioPortToolStripLabel.Size = New System.Drawing.Size(65, 32)
        Me.CommuatioPortToolStripLabel.Text = " 通信ポート:"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CommunicationResult, Me.ReciveToolStripStatusLabel, Me.SendToolStripStatusLabel, Me.StatusStripYMD, Me.StatusStripHS})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 574)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(1008, 28)
        Me.StatusStrip1.TabIndex = 4
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'CommunicationResult
        '
        Me.CommunicationResult.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.CommunicationResult.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.CommunicationResult.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.CommunicationResult.Name = "CommunicationResult"
        Me.CommunicationResult.Size = New System.Drawing.Size(679, 23)
        Me.CommunicationResult.Spring = True
        Me.CommunicationResult.Text = "データを更新しました。"
        Me.CommunicationResult.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ReciveToolStripStatusLabel
        '
        Me.ReciveToolStripStatusLabel.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.ReciveToolStripStatusLabel.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.ReciveToolStripStatusLabel.Image = My.Resources.Resources.StateOff
        Me.ReciveToolStripStatusLabel.ImageTransparentColor = System.Drawing.Color.White
        Me.ReciveToolStripStatusLabel.Name = "ReciveToolStripStatusLabel"
        Me.ReciveToolStripStatusLabel.Size = New System.Drawing.Size(78, 23)
        Me.ReciveToolStripStatusLabel.Text = "受信状態:"
        Me.ReciveToolStripStatusLabel.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'SendToolStripStatusLabel
        '
        Me.SendToolStripStatusLabel.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.SendToolStripStatusLabel.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.SendToolStripStatusLabel.Image = My.Resources.Resources.StateOff
        Me.SendToolStripStatusLabel.ImageTransparentColor = System.Drawing.Color.White
        Me.SendToolStripStatusLabel.Name = "SendToolStripStatusLabel"
        Me.SendToolStripStatusLabel.Size = New System.Drawing.Size(78, 23)
        Me.SendToolStripStatusLabel.Text = "送信状態:"
        Me.SendToolStripStatusLabel.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'StatusStripYMD
        '
        Me.StatusStripYMD.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.StatusStripYMD.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.StatusStripYMD.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.StatusStripYMD.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.StatusStripYMD.Name = "StatusStripYMD"
        Me.StatusStripYMD.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.StatusStripYMD.RightToLeftAutoMirrorImage = True
        Me.StatusStripYMD.Size = New System.Drawing.Size(96, 23)
        Me.StatusStripYMD.Text = "2013年1月31日"
        '
        'StatusStripHS
        '
        Me.StatusStripHS.AutoSize = False
        Me.StatusStripHS.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.StatusStripHS.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.StatusStripHS.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.StatusStripHS.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.StatusStripHS.Name = "StatusStripHS"
        Me.StatusStripHS.Size = New System.Drawing.Size(60, 23)
        Me.StatusStripHS.Text = "11:30"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.SplitContainer1.Location = New System.Drawing.Point(4, 98)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.DataGridView1)
        Me.SplitContainer1.Size = New System.Drawing.Size(1000, 475)
        Me.SplitContainer1.SplitterDistance = 146
        Me.SplitContainer1.SplitterWidth = 1
        Me.SplitContainer1.TabIndex = 5
        Me.SplitContainer1.TabStop = False
        '
        'StatusStrip2
        '
        Me.StatusStrip2.BackColor = System.Drawing.SystemColors.Control
        Me.StatusStrip2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.StatusStrip2.Dock = System.Windows.Forms.DockStyle.Top
        Me.StatusStrip2.GripMargin = New System.Windows.Forms.Padding(2, 0, 2, 2)
        Me.StatusStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CharColorToolStripStatusLabel, Me.CharToolStripStatusLabel1, Me.CharToolStripStatusLabel2, Me.CharToolStripStatusLabel3, Me.CharToolStripStatusLabel4, Me.ToolStripStatusLabel8, Me.BGColorToolStripStatusLabel, Me.ToolStripStatusBColor2, Me.ToolStripStatusLabel9, Me.ToolStripStatusBColor1, Me.ToolStripStatusLabel7, Me.PILCToolStripStatusLabel, Me.SerNoToolStripStatusLabel, Me.VerToolStripStatusLabel})
        Me.StatusStrip2.Location = New System.Drawing.Point(0, 75)
        Me.StatusStrip2.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.StatusStrip2.Name = "StatusStrip2"
        Me.StatusStrip2.Size = New System.Drawing.Size(1008, 25)
        Me.StatusStrip2.SizingGrip = False
        Me.StatusStrip2.TabIndex = 0
        Me.StatusStrip2.Text = "StatusStrip2"
        '
        'CharColorToolStripStatusLabel
        '
        Me.CharColorToolStripStatusLabel.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.CharColorToolStripStatusLabel.Name = "CharColorToolStripStatusLabel"
        Me.CharColorToolStripStatusLabel.Size = New System.Drawing.Size(64, 22)
        Me.CharColorToolStripStatusLabel.Text = " 文字色： "
        '
        'CharToolStripStatusLabel1
        '
        Me.CharToolStripStatusLabel1.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.CharToolStripStatusLabel1.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.CharToolStripStatusLabel1.Name = "CharToolStripStatusLabel1"
        Me.CharToolStripStatusLabel1.Size = New System.Drawing.Size(36, 22)
        Me.CharToolStripStatusLabel1.Text = "説明"
        '
        'CharToolStripStatusLabel2
        '
        Me.CharToolStripStatusLabel2.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.CharToolStripStatusLabel2.ForeColor = System.Drawing.Color.Blue
        Me.CharToolStripStatusLabel2.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.CharToolStripStatusLabel2.Name = "CharToolStripStatusLabel2"
        Me.CharToolStripStatusLabel2.Size = New System.Drawing.Size(36, 22)
        Me.CharToolStripStatusLabel2.Text = "入力"
        '
        'CharToolStripStatusLabel3
        '
        Me.CharToolStripStatusLabel3.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.CharToolStripStatusLabel3.ForeColor = System.Drawing.Color.SaddleBrown
        Me.CharToolStripStatusLabel3.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.CharToolStripStatusLabel3.Name = "CharToolStripStatusLabel3"
        Me.CharToolStripStatusLabel3.Size = New System.Drawing.Size(36, 22)
        Me.CharToolStripStatusLabel3.Text = "変更"
        '
        'CharToolStripStatusLabel4
        '
        Me.CharToolStripStatusLabel4.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.CharToolStripStatusLabel4.ForeColor = System.Drawing.Color.Red
        Me.CharToolStripStatusLabel4.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.CharToolStripStatusLabel4.Name = "CharToolStripStatusLabel4"
        Me.CharToolStripStatusLabel4.Size = New System.Drawing.Size(36, 22)
        Me.CharToolStripStatusLabel4.Text = "異常"
        '
        'ToolStripStatusLabel8
        '
        Me.ToolStripStatusLabel8.Name = "ToolStripStatusLabel8"
        Me.ToolStripStatusLabel8.Size = New System.Drawing.Size(20, 20)
        Me.ToolStripStatusLabel8.Text = "　"
        '
        'BGColorToolStripStatusLabel
        '
        Me.BGColorToolStripStatusLabel.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.BGColorToolStripStatusLabel.Name = "BGColorToolStripStatusLabel"
        Me.BGColorToolStripStatusLabel.Size = New System.Drawing.Size(56, 22)
        Me.BGColorToolStripStatusLabel.Text = "背景色："
        '
        'ToolStripStatusBColor2
        '
        Me.ToolStripStatusBColor2.BackColor = System.Drawing.Color.SaddleBrown
        Me.ToolStripStatusBColor2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ToolStripStatusBColor2.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.ToolStripStatusBColor2.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolStripStatusBColor2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripStatusBColor2.ImageTransparentColor = System.Drawing.SystemColors.Control
        Me.ToolStripStatusBColor2.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.ToolStripStatusBColor2.Name = "ToolStripStatusBColor2"
        Me.ToolStripStatusBColor2.Size = New System.Drawing.Size(120, 22)
        Me.ToolStripStatusBColor2.Text = "ＰＸＥ本体で非表示"
        Me.ToolStripStatusBColor2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripStatusLabel9
        '
        Me.ToolStripStatusLabel9.Name = "ToolStripStatusLabel9"
        Me.ToolStripStatusLabel9.Size = New System.Drawing.Size(12, 20)
        Me.ToolStripStatusLabel9.Text = " "
        '
        'ToolStripStatusBColor1
        '
        Me.ToolStripStatusBColor1.BackColor = System.Drawing.Color.LightSeaGreen
        Me.ToolStripStatusBColor1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ToolStripStatusBColor1.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.ToolStripStatusBColor1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripStatusBColor1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolStripStatusBColor1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripStatusBColor1.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripStatusBColor1.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.ToolStripStatusBColor1.Name = "ToolStripStatusBColor1"
        Me.ToolStripStatusBColor1.Size = New System.Drawing.Size(258, 22)
        Me.ToolStripStatusBColor1.Text = "ＰＶの表示範囲を変更した場合に変化するパラメータ"
        Me.ToolStripStatusBColor1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripStatusLabel7
        '
        Me.ToolStripStatusLabel7.Name = "ToolStripStatusLabel7"
        Me.ToolStripStatusLabel7.Size = New System.Drawing.Size(30, 20)
        Me.ToolStripStatusLabel7.Spring = True
        Me.ToolStripStatusLabel7.Text = "　"
        '
        'PILCToolStripStatusLabel
        '
        Me.PILCToolStripStatusLabel.AutoSize = False
        Me.PILCToolStripStatusLabel.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.PILCToolStripStatusLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.PILCToolStripStatusLabel.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.PILCToolStripStatusLabel.Name = "PILCToolStripStatusLabel"
        Me.PILCToolStripStatusLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PILCToolStripStatusLabel.Size = New System.Drawing.Size(128, 22)
        Me.PILCToolStripStatusLabel.Text = "PILC:"
        Me.PILCToolStripStatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SerNoToolStripStatusLabel
        '
        Me.SerNoToolStripStatusLabel.AutoSize = False
        Me.SerNoToolStripStatusLabel.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.SerNoToolStripStatusLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.SerNoToolStripStatusLabel.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.SerNoToolStripStatusLabel.Name = "SerNoToolStripStatusLabel"
        Me.SerNoToolStripStatusLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SerNoToolStripStatusLabel.Size = New System.Drawing.Size(98, 22)
        Me.SerNoToolStripStatusLabel.Text = "SerNo:"
        Me.SerNoToolStripStatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'VerToolStripStatusLabel
        '
        Me.VerToolStripStatusLabel.Name = "VerToolStripStatusLabel"
        Me.VerToolStripStatusLabel.Size = New System.Drawing.Size(32, 20)
        Me.VerToolStripStatusLabel.Text = "Ver:"
        Me.VerToolStripStatusLabel.Visible = False
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.DataGridView1.Location = New System.Drawing.Point(2, 0)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersWidth = 24
        Me.DataGridView1.RowTemplate.Height = 21
        Me.DataGridView1.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DataGridView1.Size = New System.Drawing.Size(803, 456)
        Me.DataGridView1.StandardTab = True
        Me.DataGridView1.TabIndex = 1
        '
        'mainForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.ClientSize = New System.Drawing.Size(1008, 602)
        Me.Controls.Add(Me.StatusStrip2)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "mainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "温度調節計パラメータ設定"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.StatusStrip2.ResumeLayout(False)
        Me.StatusStrip2.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OperationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpLoadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DownLoadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents UpLoad As System.Windows.Forms.ToolStripButton
    Friend WithEvents DownLoad As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Report As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CommuatioPortToolStripLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cmbPortName As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents CommunicationResult As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusStripYMD As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusStripHS As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents saveCSVFiledlg As System.Windows.Forms.SaveFileDialog
    Friend WithEvents openCSVFiledlg As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents DataGridView1 As DataGridViewEx
    Friend WithEvents CSVLoad As System.Windows.Forms.ToolStripButton
    Friend WithEvents CSVSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents VisibleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SendToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ReciveToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents VisibleToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VisibleToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip2 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusBColor1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusBColor2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PILCToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SerNoToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents CharColorToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents HelpToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CharToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents CharToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents CharToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents CharToolStripStatusLabel4 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents BGColorToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel7 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel8 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel9 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents VerToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel

    Dim m_groupTreeView As GroupTreeView

End Class
