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
