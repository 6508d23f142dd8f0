Imports System.IO

' View, options, help, version, settings kept across runs, and exit.
Public Class WindowTests
    Implements IDisposable

    ''' <summary>
    ''' The field is not ReadOnly because ClosingSavesTheSettingsAndTheNextStartRestoresThem
    ''' replaces the form after exiting.
    ''' </summary>
    Private form As PXELoader.mainForm = OpenMainForm()

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Exit disposes the form in some tests, so Close is guarded.
        If Not form.IsDisposed Then form.Close()
        form.Dispose()
    End Sub

    <Fact>
    Public Sub ViewShowsAndHidesColumnAndLabelsAndTheGridFollowsTheWindow()
        Dim description As DataGridViewColumn = form.DataGridView1.Columns("Discription")
        form.VisibleToolStripMenuItem1.PerformClick()
        Assert.False(description.Visible)
        form.VisibleToolStripMenuItem1.PerformClick()
        Assert.True(description.Visible)
        ' When the column is shown again, its width comes from gridColumnWidth(5).
        Assert.Equal(CInt(PXELoader.Others.gridColumnWidth(5)), description.Width)

        ' One menu item hides the PILC and SerNo labels together and shows them again together.
        form.VisibleToolStripMenuItem2.PerformClick()
        Assert.False(form.PILCToolStripStatusLabel.Visible Or form.SerNoToolStripStatusLabel.Visible)
        form.VisibleToolStripMenuItem2.PerformClick()
        Assert.True(form.PILCToolStripStatusLabel.Visible And form.SerNoToolStripStatusLabel.Visible)

        Dim gridWidth As Integer = form.DataGridView1.Width
        Dim nameWidth As Integer = form.DataGridView1.Columns("Name").Width
        ' DoEvents lets the layout run, so the grid and its Name column widen with the window.
        form.Width += 200
        Application.DoEvents()
        Assert.True(form.DataGridView1.Width > gridWidth)
        Assert.True(form.DataGridView1.Columns("Name").Width > nameWidth)
    End Sub

    <Fact>
    Public Sub OptionsStoreTheChosenLanguageAndFontForTheNextStart()
        Dim listed() As String = Nothing
        Dim shownFont As String = Nothing
        WhileShown(Sub() form.OptionsToolStripMenuItem.PerformClick(),
            Function(open As Form)
                ' Every other open form is passed over until the options dialog appears.
                Dim options As PXELoader.UserOptionsForm = TryCast(open, PXELoader.UserOptionsForm)
                If options Is Nothing Then Return False
                listed = options.ComboBoxLanguage.Items.Cast(Of String)().ToArray()
                shownFont = options.FontNameTextBox.Text
                ' Choosing Japanese and pressing OK writes the settings that the asserts below
                ' read.
                options.ComboBoxLanguage.SelectedItem = "Japanese"
                options.Ok_Button.PerformClick()
                Return True
            End Function)
        Assert.Equal({"English", "Japanese"}, listed)
        Dim settings As PXELoader.My.MySettings = PXELoader.My.MySettings.Default
        Assert.Equal("Japanese", settings.Language)
        ' The font box shows the name and point size joined by a comma.
        Assert.Equal(shownFont, settings.Font.Name & ", " & settings.Font.SizeInPoints)

        ' Exit saves the settings. Reload and a start without fresh settings then read them back,
        ' loading the Japanese texts.
        form.ExitToolStripMenuItem.PerformClick()
        settings.Reload()
        StartProgram(freshSettings:=False)
        Assert.Equal("Japanese", PXELoader.Others.m_Language)
        Assert.Equal("モード選択", PXELoader.Others.GetXMLMessage("ModeSelectFormTitle"))
    End Sub

    <Fact>
    Public Sub HelpOpensTheShippedPageOfTheLanguage()
        ' Mono cannot hand a document to xdg-open here ("Access denied"); a path that names no file
        ' is reported as "Cannot find the specified file".
        Dim texts As List(Of String) = Answering(Sub() form.HelpToolStripMenuItem1.PerformClick(), DialogResult.OK)
        Assert.DoesNotContain("Cannot find the specified file", texts)
        PXELoader.My.MySettings.Default.Language = "Japanese"
        texts = Answering(Sub() form.HelpToolStripMenuItem1.PerformClick(), DialogResult.OK)
        Assert.DoesNotContain("Cannot find the specified file", texts)
        PXELoader.My.MySettings.Default.Language = "French"
        texts = Answering(Sub() form.HelpToolStripMenuItem1.PerformClick(), DialogResult.OK)
        Assert.Equal({"Cannot find the specified file"}, texts)
    End Sub

    <Fact>
    Public Sub VersionShowsTheProgramVersionAndCopyright()
        Dim shown() As String = Nothing
        WhileShown(Sub() form.HelpToolStripMenuItem2.PerformClick(),
            Function(open As Form)
                Dim about As PXELoader.HelpForm = TryCast(open, PXELoader.HelpForm)
                If about Is Nothing Then Return False
                shown = {about.Text, about.PXELoderVersion.Text, about.PXELoderCopyright.Text}
                about.Ok_Button.PerformClick()
                Return True
            End Function)
        ' The version string uses the assembly version's first three parts.
        Dim version As Version = GetType(PXELoader.mainForm).Assembly.GetName().Version
        Assert.Equal({"Version", "PXE Loader Version " & version.ToString(3), "Copyright(C) 2013 Brilanix Electric Co.,Ltd."}, shown)
    End Sub

    <Fact>
    Public Sub ClosingSavesTheSettingsAndTheNextStartRestoresThem()
        Dim folder As String = Path.GetTempPath()
        Dim file As String = Path.Combine(folder, "settings-" & Guid.NewGuid().ToString("N") & ".pxe")
        IO.File.WriteAllLines(file, {"PXE Loader Version 1.0.0", "PILC:PXE*4TCA", "SerNo:1234C", "Ver:E10", "(SV),5000"})
        ' The file is deleted once it is loaded, so the next start can only recall its name.
        AnsweringFile(Sub() form.CSVLoad.PerformClick(), file, DialogResult.Yes, DialogResult.OK)
        IO.File.Delete(file)
        ' The port, both view items, the window size, the Name width and the status texts are all
        ' changed before Exit saves them.
        form.cmbPortName.Text = "/dev/ttyTEST"
        form.VisibleToolStripMenuItem1.PerformClick()
        form.VisibleToolStripMenuItem2.PerformClick()
        form.Size = New Drawing.Size(900, 640)
        form.DataGridView1.Columns("Name").Width = 222
        form.PILCToolStripStatusLabel.Text = "PILC:PXE*4TCA"
        form.SerNoToolStripStatusLabel.Text = "SerNo:1234C"
        form.VerToolStripStatusLabel.Text = "Ver:E10"
        form.ExitToolStripMenuItem.PerformClick()

        ' The next start reads what was saved, the settings it never assigned too.
        Dim settings As PXELoader.My.MySettings = PXELoader.My.MySettings.Default
        settings.Reload()
        ' Language1 and Language2 were never assigned, yet after Reload they hold their saved
        ' values.
        Assert.Equal({"English", "English", "Japanese"}, {settings.Language, settings.Language1, settings.Language2})
        form = OpenMainForm(freshSettings:=False)
        Assert.Equal("File", form.FileToolStripMenuItem.Text)
        Assert.Equal("/dev/ttyTEST", form.cmbPortName.Text)
        Assert.Equal(file, GetField(form, "m_CSVFileName"))
        Assert.False(form.VisibleToolStripMenuItem1.Checked)
        Assert.False(form.DataGridView1.Columns("Discription").Visible)
        Assert.False(form.VisibleToolStripMenuItem2.Checked)
        Assert.Equal(New Drawing.Size(900, 640), form.Size)
        ' The Name column width is saved as gridC1.
        Assert.Equal(222, PXELoader.My.MySettings.Default.gridC1)
        Assert.Equal({"PILC:PXE*4TCA", "SerNo:1234C", "Ver:E10"}, {form.PILCToolStripStatusLabel.Text, form.SerNoToolStripStatusLabel.Text, form.VerToolStripStatusLabel.Text})
    End Sub

    <Fact>
    Public Sub ExitClosesTheMainWindow()
        form.ExitToolStripMenuItem.PerformClick()
        ' Exit both closes and disposes the main window.
        Assert.True(form.IsDisposed)
    End Sub

End Class
