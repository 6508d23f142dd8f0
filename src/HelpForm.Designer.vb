<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HelpForm
    Inherits System.Windows.Forms.Form

    'Element erbt "Dispose" VERSION, um Bereinigungen nach dem Element zu überschreiben.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HelpForm))
        Me.Ok_Button = New System.Windows.Forms.Button
        Me.PXELoderCopyright = New System.Windows.Forms.Label
        Me.PXELoderVersion = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Ok_Button
        '
        Me.Ok_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Ok_Button.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Ok_Button.Location = New System.Drawing.Point(286, 14)
        Me.Ok_Button.Name = "Ok_Button"
        Me.Ok_Button.Size = New System.Drawing.Size(75, 25)
        Me.Ok_Button.TabIndex = 0
        Me.Ok_Button.Text = "OK"
        '
        'PXELoderCopyright
        '
        Me.PXELoderCopyright.AutoSize = True
        Me.PXELoderCopyright.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PXELoderCopyright.Location = New System.Drawing.Point(32, 42)
        Me.PXELoderCopyright.Name = "PXELoderCopyright"
        Me.PXELoderCopyright.Size = New System.Drawing.Size(218, 15)
        Me.PXELoderCopyright.TabIndex = 4
        Me.PXELoderCopyright.Text = "Copyright(C) 2013 Brilanix Electric Co.,Ltd."
        '
        'PXELoderVersion
        '
        Me.PXELoderVersion.AutoSize = True
        Me.PXELoderVersion.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PXELoderVersion.Location = New System.Drawing.Point(32, 16)
        Me.PXELoderVersion.Name = "PXELoderVersion"
        Me.PXELoderVersion.Size = New System.Drawing.Size(146, 15)
        Me.PXELoderVersion.TabIndex = 4
        Me.PXELoderVersion.Text = "PXE Loader Version 1.0.0"
        '
        'HelpForm
        '
        Me.AcceptButton = Me.Ok_Button
        Me.ClientSize = New System.Drawing.Size(384, 78)
        Me.Controls.Add(Me.Ok_Button)
        Me.Controls.Add(Me.PXELoderVersion)
        Me.Controls.Add(Me.PXELoderCopyright)
        Me.DataBindings.Add(New System.Windows.Forms.Binding("Font", Global.PXELoader.My.MySettings.Default, "Font", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.Font = Global.PXELoader.My.MySettings.Default.Font
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "HelpForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Version"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Ok_Button As System.Windows.Forms.Button
    Friend WithEvents PXELoderCopyright As System.Windows.Forms.Label
    Friend WithEvents PXELoderVersion As System.Windows.Forms.Label
End Class
