Imports System.IO

' PXE->PC, PC->PXE, the port box and the log against the controller stand-in.
Public Class ControllerTests
    Implements IDisposable

    ''' <summary>
    ''' Each test assigns the form through OpenOn or OpenMainForm, but
    ''' ReplyFromAnotherStationIsRefused never opens one, so the field can still be Nothing when
    ''' Dispose runs.
    ''' </summary>
    Private form As PXELoader.mainForm

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The check skips the form when it was never opened or is already gone, so Dispose does
        ' not fail after such a test.
        If form IsNot Nothing AndAlso Not form.IsDisposed Then form.Close()
    End Sub

    ''' <summary>Opens the main window with the stand-in's port typed into the port box.</summary>
    Private Sub OpenOn(ByVal line As ControllerLine)
        form = OpenMainForm()
        form.cmbPortName.Text = line.Port
    End Sub

    ''' <summary>
    ''' UpLoad's first box is the confirmation, answered Yes. Every later box gets OK. The box texts
    ''' come back in order, so a clean read returns exactly two texts.
    ''' </summary>
    Private Function Read() As List(Of String)
        Return Answering(Sub() form.UpLoad.PerformClick(), DialogResult.Yes, DialogResult.OK)
    End Function

    Private Shared ReadOnly Registers() As String = {"40010=5000", "40020=7", "40023=65336", "40024=1200", "40032=123", "40050=5"}

    Private Sub AssertReadFrom(ByVal line As ControllerLine)
        Assert.Equal({"Ver:E10   ", "PILC:PXE*4TCA-1Y000", "SerNo:1234567C"}, {form.VerToolStripStatusLabel.Text, form.PILCToolStripStatusLabel.Text, form.SerNoToolStripStatusLabel.Text})
        Dim stored As Dictionary(Of Integer, Integer) = line.StoredRegisters()
        For Each row As DataGridViewRow In form.DataGridView1.Rows
            Dim register As Integer = 0
            stored.TryGetValue(CInt(row.Cells("Adress").Value), register)
            ' Stored words are unsigned, while PCValue is signed. For example, 65336 must show as
            ' -200.
            Assert.Equal(If(register > 32767, register - 65536, register), CInt(row.Cells("PCValue").Value))
        Next
        Assert.Equal("K", CellText(form, "PvT"))
        ' (SV) is read as a share of 10000 of the input span that PvT K gives. Here -200 + 5000 /
        ' 10000 × 1400 = 500.
        Assert.Equal("500", CellText(form, "(SV)"))
        Assert.Equal("-200", CellText(form, "Pvb"))
        ' P has one decimal place, so the raw 123 shows as 12.3.
        Assert.Equal("12.3", CellText(form, "P"))
        Assert.Equal("Deviation high", CellText(form, "ALM1"))
    End Sub

    <Fact>
    Public Sub ReadingTheControllerFillsTheStatusBarAndEveryRow()
        Using line As New ControllerLine("E10", Registers)
            OpenOn(line)
            ' The read ends with the done message and no error box in between.
            Assert.Equal({"Read the parameters from the controller (PXE->PC)?", "The parameters were read from the controller."}, Read())
            AssertReadFrom(line)
        End Using
    End Sub

    <Fact>
    Public Sub ModeTwoReadsTheControllerOnTheSavedPortAtStart()
        Using line As New ControllerLine("E10", Registers)
            ' No button is clicked here. With mode 2 the form reads the controller while it is
            ' being shown, on the port saved in the settings.
            form = OpenMainForm(mode:=2, savedPort:=line.Port)
            AssertReadFrom(line)
        End Using
    End Sub

    <Fact>
    Public Sub ControllerBelowE09IsRefusedAndTheGridKept()
        Using line As New ControllerLine("E08", Registers)
            OpenOn(line)
            ' The version check fails before any register is applied. So (SV) keeps its start
            ' value "100" and the version label stays bare.
            Assert.Equal({"Read the parameters from the controller (PXE->PC)?", PXELoader.Others.GetXMLMessage("SoftVer")}, Read())
            Assert.Equal("100", CellText(form, "(SV)"))
            Assert.Equal("Ver:", form.VerToolStripStatusLabel.Text)
        End Using
    End Sub

    <Fact>
    Public Sub WritingStoresEveryRegisterThroughTheStoreHandshake()
        ' No registers are given, so every value below must come from the write.
        Using line As New ControllerLine("E10")
            form = OpenMainForm()
            ' With the start span 0..400, (SV) 150 becomes 3750 and Pvb -10 becomes a negative raw
            ' value. Both are checked after the write.
            EditValue(form, "(SV)", "150")
            EditValue(form, "Pvb", "-10")
            form.cmbPortName.Text = line.Port
            Dim texts As List(Of String) = Answering(Sub() form.DownLoad.PerformClick(), DialogResult.Yes, DialogResult.OK)
            Assert.Equal({"Write the parameters to the controller (PC->PXE)?", "The parameters were written to the controller."}, texts)
            ' The register file is written only by the store that 64 in 40114 asks for.
            Dim stored As Dictionary(Of Integer, Integer) = line.StoredRegisters()
            ' Every row's raw value must be in the register file at its address. Negative values
            ' land as unsigned 16-bit words.
            For Each row As DataGridViewRow In form.DataGridView1.Rows
                Dim value As Integer = CInt(row.Cells("PCValue").Value)
                Dim register As Integer = 0
                stored.TryGetValue(CInt(row.Cells("Adress").Value), register)
                Assert.Equal(If(value < 0, value + 65536, value), register)
            Next
            ' 150 / 400 × 10000 = 3750.
            Assert.Equal(3750, stored(40010))
            ' -10 + 65536 = 65526.
            Assert.Equal(65526, stored(40023))
            ' The store request itself does not end up among the stored registers.
            Assert.False(stored.ContainsKey(40114))
        End Using
    End Sub

    ''' <summary>
    ''' A controller played by the test, of version E10. It refuses each block written
    ''' (refuseBlocks) or takes it; a store request written to 40114 stays there (keepStore) or is
    ''' done at once.
    ''' </summary>
    Private Shared Function Controller(ByVal refuseBlocks As Boolean, ByVal keepStore As Boolean) As Func(Of Byte(), Byte())
        ' The captured store byte is the register value the program polls. It persists across
        ' every request the line passes to this function.
        Dim store As Byte = 0
        Return Function(request As Byte())
                   ' request(1) is the function code. Code 4 gets the fixed identification reply,
                   ' code 3 reads back the store byte, and every other code is taken as a write.
                   Select Case request(1)
                       Case 4
                           Return ControllerLine.Framed(1, 4, 6, &H31, &H45, &H20, &H30, &H20, &H20)
                       Case 3
                           Return ControllerLine.Framed(1, 3, 2, 0, store)
                       Case Else
                           ' request(3) is the low address byte, and 113 is the register the
                           ' summary calls 40114. With keepStore, the written value's low byte,
                           ' request(8), stays pending, so each later poll reads it back
                           ' unchanged.
                           If request(3) = 113 AndAlso keepStore Then store = request(8)
                           ' &H90 is the write function code with its high bit set, so it is a
                           ' Modbus exception reply, carrying exception code 3. The store register
                           ' itself is never refused.
                           If request(3) <> 113 AndAlso refuseBlocks Then Return ControllerLine.Framed(1, &H90, 3)
                           ' A write that is taken is acknowledged by echoing the first six bytes
                           ' of the request, framed.
                           Return ControllerLine.Framed(request.Take(6).ToArray())
                   End Select
               End Function
    End Function

    Private Function Write() As List(Of String)
        ' This mirrors Read for DownLoad: Yes to the confirmation, then OK.
        Return Answering(Sub() form.DownLoad.PerformClick(), DialogResult.Yes, DialogResult.OK)
    End Function

    <Fact>
    Public Sub WritingStopsAtABlockTheControllerRefuses()
        Using line As New ControllerLine(Controller(refuseBlocks:=True, keepStore:=False))
            OpenOn(line)
            ' The first block is refused, so only the errorCODE3 text follows the confirmation and
            ' no done message appears.
            Assert.Equal({"Write the parameters to the controller (PC->PXE)?", PXELoader.Others.GetXMLMessage("errorCODE3")}, Write())
        End Using
    End Sub

    <Fact>
    Public Sub WritingIsNotReportedDoneWhenTheControllerNeverStores()
        ' The program gives up after 500 polls of 40114, about a minute.
        Using line As New ControllerLine(Controller(refuseBlocks:=False, keepStore:=True))
            OpenOn(line)
            ' Since the store never completes, the write shows nothing after its confirmation,
            ' neither the done message nor an error.
            Assert.Equal({"Write the parameters to the controller (PC->PXE)?"}, Write())
        End Using
    End Sub

    <Fact>
    Public Sub ReplyFromAnotherStationIsRefused()
        ' StartProgram loads the message texts that GetXMLMessage and InfoText rely on. No form is
        ' needed.
        StartProgram()
        Dim modbus As New PXELoader.ModBusComm()
        modbus.createFunctionCode03_04(3, 1, 40114, 1)
        ' The request goes to station 1, but the framed reply claims station 2, so
        ' recvFunctionCode03_04 rejects it and sets InfoText.
        modbus.recvBufferByte = ControllerLine.Framed(2, 3, 2, 0, 64)
        Assert.False(modbus.recvFunctionCode03_04())
        Assert.Equal(PXELoader.Others.GetXMLMessage("errorStationNo"), modbus.InfoText)
    End Sub

    <Fact>
    Public Sub PortBoxListsThePortsUsesTheTypedOneAndRefusesAnEmptyOne()
        form = OpenMainForm()
        form.cmbPortName.Text = "/dev/ttyNONE"
        ' The click refills the list from the system's serial ports. That is why the name is typed
        ' again before the read.
        form.cmbPortName.PerformClick()
        Assert.Equal(IO.Ports.SerialPort.GetPortNames(), form.cmbPortName.Items.Cast(Of String)().ToArray())

        form.cmbPortName.Text = "/dev/ttyNONE"
        ' Opening the typed name, which names no device, fails as Mono reports it.
        Assert.Equal({"Read the parameters from the controller (PXE->PC)?", "No such file or directory"}, Read())

        ' A name of only a space is treated as no port. It gets its own message instead of a
        ' failed open.
        form.cmbPortName.Text = " "
        Assert.Equal({"Read the parameters from the controller (PXE->PC)?", "Choose or type a communication port."}, Read())
    End Sub

    <Fact>
    Public Sub LogHoldsTheMessagesAndTheFramesOfARead()
        Dim log As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PXELoader.log")
        ' The log is deleted first so that lines(0) is the first frame of this test's read.
        If File.Exists(log) Then File.Delete(log)
        Using line As New ControllerLine("E10", Registers)
            OpenOn(line)
            Read()
        End Using
        form.cmbPortName.Text = ""
        Read()
        Dim lines() As String = File.ReadAllLines(log)
        Dim stamp As String = "^\d{4}/\d\d/\d\d \d\d:\d\d:\d\d "
        Assert.Matches(stamp & "Send:01 04 00 29 00 03 61 C3$", lines(0))
        Assert.Matches(stamp & "Recive:01 04 06 31 45 20 30 20 20 BA AA$", lines(1))
        Assert.Matches(stamp & "Choose or type a communication port\.$", lines.Last())
    End Sub

End Class
