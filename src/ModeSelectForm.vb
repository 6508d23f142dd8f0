''' <summary>
''' Startup dialog that lets the user pick one of two modes, records the choice as 1 or 2 in
''' m_ModeSelect and opens mainForm, while Cancel ends the application. Its texts come from
''' GetXMLMessage and its font from Others.m_newFont.
''' </summary>
Public Class ModeSelectForm

    '-----------------------------------------------------------
    ' Name      : ModeSelectForm (Constructor)
    ' Function  : Constructor処理
    '-----------------------------------------------------------
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        '  InitializeComponent() 呼び出しの後で初期化を追加します。
        ResetControlValues()

    End Sub


    '-----------------------------------------------------------
    ' Name      : ResetControlValues
    ' Function  : コントロールに設定する値をXML,Dictionaryデータから取得し設定する
    ' Parameter : --
    ' Return    : --
    '-----------------------------------------------------------
    Private Sub ResetControlValues()

        ' m_newFont is set by a field initializer, which runs before the constructor body, so it
        ' already holds the font when the constructor calls this method.
        Me.Icon = My.Resources.PXELoader
        Me.Font = m_newFont

        Me.Text = GetXMLMessage("ModeSelectFormTitle")
        ModeSelectGroupBox.Font = m_newFont
        ' The group box reuses the form title.
        ModeSelectGroupBox.Text = Me.Text

        ModeSelectRadioButton1.Font = m_newFont
        ModeSelectRadioButton1.Text = GetXMLMessage("ModeSelectRadioButton1")
        ModeSelectRadioButton2.Font = m_newFont
        ModeSelectRadioButton2.Text = GetXMLMessage("ModeSelectRadioButton2")

    End Sub

    Private m_newFont As Font = Others.m_newFont
    Private m_OneClick As Boolean

    '-----------------------------------------------------------
    ' Name      : Ok_Button_Click
    '-----------------------------------------------------------
    Private Sub Ok_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ok_Button.Click

        ' The flag stops a second click from starting another mainForm while the first one is
        ' being opened.
        If m_OneClick Then Exit Sub     'すでに１回クリック済みであれば抜ける
        m_OneClick = True


        If ModeSelectRadioButton1.Checked = True Then
            m_ModeSelect = 1
        Else
            m_ModeSelect = 2
        End If

        Dim mainFm As New mainForm
        mainFm.Show()
        Me.Close()

        m_OneClick = False

    End Sub

    '-----------------------------------------------------------
    ' Name      : Cancel_Button_Click
    '-----------------------------------------------------------
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        ' End stops the whole application right after closing, rather than only this form.
        Me.Close()
        End

    End Sub

    Private Sub ModeSelectForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' On load the first mode is the default and the click guard is cleared.
        ModeSelectRadioButton1.Checked = True
        ModeSelectRadioButton2.Checked = False
        m_OneClick = False

    End Sub
End Class
