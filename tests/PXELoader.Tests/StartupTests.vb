' The program's start-up as My.MyApplication runs it.
Public Class StartupTests

    <Fact>
    Public Sub StartupLoadsTheLanguageTextsAndTheModeDialogShowsThem()
        ' StartProgram runs with fresh settings, so the default language texts are what the mode
        ' dialog shows.
        StartProgram()

        Assert.Equal("English", PXELoader.Others.m_Language)
        Assert.Equal("Mode Select", PXELoader.Others.GetXMLMessage("ModeSelectFormTitle"))
        Assert.StartsWith("PXE Loader Version 1.0", PXELoader.Others.CONSTVER)

        Using dialog As New PXELoader.ModeSelectForm()
            dialog.Show()
            Assert.Equal("Mode Select", dialog.Text)
            Assert.Equal("Edit the parameters on the PC", dialog.ModeSelectRadioButton1.Text)
            Assert.Equal("Read the parameters from the controller (PXE->PC)", dialog.ModeSelectRadioButton2.Text)
            ' On a first start, the PC-editing mode is the one already chosen.
            Assert.True(dialog.ModeSelectRadioButton1.Checked)
            dialog.Close()
        End Using
    End Sub

End Class
