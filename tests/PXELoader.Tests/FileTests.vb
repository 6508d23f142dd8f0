Imports System.IO

' Loading a .pxe file, saving it and the text report through the menu handlers and their dialogs.
Public Class FileTests
    Implements IDisposable

    ''' <summary>
    ''' The form is a field initializer, so it runs before New, and each test gets a fresh program
    ''' start with a new temp folder.
    ''' </summary>
    Private ReadOnly form As PXELoader.mainForm = OpenMainForm()
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "pxeloader-tests-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Close()
        form.Dispose()
        ' The recursive delete removes every file the test saved or wrote.
        Directory.Delete(folder, True)
    End Sub

    Private Function Save(ByVal name As String) As List(Of String)
        ' The file dialog is given the full path in the test folder. The confirmation gets Yes and
        ' later boxes get OK.
        Return AnsweringFile(Sub() form.CSVSave.PerformClick(), Path.Combine(folder, name), DialogResult.Yes, DialogResult.OK)
    End Function

    Private Function Load(ByVal file As String) As List(Of String)
        Return AnsweringFile(Sub() form.CSVLoad.PerformClick(), file, DialogResult.Yes, DialogResult.OK)
    End Function

    <Fact>
    Public Sub SavedFileHoldsHeaderAndOneLineARowAndLoadsBack()
        ' With the start span 0..400, 150 is saved as 3750. PvT K is saved as 7, and P-dF 12.5 is
        ' saved as 125 with its one decimal place.
        EditValue(form, "(SV)", "150")
        ' In the group Input, as a user chooses it, an edit of its last row, P-dF, ends with Enter,
        ' which leaves no row to move to.
        Dim tree As TreeView = CType(GetField(form, "m_groupTreeView"), TreeView)
        tree.SelectedNode = tree.Nodes(0).Nodes(1)
        EditValue(form, "PvT", "K")
        EditValue(form, "P-dF", "12.5", pressEnter:=True)
        Assert.Equal({"Save the parameters to a file?", "The parameter file was saved."}, Save("a.pxe"))
        Dim lines() As String = File.ReadAllLines(Path.Combine(folder, "a.pxe"))
        ' There are four header lines and then one line for each of the 34 grid rows, with (SV)
        ' first.
        Assert.Equal(4 + 34, lines.Length)
        Assert.StartsWith("PXE Loader Version 1.0", lines(0))
        Assert.Equal({"PILC:", "SerNo:", "Ver:"}, lines.Skip(1).Take(3).ToArray())
        Assert.Equal("(SV),3750", lines(4))
        Assert.Contains("PvT,7", lines)
        Assert.Contains("P-dF,125", lines)

        ' Another value in the file is applied and recalculated on load: 5000 of the -200..1200 span.
        lines(4) = "(SV),5000"
        File.WriteAllLines(Path.Combine(folder, "b.pxe"), lines)
        ' The grid is moved away from the file's values so that the load's effect can be seen.
        EditValue(form, "PvT", "K (0-400)")
        EditValue(form, "P-dF", "5.0", pressEnter:=True)
        Assert.Equal({"Load a parameter file? The values in the grid are replaced.", "The parameter file was loaded."}, Load(Path.Combine(folder, "b.pxe")))
        Assert.Equal("K", CellText(form, "PvT"))
        ' After PvT K is applied, 5000 / 10000 × 1400 - 200 = 500.
        Assert.Equal("500", CellText(form, "(SV)"))
        Assert.Equal("12.5", CellText(form, "P-dF"))
        Assert.Equal("-200～1200°C", CellText(form, "(SV)", "Range"))
    End Sub

    <Fact>
    Public Sub FileWithoutItsHeaderMarkersIsRefusedAndTheGridKept()
        Dim good() As String = {"PXE Loader Version 1.0.0", "PILC:", "SerNo:", "Ver:", "(SV),5000"}
        ' Each of the four header lines is broken in turn. Line index n leads to the message
        ' loadErrorMessage(n+1), and (SV) keeping "100" shows that nothing was applied.
        For marker As Integer = 0 To 3
            Dim bad() As String = CType(good.Clone(), String())
            bad(marker) = "something else"
            Dim file As String = Path.Combine(folder, "bad" & marker & ".pxe")
            IO.File.WriteAllLines(file, bad)
            Dim expected As String = PXELoader.Others.GetXMLMessage("loadErrorMessage" & (marker + 1))
            Assert.Equal({"Load a parameter file? The values in the grid are replaced.", expected}, Load(file))
            Assert.Equal("100", CellText(form, "(SV)"))
        Next
    End Sub

    <Fact>
    Public Sub ValueOutOfRangeStopsTheSaveListingItsRow()
        Dim file As String = Path.Combine(folder, "wide.pxe")
        IO.File.WriteAllLines(file, {"PXE Loader Version 1.0.0", "PILC:", "SerNo:", "Ver:", "P,20000"})
        ' The out-of-range raw value is taken on load. Only the save checks the range.
        Load(file)
        Dim texts As List(Of String) = Save("c.pxe")
        Assert.Equal(2, texts.Count)
        Assert.StartsWith("These parameters are out of range:", texts(1))
        ' Each offending row is listed on its own line by its symbol. The save then writes no file
        ' at all.
        Assert.Contains(vbCrLf & "P" & vbCrLf, texts(1))
        Assert.False(IO.File.Exists(Path.Combine(folder, "c.pxe")))
    End Sub

    <Fact>
    Public Sub ReportHoldsDateLabelsHeaderAndOneLineARow()
        Dim texts As List(Of String) = AnsweringFile(Sub() form.Report.PerformClick(), Path.Combine(folder, "r.txt"), DialogResult.Yes, DialogResult.OK)
        Assert.Equal({"Write a report of the parameters?", "The report was written."}, texts)
        Dim lines() As String = File.ReadAllLines(Path.Combine(folder, "r.txt"))
        ' This is the same count as a saved file. Here the four lines are the date, PILC, SerNo
        ' and the column header, with no Ver line.
        Assert.Equal(4 + 34, lines.Length)
        Assert.StartsWith(Format(Now, "yyyy/MM/d"), lines(0))
        Assert.Equal({"PILC:", "SerNo:"}, {lines(1), lines(2)})
        Assert.Matches("^Symbol,\t+Parameter,\t+Value,\t+Unit,\t*Range$", lines(3))
        Assert.Matches("^\(SV\),\t+Set value,\t+100,\t+°C,\t*0～400°C$", lines(4))
        ' A list row is printed as its item text.
        Assert.Contains(lines, Function(l) l.StartsWith("PvT,") AndAlso l.Contains(vbTab & "K (0-400),"))
    End Sub

End Class
