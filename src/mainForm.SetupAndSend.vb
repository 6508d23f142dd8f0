' Sets up the port list, the group tree and the parameter grid, saves window and grid settings
' when the form closes, and writes grid values to a device over the serial port. InitdataGridTable
' builds m_dataTable and widens m_minAdress and m_maxAdress, and SndData later walks that address
' range. Every exchange follows the same sequence: reset m_sendMBC, build a frame, write it, let
' SndWait drain the output, let RcvWait wait for reply bytes, read them with ReadSerialPortData,
' then check the reply with the matching recv method. Connect has to open SerialPort1 first, or
' the exchange methods show a message and return False. The send and read functions catch
' exceptions, show them through MessageOutPut and return False.
Imports System.Xml
Imports System.IO
Imports System.IO.Ports
Imports System.Windows.Forms

Partial Public Class mainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Refills the port list from the names the system reports. Only when mFlag is 1 is the saved
    ''' port name restored. If that leaves the box empty and at least one port exists, the first
    ''' port is selected.
    ''' </summary>
    Private Sub SetSerialPortName(ByVal mFlag As Integer)
        Dim ports As String() = SerialPort.GetPortNames

        cmbPortName.Items.Clear()

        For Each port As String In ports
            cmbPortName.Items.Add(port)
        Next

        If mFlag = 1 Then
            cmbPortName.Text = My.Settings.SerialPort
            If cmbPortName.Text = "" Then
                If cmbPortName.Items.Count > 0 Then
                    cmbPortName.SelectedIndex = 0
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the group tree from Group.XML in the language subfolder of the application directory.
    ''' When the file is missing, the tree is built from an empty XmlDocument instead of failing.
    ''' </summary>
    Private Sub InitGroupTreeView(ByVal mLanguage As String)
        Dim mXmlPath As String = ""

        mXmlPath = Path.Combine(My.Application.Info.DirectoryPath, mLanguage, "Group.XML")
        Dim xmlDoc As XmlDocument
        xmlDoc = New XmlDocument
        ' With no resolver, loading the file does not fetch external DTDs or entities that it
        ' references.
        xmlDoc.XmlResolver = Nothing
        If File.Exists(mXmlPath) Then
            xmlDoc.Load(mXmlPath)
        End If
        m_groupTreeView = New GroupTreeView(xmlDoc)

        With m_groupTreeView
            .Parent = Me
            .Font = m_newFont
            .TabIndex = 3
            .ItemHeight = TREEITEMHEIGHT
        End With
        Me.SplitContainer1.Panel1.Controls.Add(m_groupTreeView)

        ' The handler is attached before SelectedNode is set below, so the initial selection can
        ' raise AfterSelect and fill the grid for the first group.
        AddHandler m_groupTreeView.AfterSelect, AddressOf GroupTreeViewOnAfterSelect

        With m_groupTreeView
            .Dock = DockStyle.Fill
            .ExpandAll()
            ' TopNode is Nothing for an empty tree. FirstNode can still be Nothing when the top
            ' node has no children, and then nothing is selected.
            If Not IsNothing(.TopNode) Then
                .SelectedNode = .TopNode.FirstNode
            End If
            .Focus()
        End With
    End Sub
    ''' <summary>
    ''' The node's Tag holds the group number as text and is converted with CInt and then CByte. A
    ''' non-numeric tag or one outside 0–255 throws here. For example, a Tag of "3" calls
    ''' SelectGridData(3).
    ''' </summary>
    Public Sub GroupTreeViewOnAfterSelect(ByVal sender As Object, ByVal tvea As TreeViewEventArgs)
        SelectGridData(CByte(CInt(tvea.Node.Tag.ToString)))
    End Sub

    ''' <summary>
    ''' Settings are saved only if the AbbrName column exists, which means InitdataGridTable got far
    ''' enough to add the grid columns. The serial port is closed either way.
    ''' </summary>
    Private Sub mainForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        If Not IsNothing(DataGridView1.Columns("AbbrName")) Then
            My.Settings.SerialPort = cmbPortName.Text
            My.Settings.CSVFileName = m_CSVFileName
            My.Settings.ReportFileName = m_ReportFileName

            ' Sizes are skipped while minimized, so a minimized window does not overwrite the
            ' stored column widths and form size.
            If Me.WindowState <> FormWindowState.Minimized Then
                My.Settings.gridC0 = DataGridView1.Columns("AbbrName").Width
                My.Settings.gridC1 = DataGridView1.Columns("Name").Width
                My.Settings.gridC2 = DataGridView1.Columns("Value").Width
                My.Settings.gridC3 = DataGridView1.Columns("Unit").Width
                My.Settings.gridC4 = DataGridView1.Columns("Range").Width
                ' A hidden description column keeps the width taken from gridColumnWidth(5) rather
                ' than the column's current width.
                If VisibleToolStripMenuItem1.Checked Then
                    My.Settings.gridC5 = DataGridView1.Columns("Discription").Width
                Else
                    My.Settings.gridC5 = CInt(gridColumnWidth(5))
                End If

                My.Settings.formW = Me.Width
                My.Settings.formH = Me.Height
            End If
            My.Settings.VisibleToolStripMenuItem1 = VisibleToolStripMenuItem1.Checked
            My.Settings.VisibleToolStripMenuItem2 = VisibleToolStripMenuItem2.Checked

            My.Settings.PILCToolStripStatusLabel = PILCToolStripStatusLabel.Text
            My.Settings.SerNoToolStripStatusLabel = SerNoToolStripStatusLabel.Text
            My.Settings.VerToolStripStatusLabel = VerToolStripStatusLabel.Text

            My.Settings.Save()
        End If

        If SerialPort1.IsOpen Then
            SerialPort1.Close()
        End If


    End Sub
    ''' <summary>
    ''' Closes any open port first so that the new name and settings take effect. It rejects a blank
    ''' port name, then opens at 38400 baud with 8 data bits, one stop bit and no parity. It returns
    ''' True only when Open succeeds. A failure such as a busy port is shown and gives False.
    ''' </summary>
    Private Function Connect() As Boolean
        Dim bOpen As Boolean = False
        Try
            If SerialPort1.IsOpen Then
                SerialPort1.Close()
            End If

            If (IsNothing(cmbPortName.Text)) Or (Trim(cmbPortName.Text).Equals("")) Then
                MessageOutPut(GetXMLMessage("SerialPortMessage"), E_MessageFlag.ErrorMessageStop)
                Return False
            End If

            SerialPort1.PortName = cmbPortName.Text
            SerialPort1.BaudRate = 38400
            SerialPort1.DataBits = 8
            SerialPort1.StopBits = IO.Ports.StopBits.One
            SerialPort1.Parity = IO.Ports.Parity.None
            ' -1 is SerialPort.InfiniteTimeout, so a write never times out.
            SerialPort1.WriteTimeout = -1
            SerialPort1.Open()

            bOpen = True
        Catch ex As Exception
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try
        Return bOpen
    End Function
    ''' <summary>
    ''' Writes grid values to the device in blocks of consecutive addresses, then performs the
    ''' control-register handshake. It returns True only when every block is acknowledged and both
    ''' handshake waits finish in time.
    ''' </summary>
    Private Function SndData() As Boolean
        Dim wkValue As Long
        Dim CtrlState As UShort
        Dim wkAdress As UShort
        Dim wkStart As UShort

        Dim wkCounts As UShort
        Dim wkNoFlag As Boolean
        Dim wkDataFlag As Boolean
        Dim wkSndData(DATA_ARRAY_MAX) As UShort
        Dim bRtn As Boolean = False

        Try
            If SerialPort1.IsOpen = False Then
                MessageOutPut(GetXMLMessage("SerialPortConnectMessage"), E_MessageFlag.ErrorMessageStop)
                Exit Try
            End If

            If DataGridView1.RowCount <= 0 Then
                Exit Try
            End If

            wkDataFlag = True
            wkCounts = 0
            wkAdress = m_minAdress
            wkNoFlag = False

            While wkAdress <= m_maxAdress
                ' An address in m_AdressHashtable extends the open block. A missing address, or a
                ' block that is already full, closes the block. Because the test is <=, a block
                ' grows to RECVSENDWORD_MAX + 1 words before the next address ends it.
                If (Not (m_AdressHashtable.Item(wkAdress) Is Nothing)) And (wkCounts <= RECVSENDWORD_MAX) Then
                    If wkNoFlag = False Then
                        wkCounts = 1
                        wkStart = wkAdress
                        wkNoFlag = True
                    Else
                        wkCounts = wkCounts + 1
                    End If

                    ' The value is narrowed to UShort. A value outside 0–65535 raises an overflow
                    ' exception, which ends the send in the Catch below.
                    GetGridValueByAdress(wkAdress, wkValue)
                    wkSndData(wkCounts - 1) = CType(wkValue, UShort)
                    wkAdress = wkAdress + 1
                    ' Continue skips the send branch while more addresses remain. At the last
                    ' address the loop falls through, so the final open block is still sent.
                    If wkAdress <= m_maxAdress Then
                        Continue While
                    End If
                End If

                ' Only this branch moves past an address when no block is open. After a send the
                ' address stays the same, so it is examined again and can start the next block.
                ' Example with addresses 10, 11, 12 and 14 present and a maximum of 14: block
                ' 10–12 is sent at 13, then 13 is skipped, then block 14 with one word is sent
                ' after the last address.
                If (wkCounts <= 0) Then
                    wkAdress = wkAdress + 1
                Else
                    m_sendMBC.Init()
                    ' The block is sent to unit 1 starting at wkStart, with wkCounts words taken
                    ' from the front of wkSndData.
                    m_sendMBC.createFunctionCode10(1, wkStart, wkCounts, wkSndData)
                    SerialPort1.Write(m_sendMBC.sendBufferByte, 0, m_sendMBC.sendBufferByte.Length)
                    SndWait()
                    ' A missing reply, a reply that cannot be read, or a rejected reply each
                    ' clears or fills the receive fields for display and stops the send. Blocks
                    ' already written stay written.
                    If RcvWait() = False Then
                        m_sendMBC.recvBufferByte = New Byte(0) {}
                        m_sendMBC.recvBufferString = ""
                        m_sendMBC.InfoText = GetXMLMessage("errorDataAnswer")
                        MessageOutPut(m_sendMBC.InfoText, E_MessageFlag.ErrorMessageStop)
                        Exit Try
                    End If

                    If ReadSerialPortData() = False Then
                        m_sendMBC.recvBufferString = BitConverter.ToString(m_sendMBC.recvBufferByte)
                        m_sendMBC.InfoText = GetXMLMessage("errorDataLength")
                        MessageOutPut(m_sendMBC.InfoText, E_MessageFlag.ErrorMessageStop)
                        Exit Try
                    End If

                    ' A rejected reply ends the send: later blocks are not sent and nothing is
                    ' stored.
                    If m_sendMBC.recvFunctionCode10 = False Then
                        MessageOutPut(m_sendMBC.InfoText, E_MessageFlag.ErrorMessageStop)
                        Exit Try
                    End If
                    wkCounts = 0
                    wkNoFlag = False
                End If
            End While

            ' After the blocks, the handshake waits for the control register to read 0, writes
            ' FROMCTRLVALUE, and waits for 0 again. Each wait polls up to 500 times at 100 between
            ' polls. wkAdress is reused here as the poll counter.
            CtrlState = FROMCTRLVALUE 'BIT06
            wkAdress = 0
            If ReadFROMCtrlState(CtrlState) = False Then Exit Try
            While wkAdress < 500 And CtrlState <> 0
                Sleep(100)
                wkAdress = wkAdress + 1
                If ReadFROMCtrlState(CtrlState) = False Then Exit Try
            End While

            ' A counter of 500 counts as a timeout, even if the 500th read returned 0.
            If wkAdress >= 500 Then Exit Try
            ' The second wait below treats the device clearing the register back to 0 as
            ' completion. bRtn is set only after that.
            If SendFROMCtrlState(FROMCTRLVALUE) = False Then Exit Try

            wkAdress = 0
            If ReadFROMCtrlState(CtrlState) = False Then Exit Try
            While wkAdress < 500 And CtrlState <> 0
                Sleep(100)
                wkAdress = wkAdress + 1
                If ReadFROMCtrlState(CtrlState) = False Then Exit Try
            End While

            If wkAdress >= 500 Then Exit Try
            bRtn = True
        Catch ex As Exception
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try

        Return bRtn
    End Function
    ''' <summary>
    ''' Reads one holding register with function code 03 from unit 1 at FROMCTRLADRESS. The output
    ''' is preset to 65535 so that a failed read never leaves 0, which the polling loops in SndData
    ''' would take as done.
    ''' </summary>
    Private Function ReadFROMCtrlState(ByRef CtrlFROMState As UShort) As Boolean
        Dim bRtn As Boolean = False
        CtrlFROMState = 65535
        Try
            If SerialPort1.IsOpen Then
                m_sendMBC.Init()
                m_sendMBC.createFunctionCode03_04(FUNCTION_CODE_03, 1, FROMCTRLADRESS, 1)
                ' A single-register read request is 8 bytes: unit, function, two start bytes, two
                ' count bytes and a two-byte check. Any other length means the frame was not
                ' built, so nothing is written.
                If (m_sendMBC.sendBufferByte.Length <> 8) Then
                    Exit Try
                End If

                SerialPort1.Write(m_sendMBC.sendBufferByte, 0, m_sendMBC.sendBufferByte.Length)
                SndWait()
                If RcvWait() = False Then
                    m_sendMBC.recvBufferByte = New Byte(0) {}
                    m_sendMBC.recvBufferString = ""
                    m_sendMBC.InfoText = GetXMLMessage("errorDataAnswer")
                    MessageOutPut(m_sendMBC.InfoText, E_MessageFlag.ErrorMessageStop)
                    Exit Try
                End If

                If ReadSerialPortData() = False Then
                    m_sendMBC.recvBufferString = BitConverter.ToString(m_sendMBC.recvBufferByte)
                    m_sendMBC.InfoText = GetXMLMessage("errorDataLength")
                    MessageOutPut(m_sendMBC.InfoText, E_MessageFlag.ErrorMessageStop)
                    Exit Try
                End If

                If m_sendMBC.recvFunctionCode03_04 = False Then
                    MessageOutPut(m_sendMBC.InfoText, E_MessageFlag.ErrorMessageStop)
                    Exit Try
                End If
                ' Takes the first word of the reply, the single register that was requested.
                CtrlFROMState = m_sendMBC.ReadWordData(0)

                bRtn = True
            Else
                MessageOutPut(GetXMLMessage("SerialPortConnectMessage"), E_MessageFlag.ErrorMessageStop)
            End If
        Catch ex As Exception
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
            bRtn = False
        End Try
        Return bRtn
    End Function
    ''' <summary>
    ''' Writes ctrlValue to the single control register at FROMCTRLADRESS with function code 10. It
    ''' uses the same reply checks as the blocks in SndData.
    ''' </summary>
    Private Function SendFROMCtrlState(ByVal ctrlValue As UShort) As Boolean
        Dim value(0) As UShort
        Dim bRtn As Boolean = False
        Try
            If SerialPort1.IsOpen Then
                '1.发送模式10指令
                m_sendMBC.Init()
                value(0) = ctrlValue
                m_sendMBC.createFunctionCode10(1, FROMCTRLADRESS, 1, value)
                SerialPort1.Write(m_sendMBC.sendBufferByte, 0, m_sendMBC.sendBufferByte.Length)
                SndWait()
                If RcvWait() = False Then
                    m_sendMBC.recvBufferByte = New Byte(0) {}
                    m_sendMBC.recvBufferString = ""
                    m_sendMBC.InfoText = GetXMLMessage("errorDataAnswer")
                    MessageOutPut(m_sendMBC.InfoText, E_MessageFlag.ErrorMessageStop)
                    Exit Try
                End If

                If ReadSerialPortData() = False Then
                    m_sendMBC.recvBufferString = BitConverter.ToString(m_sendMBC.recvBufferByte)
                    m_sendMBC.InfoText = GetXMLMessage("errorDataLength")
                    MessageOutPut(m_sendMBC.InfoText, E_MessageFlag.ErrorMessageStop)
                    Exit Try
                End If

                If m_sendMBC.recvFunctionCode10 = False Then
                    MessageOutPut(m_sendMBC.InfoText, E_MessageFlag.ErrorMessageStop)
                    Exit Try
                End If

                bRtn = True
            Else
                MessageOutPut(GetXMLMessage("SerialPortConnectMessage"), E_MessageFlag.ErrorMessageStop)
            End If
        Catch ex As Exception
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
            bRtn = False
        End Try
        Return bRtn
    End Function
    ''' <summary>
    ''' Polls BytesToWrite every SENDWAITTIME1 until the output buffer is empty, for at most
    ''' SENDWAITNUM polls. If the buffer empties only after the last poll, t still equals the limit
    ''' and the result is False. Callers in this file discard the result, so a timeout simply moves
    ''' on to RcvWait.
    ''' </summary>
    Private Function SndWait() As Boolean
        Dim bRtn As Boolean = False
        Try
            Dim t As Integer = 0
            While t < SENDWAITNUM And SerialPort1.BytesToWrite > 0
                Sleep(SENDWAITTIME1)
                t += 1
            End While

            If t = SENDWAITNUM Then Return False
            bRtn = True
        Catch ex As Exception
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try
        Return bRtn
    End Function
    Private Function RcvWait() As Boolean
        Dim timerCounter As Integer = 0
        Dim bRtn As Boolean = False
        Try
            ' Waits only until the first reply byte arrives, not for the whole frame. The longest
            ' wait is RECVWAITNUM polls of RECVWAITTIME1 each.
            While timerCounter < RECVWAITNUM And SerialPort1.BytesToRead <= 0
                Sleep(RECVWAITTIME1)
                timerCounter += 1
            End While
            If timerCounter >= RECVWAITNUM Then Return False
            bRtn = True
        Catch ex As Exception
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try
        Return bRtn
    End Function
    ''' <summary>
    ''' Builds m_dataTable by pairing row i of the language ParameterData.XML, which gives the
    ''' names, descriptions and attribute strings, with row i of the embedded Data resource, which
    ''' gives the values, addresses and limits. Rows are matched only by position. Both sources must
    ''' therefore list the parameters in the same order, and a language file with fewer rows throws,
    ''' which is caught at the end.
    ''' </summary>
    Private Sub InitdataGridTable(ByVal mLanguages As String)
        Dim icoln As Integer
        Dim mGridPath As String
        Dim langDataSet, paramDataSet As New DataSet
        Dim langDT As DataTable
        Dim paramDT As DataTable
        Dim srdData As StringReader
        Dim msg As String = ""

        Try
            mGridPath = Path.Combine(My.Application.Info.DirectoryPath, mLanguages, "ParameterData.XML")
            If File.Exists(mGridPath) Then
                langDataSet.ReadXml(mGridPath, XmlReadMode.InferSchema)
                langDT = langDataSet.Tables(0)
            Else
                ' End stops the process at once, so the FormClosed handler does not run and no
                ' settings are saved.
                MsgBox("The XML configuration file does not exist.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "PXE Loder")
                End
            End If

            srdData = New StringReader(My.Resources.Data)
            paramDataSet.ReadXml(srdData, XmlReadMode.InferSchema)
            paramDT = paramDataSet.Tables(0)

            m_dataTable = New DataTable("dataTable")
            With m_dataTable.Columns
                .Add("AbbrName", GetType(String))
                .Add("Name", GetType(String))
                .Add("Discription", GetType(String))
                .Add("AttrString", GetType(String))

                .Add("Value", GetType(Double))
                .Add("Unit", GetType(String))
                .Add("Range", GetType(String))
                .Add("PCValue", GetType(Long))
                .Add("Block", GetType(Integer))
                .Add("Adress", GetType(Long))
                .Add("FloatPoint", GetType(String))

                .Add("Min", GetType(Integer))
                .Add("Max", GetType(Integer))

                .Add("MinMax", GetType(String))

                .Add("Formula", GetType(Integer))
                .Add("BGColor", GetType(String))
                .Add("Recalculation", GetType(Integer))
            End With


            Dim newRow As DataRow
            For icoln = 0 To paramDT.Rows.Count - 1

                newRow = m_dataTable.NewRow
                newRow("AbbrName") = ChgDBItemToString(paramDT.Rows(icoln).Item("AbbrName"))
                newRow("Name") = ChgDBItemToString(langDT.Rows(icoln).Item("Name"))
                newRow("Discription") = ChgDBItemToString(langDT.Rows(icoln).Item("Discription"))
                newRow("AttrString") = ChgDBItemToString(langDT.Rows(icoln).Item("AttrString"))

                newRow("Value") = ChgDBItemToDouble(paramDT.Rows(icoln).Item("Value"))
                newRow("Unit") = ChgDBItemToString(paramDT.Rows(icoln).Item("Unit"))
                newRow("Range") = ChgDBItemToString(paramDT.Rows(icoln).Item("Range"))

                newRow("PCValue") = ChgDBItemToLong(paramDT.Rows(icoln).Item("PCValue"))
                newRow("Block") = ChgDBItemToShort(paramDT.Rows(icoln).Item("Block"))
                newRow("Adress") = ChgDBItemToLong(paramDT.Rows(icoln).Item("Adress"))
                newRow("FloatPoint") = ChgDBItemToString(paramDT.Rows(icoln).Item("FloatPoint"))

                newRow("Min") = ChgDBItemToShort(paramDT.Rows(icoln).Item("Min"))
                newRow("Max") = ChgDBItemToShort(paramDT.Rows(icoln).Item("Max"))

                newRow("MinMax") = ChgDBItemToString(paramDT.Rows(icoln).Item("MinMax"))

                newRow("Formula") = ChgDBItemToShort(paramDT.Rows(icoln).Item("Formula"))
                newRow("BGColor") = ChgDBItemToString(paramDT.Rows(icoln).Item("BGColor"))
                newRow("Recalculation") = ChgDBItemToShort(paramDT.Rows(icoln).Item("Recalculation"))

                m_dataTable.Rows.Add(newRow)

                ' The address range is only widened here, so whatever m_minAdress and m_maxAdress
                ' hold beforehand becomes part of the range that SndData walks.
                If newRow("Adress") < m_minAdress Then
                    m_minAdress = newRow("Adress")
                End If
                If newRow("Adress") > m_maxAdress Then
                    m_maxAdress = newRow("Adress")
                End If
            Next
            ' The grid gets its own unbound columns, and no DataSource is set in this method.
            ' InpMin, InpMax and InitValue exist only in the grid, while AttrString exists only in
            ' m_dataTable.
            DataGridView1.Font = m_newFont
            With DataGridView1.Columns
                .Add("AbbrName", "AbbrName")
                .Add("Name", "Name")
                .Add("Value", "Value")
                .Add("Unit", "Unit")
                .Add("Range", "Range")
                .Add("Discription", "Discription")

                .Add("PCValue", "PCValue")
                .Add("Block", "Block")
                .Add("Adress", "Adress")
                .Add("FloatPoint", "FloatPoint")

                .Add("Min", "Min")
                .Add("Max", "Max")
                .Add("InpMin", "InpMin")
                .Add("InpMax", "InpMax")
                .Add("MinMax", "MinMax")

                .Add("Formula", "Formula")
                .Add("BGColor", "BGColor")
                .Add("Recalculation", "Recalculation")
                .Add("InitValue", "InitValue")
            End With

            Me.DataGridView1.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            Me.DataGridView1.AutoResizeRows(DataGridViewAutoSizeRowsMode.AllCells)
            With DataGridView1
                ' Hidden columns still hold per-row data. Only the six columns configured below
                ' are shown.
                .Columns("PCValue").Visible = False
                .Columns("Block").Visible = False
                .Columns("Adress").Visible = False
                .Columns("FloatPoint").Visible = False
                .Columns("Min").Visible = False
                .Columns("Max").Visible = False
                .Columns("InpMin").Visible = False
                .Columns("InpMax").Visible = False
                .Columns("MinMax").Visible = False
                .Columns("Formula").Visible = False
                .Columns("BGColor").Visible = False
                .Columns("Recalculation").Visible = False
                .Columns("InitValue").Visible = False
            End With

            ' gridColumnWidth indexes 0–5 follow the same column order as gridC0–gridC5, which are
            ' saved in mainForm_FormClosed.
            With DataGridView1.Columns("AbbrName")
                .Width = CInt(gridColumnWidth(0))
                .HeaderText = GetXMLItem("gridAbbrName", msg)
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                .ReadOnly = True
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.WrapMode = DataGridViewTriState.True
            End With

            With DataGridView1.Columns("Name")
                .Width = CInt(gridColumnWidth(1))
                .HeaderText = GetXMLItem("gridParaName", msg)
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                .ReadOnly = True
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.WrapMode = DataGridViewTriState.True
            End With

            ' Value is the only shown column that is not ReadOnly, so it is the only one the user
            ' can edit.
            With DataGridView1.Columns("Value")
                .Width = CInt(gridColumnWidth(2))
                .HeaderText = GetXMLItem("gridValueName", msg)
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.WrapMode = DataGridViewTriState.True
            End With

            With DataGridView1.Columns("Unit")
                .Width = CInt(gridColumnWidth(3))
                .HeaderText = GetXMLItem("gridUnitName", msg)
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .ReadOnly = True
                .DefaultCellStyle.WrapMode = DataGridViewTriState.False
            End With

            With DataGridView1.Columns("Range")
                .Width = CInt(gridColumnWidth(4))
                .HeaderText = GetXMLItem("gridRangeName", msg)
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .ReadOnly = True
                .DefaultCellStyle.WrapMode = DataGridViewTriState.True
            End With

            With DataGridView1.Columns("Discription")
                .Width = CInt(gridColumnWidth(5))
                .HeaderText = GetXMLItem("gridCommentName", msg)
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                .ReadOnly = True
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.WrapMode = DataGridViewTriState.True
            End With

        Catch ex As Exception
            ' An exception here leaves the columns added so far in place. If AbbrName was never
            ' added, FormClosed skips saving settings.
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try
    End Sub

End Class
