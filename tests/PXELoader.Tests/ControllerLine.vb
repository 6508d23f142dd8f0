Imports System.Diagnostics
Imports System.IO
Imports System.IO.Ports
Imports System.Threading

''' <summary>
''' A serial line to the controller stand-in: a pty pair made by socat, the stand-in (or the test
''' itself) on one end and Port, for the program, on the other. The test host runs with
''' stubs/bin/ptyshim.so preloaded, so SerialPort can open the pty.
''' </summary>
Friend NotInheritable Class ControllerLine
    Implements IDisposable

    Friend ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "pxe-line-" & Guid.NewGuid().ToString("N"))
    Friend ReadOnly Port As String = Path.Combine(Folder, "port")
    Friend ReadOnly Registers As String = Path.Combine(Folder, "registers.txt")
    Private ReadOnly controllerEnd As String = Path.Combine(Folder, "controller")
    Private ReadOnly socat As Process
    Private ReadOnly standIn As Process
    Private device As SerialPort
    Private deviceThread As Thread
    Private stopping As Boolean

    Friend Sub New(ByVal version As String, ByVal ParamArray registerLines() As String)
        Directory.CreateDirectory(Folder)
        If registerLines.Length > 0 Then File.WriteAllLines(Registers, registerLines)
        socat = Process.Start(New ProcessStartInfo("socat", String.Format("pty,raw,echo=0,link={0} pty,raw,echo=0,link={1}", Port, controllerEnd)) With {.UseShellExecute = False})
        Dim waited As Integer = 0
        While Not (File.Exists(Port) AndAlso File.Exists(controllerEnd)) AndAlso waited < 100
            Threading.Thread.Sleep(50)
            waited += 1
        End While
        If version Is Nothing Then Return
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ControllerStandIn.exe")
        standIn = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" {1} --version {2} --registers {3}", exe, controllerEnd, version, Registers)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        standIn.StandardOutput.ReadLine()
    End Sub

    ''' <summary>
    ''' A line with no stand-in: the test itself is the controller, and answers each request frame
    ''' with answer(frame), from a thread of its own.
    ''' </summary>
    Friend Sub New(ByVal answer As Func(Of Byte(), Byte()))
        Me.New(CStr(Nothing))
        device = New SerialPort(controllerEnd, 38400, Parity.None, 8, StopBits.One) With {.ReadTimeout = 20}
        device.Open()
        deviceThread = New Thread(Sub() ControllerStandIn.ControllerStandIn.Serve(device, answer, Function() Not stopping))
        deviceThread.Start()
    End Sub

    ''' <summary>A reply frame: the bytes, then their Modbus CRC, low byte first.</summary>
    Friend Shared Function Framed(ByVal ParamArray bytes() As Byte) As Byte()
        Dim crc As UShort = New PXELoader.ModBusComm().getCRC16(bytes)
        Return bytes.Concat({CByte(crc And &HFF), CByte(crc >> 8)}).ToArray()
    End Function

    ''' <summary>The stand-in's stored holding registers, by address.</summary>
    Friend Function StoredRegisters() As Dictionary(Of Integer, Integer)
        Dim stored As New Dictionary(Of Integer, Integer)
        For Each line As String In File.ReadAllLines(Registers)
            stored(CInt(line.Split("="c)(0))) = CInt(line.Split("="c)(1))
        Next
        Return stored
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If device IsNot Nothing Then
            stopping = True
            deviceThread.Join()
            device.Close()
        End If
        For Each running As Process In {standIn, socat}
            If running Is Nothing Then Continue For
            If Not running.HasExited Then running.Kill()
            running.WaitForExit()
        Next
        Directory.Delete(Folder, True)
    End Sub

End Class
