Imports System.Drawing
Imports System.IO

' The main window (grid, groups, colours) and editing a value through mainForm.
Public Class GridTests
    Implements IDisposable

    ''' <summary>
    ''' Fresh settings give each test the start values, such as (SV) "100" with range 0..400.
    ''' </summary>
    Private ReadOnly form As PXELoader.mainForm = OpenMainForm()

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Close()
        form.Dispose()
    End Sub

    Private Shared Function Rgb(ByVal c As Color) As Integer
        ' The mask drops alpha, so named colours and colours read back from styles compare on
        ' their 24 RGB bits alone.
        Return c.ToArgb() And &HFFFFFF
    End Function

    <Fact>
    Public Sub MainWindowShowsTheTableInGroupsWithTextsAndColours()
        Dim grid As DataGridView = form.DataGridView1
        Assert.Equal(34, grid.RowCount)
        Assert.Equal("Set value", CellText(form, "(SV)", "Name"))
        Assert.Equal("K (0-400)", CellText(form, "PvT"))
        Assert.Equal("Sensor connected to the input; sets the input range.", CellText(form, "PvT", "Discription"))
        Assert.Equal("0～400°C", CellText(form, "(SV)", "Range"))
        Assert.Equal("File", form.FileToolStripMenuItem.Text)
        Assert.Equal("Parameter", grid.Columns("Name").HeaderText)

        ' The tree holds one group a block under "All parameters"; the first group is chosen at start.
        Dim tree As TreeView = CType(GetField(form, "m_groupTreeView"), TreeView)
        Assert.Equal("All parameters", tree.Nodes(0).Text)
        Assert.Equal(5, tree.Nodes(0).Nodes.Count)
        ' At start the first group is chosen, so only its two rows are visible and the other 32
        ' are hidden.
        Assert.Equal({"(SV)", "TM-1"}, VisibleRows(grid))
        tree.SelectedNode = tree.Nodes(0).Nodes(3)
        Assert.Equal({"ALM1", "AL1 A1-L", "A1-H", "A1oP", "ALM2", "AL2 A2-L", "A2-H", "A2oP", "dLY"}, VisibleRows(grid))
        tree.SelectedNode = tree.Nodes(0)
        ' Choosing the root makes all 34 rows visible again.
        Assert.Equal(34, VisibleRows(grid).Length)

        ' Legend, and the two background rules: the ColorFormula of the high byte, the PV range of the low byte.
        Assert.Equal(Rgb(Color.BlanchedAlmond), Rgb(form.ToolStripStatusBColor1.BackColor))
        Assert.Equal(Rgb(Color.LightSkyBlue), Rgb(form.ToolStripStatusBColor2.BackColor))
        Dim rows As DataGridViewRowCollection = grid.Rows
        ' With the control choice the program starts with, P's label carries the range colour and
        ' HYS's value cell carries the formula colour.
        Assert.Equal(Rgb(Color.LightSkyBlue), Rgb(rows(RowOf(form, "P")).Cells("AbbrName").Style.BackColor))
        Assert.Equal(Rgb(Color.White), Rgb(rows(RowOf(form, "HYS")).Cells("AbbrName").Style.BackColor))
        Assert.Equal(Rgb(Color.BlanchedAlmond), Rgb(rows(RowOf(form, "HYS")).Cells("Value").Style.BackColor))
        Assert.Equal(Rgb(Color.White), Rgb(rows(RowOf(form, "P")).Cells("Value").Style.BackColor))
        ' Choosing ON/OFF control turns the rules round.
        EditValue(form, "CTrL", "ON/OFF")
        Assert.Equal(Rgb(Color.White), Rgb(rows(RowOf(form, "P")).Cells("AbbrName").Style.BackColor))
        Assert.Equal(Rgb(Color.LightSkyBlue), Rgb(rows(RowOf(form, "HYS")).Cells("AbbrName").Style.BackColor))
    End Sub

    <Fact>
    Public Sub FaultsInTheLanguageFilesAreShownAndTheTreeStillDrawn()
        ' A language whose parameter texts stop after the first row, and whose second group has no ID.
        Dim folder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Faulty")
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "ParameterData.XML"), "<NewDataSet><Parameter><Name>Set value</Name><Discription>-</Discription><AttrString></AttrString></Parameter></NewDataSet>")
        File.WriteAllText(Path.Combine(folder, "Group.XML"), "<Groups><Group Name=""All parameters"" ID=""0"" /><Group Name=""Operation"" /></Groups>")
        ' The language is set directly, not through the settings, so the next mainForm reads its
        ' texts from the Faulty folder.
        PXELoader.Others.m_Language = "Faulty"
        Using faulty As New PXELoader.mainForm()
            ' Show raises the error box while the form loads. It is answered OK so that Show
            ' returns.
            Dim texts As List(Of String) = Answering(Sub() faulty.Show(), DialogResult.OK)
            ' The texts have been read by this point, so the folder can go before the asserts.
            Directory.Delete(folder, True)
            ' The text file has only row 0, so the lookup for the second parameter fails with this
            ' DataTable message.
            Assert.Equal("There is no row at position 1.", texts(0))
            Dim tree As TreeView = CType(GetField(faulty, "m_groupTreeView"), TreeView)
            ' Any pixel darker than 0.3 brightness proves the tree drew its text or lines despite
            ' the group that has no ID.
            Dim drawn As New Bitmap(tree.Width, tree.Height)
            tree.DrawToBitmap(drawn, New Rectangle(Point.Empty, tree.Size))
            Assert.Contains(True, From x In Enumerable.Range(0, drawn.Width) From y In Enumerable.Range(0, drawn.Height) Select drawn.GetPixel(x, y).GetBrightness() < 0.3)
            faulty.Close()
        End Using
    End Sub

    Private Shared Function VisibleRows(ByVal grid As DataGridView) As String()
        ' Visible rows are returned as their AbbrName, in grid order.
        Return (From r As DataGridViewRow In grid.Rows Where r.Visible Select CStr(r.Cells("AbbrName").Value)).ToArray()
    End Function

    <Fact>
    Public Sub ValidEntryIsConvertedByItsFormulaAndShownFormatted()
        ' The entry is rounded to (SV)'s display before conversion. 150.4 would give 3760, but 150
        ' / 400 × 10000 = 3750.
        Assert.Empty(EditValue(form, "(SV)", "150.4"))
        Assert.Equal("150", CellText(form, "(SV)"))
        Assert.Equal("3750", CellText(form, "(SV)", "PCValue"))
        ' The edited cell's text turns SaddleBrown.
        Assert.Equal(Color.SaddleBrown, form.DataGridView1.Rows(RowOf(form, "(SV)")).Cells("Value").Style.ForeColor)

        Assert.Empty(EditValue(form, "TM-1", "2.05"))
        ' TM-1 2.05 is stored as 125, which is 2 × 60 + 5.
        Assert.Equal("125", CellText(form, "TM-1", "PCValue"))
        Assert.Empty(EditValue(form, "CooL", "1.5"))
        ' CooL shows two decimals and stores 1.5 × 100 = 150.
        Assert.Equal("1.50", CellText(form, "CooL"))
        Assert.Equal("150", CellText(form, "CooL", "PCValue"))

        ' A half step rounds away from zero, in the result and in the parameter alike.
        Dim parameter As New PXELoader.Others.TParameter() With {.Formula = 3, .FloatPoint = "2", .Value = 0.25}
        Dim raw As Long
        Assert.True(parameter.FormulaToPCValue(raw))
        Assert.Equal({3L, 3L}, {raw, parameter.PCValue})
    End Sub

    <Fact>
    Public Sub MistakesAreRefusedWithTheirMessageAndTheOldValueKept()
        ' An empty entry, a non-number and a value past the range each get their own message.
        Assert.Equal({"Enter a value."}, EditValue(form, "P", ""))
        Assert.Equal({"Enter a number."}, EditValue(form, "P", "abc"))
        Assert.Equal({"The value is out of range."}, EditValue(form, "P", "1000"))
        Assert.Equal({"The value is out of range."}, EditValue(form, "TM-1", "1.75"))
        ' After four refusals P still shows its start value and raw value.
        Assert.Equal("5.0", CellText(form, "P"))
        Assert.Equal("50", CellText(form, "P", "PCValue"))

        ' The set value stays within Sv-L..Sv-H.
        Assert.Empty(EditValue(form, "Sv-H", "200"))
        ' Sv-H 200 lowers the upper limit, so 300 is refused although it lies inside 0..400.
        Assert.Equal({"The value is out of range."}, EditValue(form, "(SV)", "300"))
        Assert.Equal("100", CellText(form, "(SV)"))
    End Sub

    <Fact>
    Public Sub PvbMustStayBelowPvFAsRawValues()
        EditValue(form, "PvT", "JPt100 (0.1)")
        ' This input type has one decimal place, so PvF shows 500.0.
        Assert.Equal("500.0", CellText(form, "PvF"))
        ' Pvb may not exceed PvF, and PvF may not go below Pvb.
        Assert.Equal({"The value is out of range."}, EditValue(form, "Pvb", "600.0"))
        Assert.Equal({"The value is out of range."}, EditValue(form, "PvF", "-300.0"))
        Assert.Empty(EditValue(form, "Pvb", "100.0"))
        ' 100.0 × 10 = 1000.
        Assert.Equal("1000", CellText(form, "Pvb", "PCValue"))
    End Sub

    <Fact>
    Public Sub AlarmTypeResetsTheAlarmLimitRows()
        Assert.Empty(EditValue(form, "ALM1", "Deviation high"))
        ' The list item is stored by its index, and Deviation high is 5.
        Assert.Equal("5", CellText(form, "ALM1", "PCValue"))
        Assert.Equal("2", CellText(form, "AL1 A1-L", "Formula"))
        ' Formula 2 makes A1-L a deviation with a range of plus or minus the 0..400 span. A1-H
        ' stays absolute with formula 1.
        Assert.Equal("-400～400°C", CellText(form, "AL1 A1-L", "Range"))
        Assert.Equal("1", CellText(form, "A1-H", "Formula"))

        ' Type 17: both limits are deviations.
        Assert.Empty(EditValue(form, "ALM1", "High/low limits deviation/deviation"))
        Assert.Equal("2", CellText(form, "AL1 A1-L", "Formula"))
        Assert.Equal("2", CellText(form, "A1-H", "Formula"))
        Assert.Equal("-400～400°C", CellText(form, "A1-H", "Range"))

        ' Alarm 2 is set through its own rows.
        Assert.Empty(EditValue(form, "ALM2", "Inside range deviation/absolute"))
        Assert.Equal("2", CellText(form, "AL2 A2-L", "Formula"))
        Assert.Equal("1", CellText(form, "A2-H", "Formula"))
    End Sub

    <Fact>
    Public Sub InputTypeUnitAndDecimalPointResetTheInputRange()
        ' PvT K moves Pvb and PvF to -200 and 1200, and (SV)'s range follows them.
        Assert.Empty(EditValue(form, "PvT", "K"))
        Assert.Equal("-200", CellText(form, "Pvb"))
        Assert.Equal("1200", CellText(form, "PvF"))
        Assert.Equal("-200～1200°C", CellText(form, "(SV)", "Range"))

        ' Switching to °F moves the limits to -300..2200 and changes the unit column.
        Assert.Empty(EditValue(form, "PvU", "°F"))
        Assert.Equal("-300", CellText(form, "Pvb"))
        Assert.Equal("2200", CellText(form, "PvF"))
        Assert.Equal("°F", CellText(form, "(SV)", "Unit"))

        ' One decimal place scales Pvb and PvF by ten, clamped to their limits.
        Assert.Empty(EditValue(form, "Pvd", "One place (0.1)"))
        ' -300 × 10 = -3000 is clamped to -1999, and 2200 × 10 = 22000 is clamped to 9999. Shown
        ' with one place, these read -199.9 and 999.9.
        Assert.Equal("-1999", CellText(form, "Pvb", "PCValue"))
        Assert.Equal("9999", CellText(form, "PvF", "PCValue"))
        Assert.Equal("-199.9", CellText(form, "Pvb"))
        Assert.Equal("999.9", CellText(form, "PvF"))
    End Sub

    <Fact>
    Public Sub EnterMovesToTheNextRow()
        Dim grid As DataGridView = form.DataGridView1
        grid.CurrentCell = grid.Rows(0).Cells("Value")
        ' No keyboard is used. ProcessDialogKey is called directly, so Enter moves the current
        ' cell from row 0 to row 1.
        CallPrivate(grid, "ProcessDialogKey", Keys.Enter)
        Assert.Equal(1, grid.CurrentCell.RowIndex)
    End Sub

End Class
