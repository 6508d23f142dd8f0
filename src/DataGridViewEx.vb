''' <summary>
''' Makes the Enter key move the current cell down one row, as the Down arrow does. It does this in
''' both key paths: ProcessDialogKey, which gets keys such as those pressed while a cell is being
''' edited, and ProcessDataGridViewKey, which gets the grid's own navigation keys. The first path
''' keeps the modifier bits when it passes the key on; the second passes the bare key code.
''' </summary>
Friend Class DataGridViewEx
        Inherits DataGridView

        <Security.Permissions.UIPermission(Security.Permissions.SecurityAction.LinkDemand, Window:=Security.Permissions.UIPermissionWindow.AllWindows)> _
        Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
            If (keyData And Keys.KeyCode) = Keys.Enter Then
                Return Me.ProcessDownKey(keyData)
            End If

            Return MyBase.ProcessDialogKey(keyData)
        End Function

        <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
        Protected Overrides Function ProcessDataGridViewKey(ByVal e As System.Windows.Forms.KeyEventArgs) As Boolean
            If e.KeyCode = Keys.Enter Then
                Return Me.ProcessDownKey(e.KeyCode)
            End If

            Return MyBase.ProcessDataGridViewKey(e)
        End Function
    End Class
