Public Class HelpForm

    Public Sub New()
        InitializeComponent()
        ' Runs after InitializeComponent so that m_newFont replaces the font the designer bound
        ' from settings.
        ResetControlValues()
    End Sub

    Private Sub ResetControlValues()
        Me.Font = m_newFont
        PXELoderVersion.Font = m_newFont
        PXELoderCopyright.Font = m_newFont
    End Sub

    Private Sub Ok_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ok_Button.Click
        Me.Close()
    End Sub

    Private Sub HelpForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        SetEnvironment()
    End Sub

    Private Sub SetEnvironment()
        Dim strTemp As String = ""
        Dim strToolTip As String = ""
        Try

            strTemp = GetXMLItem("VersionTitle", strToolTip)
            Me.Text = strTemp

            ' CONSTVER already holds the version text trimmed at startup.
            strTemp = CONSTVER
            PXELoderVersion.Text = strTemp

            strTemp = GetXMLItem("PXELoderCopyright", strToolTip)
            PXELoderCopyright.Text = strTemp

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        End Try
    End Sub
End Class
