Imports System.Collections
Imports System.Collections.ObjectModel
Imports System.Linq
Imports System.Reflection
Imports Microsoft.VisualBasic.ApplicationServices

' The forms are driven on one thread, one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program the way My.MyApplication does, opens its forms, reaches their private members
''' and answers the dialogs they show.
''' </summary>
Friend Module Harness

    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    ' The column widths a new process starts with.
    Private ReadOnly StartColumnWidths As Double() = CType(PXELoader.Others.gridColumnWidth.Clone(), Double())

    ' The test run's own saved settings: Mono keeps them under XDG_DATA_HOME.
    Private ReadOnly SettingsFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "pxeloader-settings-" & Guid.NewGuid().ToString("N"))

    ''' <summary>Runs the start-up (settings, language texts) through the Startup event.</summary>
    Friend Function StartProgram(Optional ByVal freshSettings As Boolean = True) As PXELoader.My.MyApplication
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", SettingsFolder)
        If freshSettings Then
            ' A first start: nothing saved, so every setting is read from its default.
            If IO.Directory.Exists(SettingsFolder) Then IO.Directory.Delete(SettingsFolder, True)
            PXELoader.My.MySettings.Default.Reload()
        End If
        ' The program is started from its own folder, where the language texts are read from.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        ' Mono's file dialog opens on the Desktop folder when the folder it remembers is gone, and
        ' first shows a box, which nothing here answers, when that folder is missing too.
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", IO.Path.GetTempPath())
        PXELoader.Others.CONSTVER = PXELoader.Others.CONSTVER1
        PXELoader.Others.gridColumnWidth = CType(StartColumnWidths.Clone(), Double())
        PXELoader.Others.m_MessageHashtable.Clear()
        Dim app As New PXELoader.My.MyApplication()
        Dim onStartup As MethodInfo = GetType(WindowsFormsApplicationBase).GetMethod("OnStartup", Flags)
        onStartup.Invoke(app, New Object() {New StartupEventArgs(New ReadOnlyCollection(Of String)(New String() {}))})
        Return app
    End Function

    ''' <summary>Starts the program and opens the main window as the mode dialog's OK does.</summary>
    Friend Function OpenMainForm(Optional ByVal mode As Integer = 1, Optional ByVal freshSettings As Boolean = True, Optional ByVal savedPort As String = Nothing) As PXELoader.mainForm
        StartProgram(freshSettings)
        If savedPort IsNot Nothing Then PXELoader.My.MySettings.Default.SerialPort = savedPort
        PXELoader.Others.m_ModeSelect = mode
        Dim form As New PXELoader.mainForm()
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    Friend Function GetField(ByVal target As Object, ByVal name As String) As Object
        Return target.GetType().GetField(name, Flags).GetValue(target)
    End Function

    Friend Function CallPrivate(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, Flags).Invoke(target, args)
    End Function

    ''' <summary>Index of the grid row of a parameter.</summary>
    Friend Function RowOf(ByVal form As PXELoader.mainForm, ByVal abbrName As String) As Integer
        Return CInt(CType(GetField(form, "m_AbbrNameHashtable"), Hashtable)(abbrName))
    End Function

    ''' <summary>
    ''' Types text into a parameter's Value cell (or picks that list item) and ends the edit as the
    ''' grid does when the cell is left, or as the Enter key does; returns the texts of the message
    ''' boxes, answered with OK.
    ''' </summary>
    Friend Function EditValue(ByVal form As PXELoader.mainForm, ByVal abbrName As String, ByVal text As String, Optional ByVal pressEnter As Boolean = False) As List(Of String)
        Dim grid As DataGridView = form.DataGridView1
        Dim row As Integer = RowOf(form, abbrName)
        grid.Rows(row).Visible = True
        grid.CurrentCell = grid.Rows(row).Cells("Value")
        grid.BeginEdit(True)
        If TypeOf grid.EditingControl Is ComboBox Then
            Dim combo As ComboBox = CType(grid.EditingControl, ComboBox)
            combo.SelectedIndex = combo.Items.IndexOf(text)
        Else
            grid.EditingControl.Text = text
        End If
        Dim texts As List(Of String) = Answering(Sub() If pressEnter Then CallPrivate(grid, "ProcessDialogKey", Keys.Enter) Else grid.EndEdit(), DialogResult.OK)
        grid.CancelEdit()
        Return texts
    End Function

    Friend Function CellText(ByVal form As PXELoader.mainForm, ByVal abbrName As String, Optional ByVal column As String = "Value") As String
        Return CStr(form.DataGridView1.Rows(RowOf(form, abbrName)).Cells(column).Value)
    End Function

    Friend Function Answering(ByVal action As Action, ByVal ParamArray answers() As DialogResult) As List(Of String)
        Return AnsweringFile(action, Nothing, answers)
    End Function

    ''' <summary>
    ''' Runs the action; each message box it raises is answered in turn from answers (the last answer
    ''' repeats), a file dialog is given fileName, and the texts of the message boxes are returned.
    ''' </summary>
    Friend Function AnsweringFile(ByVal action As Action, ByVal fileName As String, ByVal ParamArray answers() As DialogResult) As List(Of String)
        Dim texts As New List(Of String)
        WhileShown(action,
            Function(open As Form)
                Select Case open.GetType().Name
                    Case "MessageBoxForm"
                        texts.Add(CStr(open.GetType().GetField("msgbox_text", Flags).GetValue(open)))
                        open.DialogResult = answers(Math.Min(texts.Count, answers.Length) - 1)
                    Case "DialogForm"
                        Dim controls As List(Of Control) = AllControls(open)
                        controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
                        controls.OfType(Of Button)().First(Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
                    Case Else
                        Return False
                End Select
                Return True
            End Function)
        Return texts
    End Function

    ''' <summary>Runs the action; each modal form it shows is handed to use until use takes it.</summary>
    Friend Sub WhileShown(ByVal action As Action, ByVal use As Func(Of Form, Boolean))
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If open.Visible AndAlso use(open) Then Exit For
                Next
            End Sub
        timer.Start()
        Try
            action()
            Application.DoEvents()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
    End Sub

    Private Function AllControls(ByVal parent As Control) As List(Of Control)
        Dim found As New List(Of Control)
        For Each child As Control In parent.Controls
            found.Add(child)
            found.AddRange(AllControls(child))
        Next
        Return found
    End Function

End Module
