Imports System.Collections
Imports System.Collections.ObjectModel
Imports System.Reflection
Imports Microsoft.VisualBasic.ApplicationServices

' The forms are driven on one thread, one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program the way My.MyApplication does, opens its forms, reaches their private members
''' and answers the message boxes they raise.
''' </summary>
Friend Module Harness

    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    ''' <summary>Runs the start-up (settings, language texts) through the Startup event.</summary>
    Friend Function StartProgram() As PXELoader.My.MyApplication
        PXELoader.My.MySettings.Default.Reset()
        PXELoader.Others.CONSTVER = PXELoader.Others.CONSTVER1
        PXELoader.Others.m_MessageHashtable.Clear()
        Dim app As New PXELoader.My.MyApplication()
        Dim onStartup As MethodInfo = GetType(WindowsFormsApplicationBase).GetMethod("OnStartup", Flags)
        onStartup.Invoke(app, New Object() {New StartupEventArgs(New ReadOnlyCollection(Of String)(New String() {}))})
        Return app
    End Function

    ''' <summary>Starts the program and opens the main window as the mode dialog's OK does.</summary>
    Friend Function OpenMainForm(Optional ByVal mode As Integer = 1) As PXELoader.mainForm
        StartProgram()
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
    ''' grid does when the cell is left; returns the texts of the message boxes, answered with OK.
    ''' </summary>
    Friend Function EditValue(ByVal form As PXELoader.mainForm, ByVal abbrName As String, ByVal text As String) As List(Of String)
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
        Dim texts As List(Of String) = Answering(Sub() grid.EndEdit(), DialogResult.OK)
        grid.CancelEdit()
        Return texts
    End Function

    Friend Function CellText(ByVal form As PXELoader.mainForm, ByVal abbrName As String, Optional ByVal column As String = "Value") As String
        Return CStr(form.DataGridView1.Rows(RowOf(form, abbrName)).Cells(column).Value)
    End Function

    ''' <summary>
    ''' Runs the action; each message box it raises is answered in turn from answers (the last answer
    ''' repeats), and the texts of the boxes are returned.
    ''' </summary>
    Friend Function Answering(ByVal action As Action, ByVal ParamArray answers() As DialogResult) As List(Of String)
        Dim texts As New List(Of String)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each open As Form In Application.OpenForms
                    If open.GetType().Name = "MessageBoxForm" AndAlso open.Visible Then
                        texts.Add(CStr(open.GetType().GetField("msgbox_text", Flags).GetValue(open)))
                        open.DialogResult = answers(Math.Min(texts.Count, answers.Length) - 1)
                        Exit For
                    End If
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
        Return texts
    End Function

End Module
