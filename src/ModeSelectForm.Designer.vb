<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ModeSelectForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ModeSelectForm))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.Ok_Button = New System.Windows.Forms.Button()
        Me.ModeSelectGroupBox = New System.Windows.Forms.GroupBox()
        Me.ModeSelectRadioButton2 = New System.Windows.Forms.RadioButton()
        Me.ModeSelectRadioButton1 = New System.Windows.Forms.RadioButton()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.ModeSelectGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Ok_Button, 0, 0)
        Me.TableLayoutPanel1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(114, 133)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(166, 32)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Cancel_Button.Location = New System.Drawing.Point(87, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 25)
        Me.Cancel_Button.TabIndex = 22
        Me.Cancel_Button.Text = "Cancel"
        '
        'Ok_Button
        '
        Me.Ok_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Ok_Button.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Ok_Button.Location = New System.Drawing.Point(4, 3)
        Me.Ok_Button.Name = "Ok_Button"
        Me.Ok_Button.Size = New System.Drawing.Size(75, 25)
        Me.Ok_Button.TabIndex = 20
        Me.Ok_Button.Text = "OK"
        '
        'ModeSelectGroupBox
        '
        Me.ModeSelectGroupBox.Controls.Add(Me.ModeSelectRadioButton2)
        Me.ModeSelectGroupBox.Controls.Add(Me.ModeSelectRadioButton1)
        Me.ModeSelectGroupBox.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ModeSelectGroupBox.Location = New System.Drawing.Point(12, 23)
        Me.ModeSelectGroupBox.Name = "ModeSelectGroupBox"
        Me.ModeSelectGroupBox.Size = New System.Drawing.Size(367, 104)
        Me.ModeSelectGroupBox.TabIndex = 0
        Me.ModeSelectGroupBox.TabStop = False
        '
        'ModeSelectRadioButton2
        '
        Me.ModeSelectRadioButton2.AutoSize = True
        Me.ModeSelectRadioButton2.Location = New System.Drawing.Point(35, 59)
        Me.ModeSelectRadioButton2.Name = "ModeSelectRadioButton2"
        Me.ModeSelectRadioButton2.Size = New System.Drawing.Size(151, 16)
        Me.ModeSelectRadioButton2.TabIndex = 11
        Me.ModeSelectRadioButton2.TabStop = True
        Me.ModeSelectRadioButton2.Text = "ModeSelectRadioButton2"
        Me.ModeSelectRadioButton2.UseVisualStyleBackColor = True
        '
        'ModeSelectRadioButton1
        '
        Me.ModeSelectRadioButton1.AutoSize = True
        Me.ModeSelectRadioButton1.Location = New System.Drawing.Point(35, 28)
        Me.ModeSelectRadioButton1.Name = "ModeSelectRadioButton1"
        Me.ModeSelectRadioButton1.Size = New System.Drawing.Size(151, 16)
        Me.ModeSelectRadioButton1.TabIndex = 10
        Me.ModeSelectRadioButton1.TabStop = True
        Me.ModeSelectRadioButton1.Text = "ModeSelectRadioButton1"
        Me.ModeSelectRadioButton1.UseVisualStyleBackColor = True
        '
        'ModeSelectForm
        '
        Me.AcceptButton = Me.Ok_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(391, 173)
        Me.Controls.Add(Me.ModeSelectGroupBox)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.DataBindings.Add(New System.Windows.Forms.Binding("Font", My.MySettings.Default, "Font", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.Font = My.MySettings.Default.Font
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ModeSelectForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Mode　Select"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ModeSelectGroupBox.ResumeLayout(False)
        Me.ModeSelectGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Ok_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents ModeSelectGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ModeSelectRadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents ModeSelectRadioButton1 As System.Windows.Forms.RadioButton

End Class
