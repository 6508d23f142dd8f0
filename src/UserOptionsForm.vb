' Lets the user choose a display font and a language, and writes both to My.Settings only when OK
' is pressed. The constructor copies the saved font into m_tFont and applies it to the labels. The
' font dialog replaces m_tFont, and the Load handler fills the language list from two stored
' slots. Cancel closes without writing, so a newly picked font is dropped.
Imports System.Security.Permissions

Public Class UserOptionsForm

    Private m_tFont As Font

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' InitializeSettings must run first, because ResetControlValues reads m_tFont.Name.
        InitializeSettings()
        ResetControlValues()
    End Sub

    Private Sub ResetControlValues()
        FontNameTextBox.Text = m_tFont.Name & ", " & m_tFont.SizeInPoints

        LanguageLabel.Font = m_tFont
        FontLabel.Font = m_tFont
        DiscriptLabel.Font = m_tFont

        LanguageLabel.Text = GetXMLMessage("fontLanguage")
        FontLabel.Text = GetXMLMessage("fontMessage")
        DiscriptLabel.Text = GetXMLMessage("fontDiscriptMessage")
    End Sub

    Private Sub FontSelectButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FontSelectButton.Click
        ' Handles FontSelectButton.Click

        Dim Dialog As FontDialog = New FontDialog
        ' Equal minimum and maximum limit the dialog to 9-point sizes, so the text box shows a
        ' value like "Name, 9".
        Dialog.MaxSize = 9
        Dialog.MinSize = 9
        Dialog.ShowColor = False
        Dialog.ShowEffects = False
        Dialog.ShowApply = False
        Dialog.AllowVectorFonts = True
        Dialog.AllowVerticalFonts = False
        Dialog.FontMustExist = True
        Dialog.ScriptsOnly = True
        Dialog.Font = m_tFont
        If Dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Only OK in the dialog changes m_tFont, and the labels keep the font they were given
            ' in the constructor.
            m_tFont = Dialog.Font
            FontNameTextBox.Text = m_tFont.Name & ", " & m_tFont.SizeInPoints
        End If
    End Sub

    Private Sub Ok_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ok_Button.Click
        ' Handles Ok_Button.Click
        With My.Settings
            .Language = CStr(ComboBoxLanguage.SelectedItem)
            .Font = m_tFont
        End With
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Handles Cancel_Button.Click
        Me.Close()
    End Sub

    Private Sub InitializeSettings()
        m_tFont = My.Settings.Font
    End Sub

    Private Sub UserOptionsForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ComboBoxLanguage.Items.Clear()

        If My.Settings.Language1 <> "" Then
            ComboBoxLanguage.Items.Add(My.Settings.Language1)
        End If

        If My.Settings.Language2 <> "" Then
            ComboBoxLanguage.Items.Add(My.Settings.Language2)
        End If

        If ComboBoxLanguage.Items.Count > 0 Then
            ' A blank Language1 leaves Language2 alone at index 0, and Count < 2 selects it. With
            ' slots "A" and "B" and Language "B", index 1 is selected.
            If (My.Settings.Language = My.Settings.Language1) Or (ComboBoxLanguage.Items.Count < 2) Then
                ComboBoxLanguage.SelectedIndex = 0
            Else
                ComboBoxLanguage.SelectedIndex = 1
            End If
        End If

    End Sub

End Class
