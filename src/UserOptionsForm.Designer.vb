<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserOptionsForm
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserOptionsForm))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Ok_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.FontLabel = New System.Windows.Forms.Label
        Me.FontSelectButton = New System.Windows.Forms.Button
        Me.FontNameTextBox = New System.Windows.Forms.Label
        Me.LanguageLabel = New System.Windows.Forms.Label
        Me.ComboBoxLanguage = New System.Windows.Forms.ComboBox
        Me.DiscriptLabel = New System.Windows.Forms.TextBox
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Ok_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(139, 174)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(166, 32)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Ok_Button
        '
        Me.Ok_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Ok_Button.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Ok_Button.Location = New System.Drawing.Point(4, 3)
        Me.Ok_Button.Name = "Ok_Button"
        Me.Ok_Button.Size = New System.Drawing.Size(75, 25)
        Me.Ok_Button.TabIndex = 5
        Me.Ok_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Cancel_Button.Location = New System.Drawing.Point(87, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 25)
        Me.Cancel_Button.TabIndex = 6
        Me.Cancel_Button.Text = "Cancel"
        '
        'FontLabel
        '
        Me.FontLabel.AutoSize = True
        Me.FontLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FontLabel.Location = New System.Drawing.Point(9, 60)
        Me.FontLabel.Name = "FontLabel"
        Me.FontLabel.Size = New System.Drawing.Size(37, 15)
        Me.FontLabel.TabIndex = 0
        Me.FontLabel.Text = "Font: "
        '
        'FontSelectButton
        '
        Me.FontSelectButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FontSelectButton.Location = New System.Drawing.Point(355, 56)
        Me.FontSelectButton.Name = "FontSelectButton"
        Me.FontSelectButton.Size = New System.Drawing.Size(24, 22)
        Me.FontSelectButton.TabIndex = 3
        Me.FontSelectButton.Text = "..."
        '
        'FontNameTextBox
        '
        Me.FontNameTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.FontNameTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FontNameTextBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FontNameTextBox.Location = New System.Drawing.Point(88, 57)
        Me.FontNameTextBox.Name = "FontNameTextBox"
        Me.FontNameTextBox.Size = New System.Drawing.Size(261, 21)
        Me.FontNameTextBox.TabIndex = 2
        '
        'LanguageLabel
        '
        Me.LanguageLabel.AutoSize = True
        Me.LanguageLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LanguageLabel.Location = New System.Drawing.Point(9, 25)
        Me.LanguageLabel.Name = "LanguageLabel"
        Me.LanguageLabel.Size = New System.Drawing.Size(69, 15)
        Me.LanguageLabel.TabIndex = 0
        Me.LanguageLabel.Text = "Language: "
        '
        'ComboBoxLanguage
        '
        Me.ComboBoxLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLanguage.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxLanguage.FormattingEnabled = True
        Me.ComboBoxLanguage.Location = New System.Drawing.Point(88, 21)
        Me.ComboBoxLanguage.Name = "ComboBoxLanguage"
        Me.ComboBoxLanguage.Size = New System.Drawing.Size(162, 23)
        Me.ComboBoxLanguage.TabIndex = 1
        '
        'DiscriptLabel
        '
        Me.DiscriptLabel.BackColor = System.Drawing.SystemColors.Control
        Me.DiscriptLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DiscriptLabel.Location = New System.Drawing.Point(40, 112)
        Me.DiscriptLabel.Multiline = True
        Me.DiscriptLabel.Name = "DiscriptLabel"
        Me.DiscriptLabel.ReadOnly = True
        Me.DiscriptLabel.Size = New System.Drawing.Size(339, 47)
        Me.DiscriptLabel.TabIndex = 0
        Me.DiscriptLabel.TabStop = False
        Me.DiscriptLabel.Text = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Me.DiscriptLabel.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'UserOptionsForm
        '
        Me.AcceptButton = Me.Ok_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(418, 218)
        Me.Controls.Add(Me.DiscriptLabel)
        Me.Controls.Add(Me.ComboBoxLanguage)
        Me.Controls.Add(Me.FontSelectButton)
        Me.Controls.Add(Me.FontNameTextBox)
        Me.Controls.Add(Me.LanguageLabel)
        Me.Controls.Add(Me.FontLabel)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.DataBindings.Add(New System.Windows.Forms.Binding("Font", Global.PXELoader.My.MySettings.Default, "Font", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.Font = Global.PXELoader.My.MySettings.Default.Font
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UserOptionsForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Options"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Ok_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents FontLabel As System.Windows.Forms.Label
    Friend WithEvents FontSelectButton As System.Windows.Forms.Button
    Friend WithEvents FontNameTextBox As System.Windows.Forms.Label
    Friend WithEvents LanguageLabel As System.Windows.Forms.Label
    Friend WithEvents ComboBoxLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents DiscriptLabel As System.Windows.Forms.TextBox

End Class
