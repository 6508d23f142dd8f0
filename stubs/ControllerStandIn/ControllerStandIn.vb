' A stand-in for the PXE temperature controller (a device): a Modbus RTU slave, station 1, on the
' serial port path it is given. Function 03 reads holding registers (4xxxx), 04 reads input
' registers (3xxxx), 16 writes holding registers; any other function gets an exception reply.
' Input registers 30042-30044 hold the firmware version, two characters a register, low byte first;
' holding registers 40002-40009 hold the model code and the serial number. Holding registers start
' from the register file ("4xxxx=value" lines); writing 64 to 40114 stores them to that file and
' sets 40114 back to 0.
'
'   mono ControllerStandIn.exe PORT [--version E10] [--model 4TCA1Y000] [--serial 1234567]
'                                   [--registers FILE]
Imports System.IO
Imports System.IO.Ports

Public Module ControllerStandIn

    Private Const StationNo As Byte = 1
    Private Const StoreRegister As Integer = 113      ' 40114
    Private Const StoreRequest As UShort = 64

    Private ReadOnly holding(9999) As UShort
    Private ReadOnly input(9999) As UShort
    Private registerFile As String = ""

    Function Main(ByVal args() As String) As Integer
        If args.Length < 1 Then
            Console.Error.WriteLine("usage: ControllerStandIn PORT [--version V] [--model M] [--serial S] [--registers FILE]")
            Return 2
        End If
        Dim version As String = "E10", model As String = "4TCA1Y000", serial As String = "1234567"
        For i As Integer = 1 To args.Length - 2 Step 2
            Select Case args(i)
                Case "--version" : version = args(i + 1)
                Case "--model" : model = args(i + 1)
                Case "--serial" : serial = args(i + 1)
                Case "--registers" : registerFile = args(i + 1)
            End Select
        Next
        LoadRegisters()
        ' Version: 30042-30044. Model: 40002-40005 and the low byte of 40006. Serial number: the
        ' high byte of 40006 to 40009.
        PutText(input, 41, version.PadRight(6).Substring(0, 6))
        PutText(holding, 1, (model.PadRight(9).Substring(0, 9) & serial.PadRight(7).Substring(0, 7)))

        Using port As New SerialPort(args(0), 38400, Parity.None, 8, StopBits.One)
            port.ReadTimeout = 20
            port.Open()
            Console.WriteLine("controller stand-in on " & args(0))
            Serve(port, AddressOf Answer, Function() True)
        End Using
    End Function

    ''' <summary>
    ''' Answers each request frame that arrives on the port with answer(frame) (Nothing sends no
    ''' reply), while running() holds. The tests serve a controller of their own through it.
    ''' </summary>
    Public Sub Serve(ByVal port As SerialPort, ByVal answer As Func(Of Byte(), Byte()), ByVal running As Func(Of Boolean))
        Dim frame As New List(Of Byte)
        While running()
            ' A frame ends when the line stays silent for the read timeout.
            Try
                frame.Add(CByte(port.ReadByte()))
                Continue While
            Catch ex As TimeoutException
            End Try
            If frame.Count > 0 Then
                Dim reply() As Byte = answer(frame.ToArray())
                If reply IsNot Nothing Then port.Write(reply, 0, reply.Length)
                frame.Clear()
            End If
        End While
    End Sub

    ''' <summary>Two characters a register, low byte first, from register index first on.</summary>
    Private Sub PutText(ByVal registers() As UShort, ByVal first As Integer, ByVal text As String)
        For i As Integer = 0 To text.Length - 1 Step 2
            Dim low As Integer = AscW(text(i)) And &HFF
            Dim high As Integer = If(i + 1 < text.Length, AscW(text(i + 1)) And &HFF, 0)
            registers(first + i \ 2) = CUShort(high * 256 + low)
        Next
    End Sub

    Private Sub LoadRegisters()
        If registerFile = "" OrElse Not File.Exists(registerFile) Then Return
        For Each line As String In File.ReadAllLines(registerFile)
            Dim parts() As String = line.Split("="c)
            If parts.Length = 2 Then holding(CInt(parts(0)) Mod 10000 - 1) = CUShort(parts(1))
        Next
    End Sub

    Private Sub StoreRegisters()
        If registerFile = "" Then Return
        Dim lines As New List(Of String)
        For i As Integer = 0 To holding.Length - 1
            If holding(i) <> 0 AndAlso i <> StoreRegister Then lines.Add((40001 + i).ToString() & "=" & holding(i).ToString())
        Next
        File.WriteAllLines(registerFile, lines)
    End Sub

    ''' <summary>The reply to one request frame, or Nothing when the frame is not for this station or
    ''' its CRC is wrong.</summary>
    Private Function Answer(ByVal request() As Byte) As Byte()
        If request.Length < 4 OrElse request(0) <> StationNo Then Return Nothing
        If Crc16(request, request.Length - 2) <> request(request.Length - 2) + request(request.Length - 1) * 256 Then Return Nothing
        Dim func As Byte = request(1)
        If (func = 3 OrElse func = 4 OrElse func = 16) AndAlso request.Length < 8 Then Return Exception(func, 3)
        Dim start As Integer = request(2) * 256 + request(3)
        Dim count As Integer = request(4) * 256 + request(5)
        Select Case func
            Case 3, 4
                If count < 1 OrElse count > 125 Then Return Exception(func, 3)
                If start + count > 10000 Then Return Exception(func, 2)
                Dim registers() As UShort = If(func = 3, holding, input)
                Dim reply As New List(Of Byte) From {StationNo, func, CByte(count * 2)}
                For i As Integer = start To start + count - 1
                    reply.Add(CByte(registers(i) \ 256))
                    reply.Add(CByte(registers(i) Mod 256))
                Next
                Return WithCrc(reply)
            Case 16
                If count < 1 OrElse count > 123 OrElse request(6) <> count * 2 OrElse request.Length <> 9 + count * 2 Then Return Exception(func, 3)
                If start + count > 10000 Then Return Exception(func, 2)
                For i As Integer = 0 To count - 1
                    holding(start + i) = CUShort(request(7 + i * 2) * 256 + request(8 + i * 2))
                Next
                If start <= StoreRegister AndAlso StoreRegister < start + count AndAlso holding(StoreRegister) = StoreRequest Then
                    StoreRegisters()
                    holding(StoreRegister) = 0
                End If
                Return WithCrc(New List(Of Byte)(New Byte() {StationNo, func, request(2), request(3), request(4), request(5)}))
            Case Else
                Return Exception(func, 1)
        End Select
    End Function

    Private Function Exception(ByVal func As Byte, ByVal code As Byte) As Byte()
        Return WithCrc(New List(Of Byte)(New Byte() {StationNo, CByte(func Or &H80), code}))
    End Function

    Private Function WithCrc(ByVal frame As List(Of Byte)) As Byte()
        Dim crc As Integer = Crc16(frame.ToArray(), frame.Count)
        frame.Add(CByte(crc And &HFF))
        frame.Add(CByte(crc >> 8))
        Return frame.ToArray()
    End Function

    ''' <summary>Modbus CRC-16: start &HFFFF, reflected polynomial &HA001.</summary>
    Private Function Crc16(ByVal data() As Byte, ByVal length As Integer) As Integer
        Dim crc As Integer = &HFFFF
        For i As Integer = 0 To length - 1
            crc = crc Xor data(i)
            For bit As Integer = 1 To 8
                If (crc And 1) <> 0 Then
                    crc = (crc >> 1) Xor &HA001
                Else
                    crc >>= 1
                End If
            Next
        Next
        Return crc
    End Function

End Module
