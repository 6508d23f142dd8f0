' Holds the main window's state and startup sequence, using fields for the CSV and report file
' names, a ModBusComm object, a DataTable, two Hashtables, a TParameter, an address range, two
' flags and two color palettes. The constructor builds the designer controls, then restores saved
' settings, then applies one font to the listed menus, toolbars and status labels. The Load
' handler then sets up the environment, port names, grid table and data, and group tree, in that
' order. Afterwards it replays the two visibility menu handlers, may start an upload, and finishes
' with a resize. m_LoadEventFlag is True only while Load runs those calls.
Partial Public Class mainForm
    Inherits System.Windows.Forms.Form

    Private m_CSVFileName As String = ""
    Private m_ReportFileName As String = ""
    Private m_sendMBC As New ModBusComm()
    Private m_dataTable As New DataTable()
    Private m_AbbrNameHashtable As New Hashtable()
    Private m_AdressHashtable As New Hashtable()
    Private m_tParameter As New Others.TParameter()
    ''' <summary>
    ''' The address range starts inverted, with the minimum above the maximum.
    ''' </summary>
    Private m_minAdress As Long = 99999
    Private m_maxAdress As Long = 0
    Private m_LoadEventFlag As Boolean = False
    Private m_DataCheckFlag As Boolean = False
    ''' <summary>
    ''' Index 0 is the pale yellow and index 1 is the light sky blue used by the color sample labels
    ''' below.
    ''' </summary>
    Private m_BKColor() As Color = {Color.BlanchedAlmond, Color.LightSkyBlue, Color.White}
    Private m_CharColor() As Color = {Color.Black, Color.Blue, Color.SaddleBrown, Color.Red}

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        InitializeSettings()
        ' This runs after InitializeSettings, so font and color changes are applied to controls
        ' that already hold restored values.
        ResetControlValues()
    End Sub

    Private Sub ResetControlValues()
        Me.Font = m_newFont

        MenuStrip1.Font = m_newFont

        FileToolStripMenuItem.Font = m_newFont
        FileToolStripMenuItem.Font = m_newFont
        LoadToolStripMenuItem.Font = m_newFont
        SaveToolStripMenuItem.Font = m_newFont
        ExitToolStripMenuItem.Font = m_newFont

        VisibleToolStripMenuItem.Font = m_newFont
        VisibleToolStripMenuItem1.Font = m_newFont
        VisibleToolStripMenuItem2.Font = m_newFont

        OperationToolStripMenuItem.Font = m_newFont
        UpLoadToolStripMenuItem.Font = m_newFont
        DownLoadToolStripMenuItem.Font = m_newFont
        ReportToolStripMenuItem.Font = m_newFont
        OptionsToolStripMenuItem.Font = m_newFont
        HelpToolStripMenuItem.Font = m_newFont
        HelpToolStripMenuItem1.Font = m_newFont
        HelpToolStripMenuItem2.Font = m_newFont

        ToolStrip1.Font = m_newFont
        CSVLoad.Font = m_newFont
        CSVSave.Font = m_newFont
        UpLoad.Font = m_newFont
        DownLoad.Font = m_newFont
        Report.Font = m_newFont

        CommuatioPortToolStripLabel.Font = m_newFont
        cmbPortName.Font = m_newFont

        StatusStrip1.Font = m_newFont
        CommunicationResult.Font = m_newFont
        StatusStripYMD.Font = m_newFont
        StatusStripHS.Font = m_newFont
        ReciveToolStripStatusLabel.Font = m_newFont
        SendToolStripStatusLabel.Font = m_newFont

        StatusStrip2.Font = m_newFont
        PILCToolStripStatusLabel.Font = m_newFont
        SerNoToolStripStatusLabel.Font = m_newFont
        VerToolStripStatusLabel.Font = m_newFont

        BGColorToolStripStatusLabel.Font = m_newFont
        ToolStripStatusBColor1.Font = m_newFont
        ToolStripStatusBColor2.Font = m_newFont
        CharColorToolStripStatusLabel.Font = m_newFont
        CharToolStripStatusLabel1.Font = m_newFont
        CharToolStripStatusLabel2.Font = m_newFont
        CharToolStripStatusLabel3.Font = m_newFont
        CharToolStripStatusLabel4.Font = m_newFont

        ' Rebuilding the color from R, G and B yields an opaque color with the same channels as
        ' the palette entry.
        ToolStripStatusBColor1.BackColor = Color.FromArgb(m_BKColor(1).R, m_BKColor(1).G, m_BKColor(1).B) ' 背景色（Color(1):薄い空色
        ToolStripStatusBColor2.BackColor = Color.FromArgb(m_BKColor(0).R, m_BKColor(0).G, m_BKColor(0).B) ' 背景色（Color(0):薄い黄色

    End Sub

    '       Form Setting Info. Restore 
    '###########################################################
    Private Sub InitializeSettings()

        '   CSV Button Restore
        m_CSVFileName = My.Settings.CSVFileName
        m_ReportFileName = My.Settings.ReportFileName


        '   grid columns width Read
        If My.Settings.gridC0 > 0 Then
            gridColumnWidth(0) = My.Settings.gridC0
            gridColumnWidth(1) = My.Settings.gridC1
            gridColumnWidth(2) = My.Settings.gridC2
            gridColumnWidth(3) = My.Settings.gridC3
            gridColumnWidth(4) = My.Settings.gridC4
            gridColumnWidth(5) = My.Settings.gridC5
        End If

        '   tree view visible menu read
        VisibleToolStripMenuItem1.Checked = My.Settings.VisibleToolStripMenuItem1
        ' The checked states are set here, before Load, so the handler calls at the end of Load
        ' find them already restored.
        VisibleToolStripMenuItem2.Checked = My.Settings.VisibleToolStripMenuItem2

        '   mainWindows position Read
        If My.Settings.formW > 0 Then
            Me.Width = My.Settings.formW
            Me.Height = My.Settings.formH
        End If

        '   status labels Read (the designer texts stay until a close has saved them)
        If My.Settings.PILCToolStripStatusLabel <> "" Then
            PILCToolStripStatusLabel.Text = My.Settings.PILCToolStripStatusLabel
            SerNoToolStripStatusLabel.Text = My.Settings.SerNoToolStripStatusLabel
            VerToolStripStatusLabel.Text = My.Settings.VerToolStripStatusLabel
        End If

    End Sub

    Private Sub mainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_LoadEventFlag = True
        SetEnvironment()

        '       通信ポートの名称設定
        SetSerialPortName(1)

        '       データグリッドビューとグループツリービューの初期化
        '       データグリッドビューおよびグループツリービューでは通信に先立ち必要なイニシャライズを行う。

        '       データグリッドビューのイニシャライズ　データテーブルのフィールド名
        InitdataGridTable(m_Language)


        '       各種パラメータをグリッドやコンボボックスに表示する。
        InitGridData()

        '       グループツリーの作成
        InitGroupTreeView(m_Language)

        '       Tree表示状態とグリッド表示状態の回復
        VisibleToolStripMenuItem1_Click(sender, e)
        ' These handlers are called directly with Load's sender and arguments rather than being
        ' raised by a click.
        VisibleToolStripMenuItem2_Click(sender, e)

        '           モード（ＰＣからのアップロード）
        If m_ModeSelect = 2 Then
            ' The upload runs while m_LoadEventFlag is still True.
            UpLoad_Click(sender, e)
        End If

        ' The resize handler runs after the visibility handlers and the optional upload, so it
        ' sees their final state.
        mainForm_Resize(sender, e)

        ' Clearing the flag here limits it to the calls made inside Load.
        m_LoadEventFlag = False
    End Sub

End Class
