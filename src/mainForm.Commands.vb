' Covers the main form's file, report, serial transfer and option commands. Grid data is loaded
' from or saved to a .pxe file, written as a tab-aligned text report, or exchanged with the
' controller over SerialPort1. The grid and the controller are linked by register address through
' m_AdressHashtable, and m_sendMBC holds the request and response buffers. After a file load or a
' controller read, the same steps run in a fixed order: SetAlarmPvTPvU, Recalculation, ReBGColor,
' SetGridInitValue and GridValueCompare. Every handler sends its errors to MessageOutPut.
#Region " Imports "

Imports System.IO
Imports System.IO.File
Imports System.IO.Ports
Imports System.Text
Imports System.Exception
Imports System.Windows.Forms

#End Region

Partial Public Class mainForm
    Inherits Form

#Region "  Report  "

    '-------------------------------------------------------------------
    '   Save Report
    '-------------------------------------------------------------------
    Private Sub SaveReport(ByVal fName As String, ByVal dGrid As DataGridView)
        Dim str As String = ""
        Dim i As Integer
        Dim sref1 As String = ""
        Dim cref1 As String = ""
        Dim mStream As StreamWriter

        ' The stream is opened before the Try, so an error here (bad path, unknown encoding) goes
        ' straight to the caller without the Catch below. The same encoding is used in AddVbTab,
        ' which keeps the byte-based padding consistent with the bytes written.
        mStream = New StreamWriter(fName, False, System.Text.Encoding.GetEncoding(Others.EncodingCode))
        Try
            ' The report header is the current time, then the text of the two status labels, each
            ' on its own line.
            str = Format(Now, "yyyy/MM/d HH:mm:ss") & ControlChars.CrLf
            mStream.Write(str)

            str = PILCToolStripStatusLabel.Text & ControlChars.CrLf
            mStream.Write(str)

            str = SerNoToolStripStatusLabel.Text & ControlChars.CrLf
            mStream.Write(str)

            str = ""
            ' Each of the first four columns is written as "header," plus tabs, using the width
            ' for that column from Others.txtColumnWidth(0..3). Range comes last and is not
            ' padded.
            With dGrid
                cref1 = .Columns("AbbrName").HeaderText & ","
                str &= cref1 & AddVbTab(CInt(Others.txtColumnWidth(0)), cref1)
                cref1 = .Columns("Name").HeaderText & ","
                str &= cref1 & AddVbTab(CInt(Others.txtColumnWidth(1)), cref1)
                cref1 = .Columns("Value").HeaderText & ","
                str &= cref1 & AddVbTab(CInt(Others.txtColumnWidth(2)), cref1)
                cref1 = .Columns("Unit").HeaderText & ","
                str &= cref1 & AddVbTab(CInt(Others.txtColumnWidth(3)), cref1)
                str &= .Columns("Range").HeaderText
            End With
            mStream.Write(str)
            mStream.Write(ControlChars.CrLf)
            For i = 0 To dGrid.Rows.Count - 1
                str = ""
                sref1 = dGrid.Rows(i).Cells("AbbrName").Value.ToString & ","
                str &= sref1 & AddVbTab(CInt(Others.txtColumnWidth(0)), sref1)
                sref1 = dGrid.Rows(i).Cells("Name").Value.ToString & ","
                str &= sref1 & AddVbTab(CInt(Others.txtColumnWidth(1)), sref1)
                ' For a combo cell the shown text is not read. Instead the numeric PCValue is used
                ' as an index into the combo's Items, so the report shows the item at that index.
                If TypeOf (dGrid.Rows(i).Cells("Value")) Is DataGridViewComboBoxCell Then
                    Dim c As DataGridViewComboBoxCell
                    c = CType(dGrid.Rows(i).Cells("Value"), DataGridViewComboBoxCell)
                    sref1 = CStr(c.Items(CInt(dGrid.Rows(i).Cells("PCValue").Value)) + ",")
                Else
                    sref1 = dGrid.Rows(i).Cells("Value").Value.ToString & ","
                End If
                str &= sref1 & AddVbTab(CInt(Others.txtColumnWidth(2)), sref1)
                sref1 = dGrid.Rows(i).Cells("Unit").Value.ToString & ","
                str &= sref1 & AddVbTab(CInt(Others.txtColumnWidth(3)), sref1)
                str &= dGrid.Rows(i).Cells("Range").Value.ToString
                mStream.Write(str)
                mStream.Write(ControlChars.CrLf)
            Next
            ' The stream is closed on the success path and again in the Catch, so the file is
            ' released either way.
            mStream.Close()

        Catch ex As Exception
            mStream.Close()
            ' Rethrown, so that SaveCSVAndText shows the error and reports no success.
            Throw
        End Try

    End Sub

    '-------------------------------------------------------------------
    '   Add Veb Tab
    '-------------------------------------------------------------------
    Private Function AddVbTab(ByVal m As Integer, ByVal mstr As String) As String
        ' Pads a field with enough tab characters to reach column m, assuming tab stops eight
        ' columns apart. Returns an empty string when the text already reaches or passes m.
        Dim n As Integer
        Dim myEncoding As System.Text.Encoding
        Dim i As Integer
        Dim s As String = ""
        ' byte length
        myEncoding = System.Text.Encoding.GetEncoding(Others.EncodingCode)
        ' n is the byte length and i is the character length. (n - i) is the number of extra bytes
        ' from multi-byte characters, and halving it treats each such character as two columns
        ' wide.
        n = myEncoding.GetByteCount(mstr)
        ' char length
        i = mstr.Length

        ' Worked example: m = 24 and mstr = "Temp," with single-byte characters gives n = i = 5,
        ' so (24 - 5 - 0) / 8 = 2.375, and Ceiling gives 3 tabs. If three characters take six
        ' bytes, (n - i) / 2 = 1.5 extra columns are subtracted. A result of zero or less skips
        ' the loop.
        n = CInt(Math.Ceiling((m - i - (n - i) / 2) / 8))
        For i = 1 To n
            s &= ControlChars.Tab
        Next
        AddVbTab = s
    End Function

#End Region

#Region "  CSV ToolItem Click Event"

    ''' <summary>
    ''' Loads a .pxe file into DataGridView1 after the user confirms, then runs the same
    ''' recalculation steps used after a controller read.
    ''' </summary>
    Private Sub CSVLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LoadToolStripMenuItem.Click, CSVLoad.Click
        ' ex is declared here and reused by both Catch clauses below.
        Dim ex As Exception

        Try
            If MessageBox.Show(Others.GetXMLMessage("LoadConfirmMessage"), Text, MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
                Exit Sub
            End If
            With openCSVFiledlg
                .CheckFileExists = True
                .CheckPathExists = True
                .DefaultExt = "pxe"
                .DereferenceLinks = True
                .Filter = "PXE files (*.pxe)|*.pxe|All files|*.*"
                .Multiselect = False
                .RestoreDirectory = True
                .ShowHelp = True
                .ShowReadOnly = False
                .ReadOnlyChecked = False
                .Title = "Select a file to open"
                .ValidateNames = True
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Try
                        ' When CSVToDataGrid returns False, the handler stops without
                        ' recalculating, and m_CSVFileName keeps its previous value.
                        If CSVToDataGrid(.FileName, DataGridView1) = False Then
                            Exit Sub
                        End If

                        SetAlarmPvTPvU()

                        Recalculation(0)

                        ReBGColor()

                        SetGridInitValue()

                        GridValueCompare()

                        ' The file name is stored only after every step above succeeds.
                        ' SaveCSVAndText uses it as the default name in the save dialog.
                        m_CSVFileName = .FileName

                        MessageOutPut(Others.GetXMLMessage("loadMessage"), 10)
                    Catch ex
                        MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
                    End Try
                End If
            End With
        Catch ex
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try

    End Sub

    ''' <summary>
    ''' Saves the grid as a .pxe file. The user must confirm, and CheckItem(1) must pass first.
    ''' </summary>
    Private Sub CSVSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click, CSVSave.Click
        Dim ex As Exception
        Try

            If MessageBox.Show(Others.GetXMLMessage("SaveConfirmMessage"), Text, MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
                Exit Sub
            End If

            If Not CheckItem(1) Then
                Exit Sub
            End If

            If SaveCSVAndText(1) Then
                MessageOutPut(Others.GetXMLMessage("saveMessage"), 10)
            End If
        Catch ex
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try

    End Sub

    ''' <summary>
    ''' mFlag = 1 saves the grid through SaveCsv as .pxe. Any other value writes the text report
    ''' through SaveReport. Returns False if the dialog is cancelled or the save throws, in which
    ''' case the error has already been shown. Returns True otherwise.
    ''' </summary>
    Private Function SaveCSVAndText(ByVal mFlag As Integer) As Boolean
        Dim ex As Exception
        Dim b As Boolean = True
        Try
            With saveCSVFiledlg
                .AddExtension = True
                .CheckPathExists = True
                .CreatePrompt = False
                .OverwritePrompt = True
                .ValidateNames = True
                .ShowHelp = True
                If mFlag = 1 Then
                    .DefaultExt = "pxe"
                    .Filter = "PXE files (*.pxe)|*.pxe|All files|*.*"
                    ' The dialog starts from the last loaded or saved file name for the chosen
                    ' kind.
                    .FileName = m_CSVFileName
                Else
                    .DefaultExt = "txt"
                    .Filter = "TXT files (*.txt)|*.txt|All files|*.*"
                    .FileName = m_ReportFileName
                End If
                ' FilterIndex 1 selects the first filter, the one for the chosen extension.
                .FilterIndex = 1
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    If mFlag = 1 Then
                        SaveCsv(.FileName, DataGridView1)
                    Else
                        SaveReport(.FileName, DataGridView1)
                    End If
                Else
                    b = False
                End If
            End With
        Catch ex
            ' SaveReport rethrows its errors, and they are reported here.
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
            b = False
        End Try

        Return b
    End Function

#End Region

#Region "  Upload Download  "

    '-----------------------------------
    '   Download Data
    '--------------------------------
    Private Function RcvData() As Boolean
        ' Reads every mapped register from the controller and writes the values into the grid.
        ' Consecutive addresses in m_AdressHashtable are grouped into runs, and each run is
        ' fetched with a single read request. Returns True only after the whole address range is
        ' done. An unopened port or an empty grid returns False at once.
        Dim DataLenFlag As Boolean
        Dim d_adress As UShort
        Dim len As UShort
        Dim j As UShort

        Dim i As UShort

        Dim ex As Exception

        Try
            ' Each Exit Function below leaves the result False, so callers skip the recalculation
            ' steps.
            RcvData = False

            If Not SerialPort1.IsOpen Then
                MessageOutPut(Others.GetXMLMessage("SerialPortConnectMessage"), E_MessageFlag.ErrorMessageStop)
                Exit Function
            End If

            If DataGridView1.RowCount <= 0 Then
                Exit Function
            End If

            len = 0
            i = CUShort(m_minAdress)
            Do While i <= m_maxAdress
                ' A run keeps growing while the address is mapped and len has not passed
                ' RECVSENDWORD_MAX. The run is sent when a gap appears, when len passes that
                ' limit, or at the last address. "And" evaluates both sides.
                If (Not (m_AdressHashtable(i) Is Nothing)) And len <= RECVSENDWORD_MAX Then
                    ' The first mapped address of a new run becomes d_adress, the start address of
                    ' the request.
                    If Not DataLenFlag Then
                        len = 1
                        d_adress = i
                        DataLenFlag = True
                    Else
                        len = CUShort(len + 1)
                    End If

                    ' for last
                    i = CUShort(i + 1)
                    ' If this was not the last address, scanning continues. At the last address, i
                    ' is already past m_maxAdress, so control falls through to send the final run,
                    ' and the loop then ends.
                    If i <= m_maxAdress Then Continue Do
                End If

                ' data transmit
                If len <= 0 Then
                    i = CUShort(i + 1)
                Else
                    ' set transmit data
                    m_sendMBC.Init()
                    m_sendMBC.createFunctionCode03_04(SlaveFuncCode.Func03, 1, d_adress, len)

                    ' The read request is expected to be exactly 8 bytes. Any other length ends
                    ' the read with False and no message.
                    If m_sendMBC.sendBufferByte.Length <> 8 Then Exit Function
                    SerialPort1.Write(m_sendMBC.sendBufferByte, 0, m_sendMBC.sendBufferByte.Length)

                    '  wait
                    SndWait()

                    '  receive
                    If RcvWait() = False Then
                        ReDim m_sendMBC.recvBufferByte(0)
                        m_sendMBC.recvBufferString = ""
                        m_sendMBC.InfoText = Others.GetXMLMessage("errorDataAnswer")
                        MessageOutPut(m_sendMBC.InfoText, E_MessageFlag.ErrorMessageStop)
                        Exit Function
                    End If

                    ' read serial port data
                    If ReadSerialPortData() = False Then
                        m_sendMBC.recvBufferString = BitConverter.ToString(m_sendMBC.recvBufferByte)
                        m_sendMBC.InfoText = Others.GetXMLMessage("errorDataLength")
                        MessageOutPut(m_sendMBC.InfoText, E_MessageFlag.ErrorMessageStop)
                        Exit Function
                    End If

                    ' check the string len 
                    If m_sendMBC.recvFunctionCode03_04() = False Then
                        MessageOutPut(m_sendMBC.InfoText, E_MessageFlag.ErrorMessageStop)
                        Exit Function
                    End If

                    ' set value
                    For j = 0 To CUShort(len - 1)
                        ' Word j of the reply belongs to address d_adress + j. For example, a run
                        ' starting at 100 with len 3 fills addresses 100, 101 and 102. The return
                        ' value of SetGridValueByAdress is not checked.
                        SetGridValueByAdress(CUShort(j + d_adress), m_sendMBC.ReadWordData(j))
                    Next

                    ' The run state is reset so the next mapped address starts a new request.
                    DataLenFlag = False
                    len = 0
                End If
            Loop
            RcvData = True
        Catch ex
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try

    End Function

    ''' <summary>
    ''' Polls the port up to WAITNUM times, sleeping WAITTIME between polls. Each new chunk of bytes
    ''' is appended to m_sendMBC.recvBufferByte. Returns True as soon as recvFunctionEnd reports a
    ''' complete reply, and False on timeout or error.
    ''' </summary>
    Private Function ReadSerialPortData() As Boolean
        Dim n As Integer
        Dim i As Integer
        Dim mTempArray As Byte() = New Byte(0) {}
        Try
            ReadSerialPortData = False

            Dim rvd As Integer
            Dim end_flag As Boolean
            rvd = 0
            For n = 0 To WAITNUM - 1
                If SerialPort1.BytesToRead > 0 Then
                    ' expand the buffer
                    i = SerialPort1.BytesToRead
                    ' rvd counts bytes received so far. The first chunk resizes the buffer to its
                    ' own length and is copied from index 0, so the earlier contents of the buffer
                    ' are replaced.
                    ReDim Preserve m_sendMBC.recvBufferByte(rvd + i - 1)
                    ReDim mTempArray(i - 1)
                    ' copy message
                    SerialPort1.Read(mTempArray, 0, i)
                    mTempArray.CopyTo(m_sendMBC.recvBufferByte, rvd)
                    rvd += i
                End If

                ' information end
                end_flag = m_sendMBC.recvFunctionEnd()
                If end_flag Then
                    ReadSerialPortData = True
                    Exit Function
                Else
                    Others.Sleep(WAITTIME)
                End If
            Next
        Catch ex As Exception
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try

    End Function

    '------------------------------
    '   File Exit
    '-------------------------------
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Dim ex As Exception

        Try
            ' Close raises the form's normal closing events.
            Me.Close()
        Catch ex
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try
    End Sub

#End Region

#Region "  Initial  "

    ''' <summary>
    ''' Sets the form title, menu captions and tooltips, and status labels from the texts that
    ''' Others.GetXMLItem returns by key. It also resets the result text, stamps the current date
    ''' and time, and colours the sample labels.
    ''' </summary>
    Private Sub SetEnvironment()
        Dim mstr As String = ""
        Dim mstrToolTip As String = ""
        Dim ex As Exception

        Try
            Me.Text = Others.GetXMLMessage("FormTitle")
            CommunicationResult.Text = ""
            StatusStripYMD.Text = Format(Now, "yyyy/MM/d")
            StatusStripHS.Text = Format(Now, "HH:mm:ss")

            ' After each GetXMLItem call, the value in mstrToolTip is copied to that item's
            ' ToolTipText. The status labels further down take only the caption.
            mstr = Others.GetXMLItem("FileToolStripMenuItem", mstrToolTip)
            FileToolStripMenuItem.Text = mstr
            FileToolStripMenuItem.ToolTipText = mstrToolTip
            mstr = Others.GetXMLItem("LoadToolStripMenuItem", mstrToolTip)
            LoadToolStripMenuItem.Text = mstr
            LoadToolStripMenuItem.ToolTipText = mstrToolTip
            mstr = Others.GetXMLItem("CSVLoad", mstrToolTip)
            CSVLoad.Text = mstr
            CSVLoad.ToolTipText = mstrToolTip
            mstr = Others.GetXMLItem("SaveToolStripMenuItem", mstrToolTip)
            SaveToolStripMenuItem.Text = mstr
            SaveToolStripMenuItem.ToolTipText = mstrToolTip
            mstr = Others.GetXMLItem("CSVSave", mstrToolTip)
            CSVSave.Text = mstr
            CSVSave.ToolTipText = mstrToolTip
            mstr = Others.GetXMLItem("ExitToolStripMenuItem", mstrToolTip)
            ExitToolStripMenuItem.Text = mstr
            ExitToolStripMenuItem.ToolTipText = mstrToolTip

            mstr = Others.GetXMLItem("OperationToolStripMenuItem", mstrToolTip)
            OperationToolStripMenuItem.Text = mstr
            OperationToolStripMenuItem.ToolTipText = mstrToolTip
            mstr = Others.GetXMLItem("VisibleToolStripMenuItem", mstrToolTip)
            VisibleToolStripMenuItem.Text = mstr
            VisibleToolStripMenuItem.ToolTipText = mstrToolTip
            mstr = Others.GetXMLItem("VisibleToolStripMenuItem1", mstrToolTip)
            VisibleToolStripMenuItem1.Text = mstr
            VisibleToolStripMenuItem1.ToolTipText = mstrToolTip
            mstr = Others.GetXMLItem("VisibleToolStripMenuItem2", mstrToolTip)
            VisibleToolStripMenuItem2.Text = mstr
            VisibleToolStripMenuItem2.ToolTipText = mstrToolTip
            mstr = Others.GetXMLItem("UpLoadToolStripMenuItem", mstrToolTip)
            UpLoadToolStripMenuItem.Text = mstr
            UpLoadToolStripMenuItem.ToolTipText = mstrToolTip
            mstr = Others.GetXMLItem("UpLoad", mstrToolTip)
            UpLoad.Text = mstr
            UpLoad.ToolTipText = mstrToolTip
            mstr = Others.GetXMLItem("DownLoadToolStripMenuItem", mstrToolTip)
            DownLoadToolStripMenuItem.Text = mstr
            DownLoadToolStripMenuItem.ToolTipText = mstrToolTip
            mstr = Others.GetXMLItem("DownLoad", mstrToolTip)
            DownLoad.Text = mstr
            DownLoad.ToolTipText = mstrToolTip
            mstr = Others.GetXMLItem("ReportToolStripMenuItem", mstrToolTip)
            ReportToolStripMenuItem.Text = mstr
            ReportToolStripMenuItem.ToolTipText = mstrToolTip
            mstr = Others.GetXMLItem("Report", mstrToolTip)
            Report.ToolTipText = mstrToolTip
            Report.Text = mstr
            mstr = Others.GetXMLItem("OptionsToolStripMenuItem", mstrToolTip)
            OptionsToolStripMenuItem.Text = mstr
            OptionsToolStripMenuItem.ToolTipText = mstrToolTip

            mstr = Others.GetXMLItem("HelpToolStripMenuItem", mstrToolTip)
            HelpToolStripMenuItem.Text = mstr
            HelpToolStripMenuItem.ToolTipText = mstrToolTip
            mstr = Others.GetXMLItem("HelpToolStripMenuItem1", mstrToolTip)
            HelpToolStripMenuItem1.Text = mstr
            HelpToolStripMenuItem1.ToolTipText = mstrToolTip
            mstr = Others.GetXMLItem("HelpToolStripMenuItem2", mstrToolTip)
            HelpToolStripMenuItem2.Text = mstr
            HelpToolStripMenuItem2.ToolTipText = mstrToolTip
            mstr = Others.GetXMLItem("ReciveToolStripStatusLabel", mstrToolTip)
            ReciveToolStripStatusLabel.Text = mstr
            mstr = Others.GetXMLItem("SendToolStripStatusLabel", mstrToolTip)
            SendToolStripStatusLabel.Text = mstr
            mstr = Others.GetXMLItem("CommuatioPortToolStripLabel", mstrToolTip)
            CommuatioPortToolStripLabel.Text = mstr
            mstr = Others.GetXMLItem("ToolStripStatusBColor1", mstrToolTip)
            ToolStripStatusBColor1.Text = mstr
            mstr = Others.GetXMLItem("ToolStripStatusBColor2", mstrToolTip)
            ToolStripStatusBColor2.Text = mstr
            mstr = Others.GetXMLItem("CharColorToolStripStatusLabel", mstrToolTip)
            CharColorToolStripStatusLabel.Text = mstr
            mstr = Others.GetXMLItem("CharToolStripStatusLabel1", mstrToolTip)
            CharToolStripStatusLabel1.Text = mstr
            mstr = Others.GetXMLItem("CharToolStripStatusLabel2", mstrToolTip)
            CharToolStripStatusLabel2.Text = mstr
            mstr = Others.GetXMLItem("CharToolStripStatusLabel3", mstrToolTip)
            CharToolStripStatusLabel3.Text = mstr
            mstr = Others.GetXMLItem("CharToolStripStatusLabel4", mstrToolTip)
            CharToolStripStatusLabel4.Text = mstr
            mstr = Others.GetXMLItem("BGColorToolStripStatusLabel", mstrToolTip)
            BGColorToolStripStatusLabel.Text = mstr

            ' The two background samples and the four text-colour samples show the first entries
            ' of m_BKColor and m_CharColor.
            ToolStripStatusBColor1.BackColor = m_BKColor(0)
            ToolStripStatusBColor2.BackColor = m_BKColor(1)
            CharToolStripStatusLabel1.ForeColor = m_CharColor(0)
            CharToolStripStatusLabel2.ForeColor = m_CharColor(1)
            CharToolStripStatusLabel3.ForeColor = m_CharColor(2)
            CharToolStripStatusLabel4.ForeColor = m_CharColor(3)

        Catch ex
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try
    End Sub

#End Region

#Region "  Option Click Event"

    Private Sub OptionsToolStripMenuItem_Click(ByVal sender As System.Object, _
                                               ByVal e As System.EventArgs) _
                                               Handles OptionsToolStripMenuItem.Click
        ' The options dialog is modal. Dispose runs after the Try, so the form is released even
        ' when ShowDialog throws.
        Dim userOption As New UserOptionsForm
        Dim ex As Exception
        Try
            userOption.ShowDialog()
        Catch ex
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try
        userOption.Dispose()
    End Sub

#End Region

#Region "  UpLoad DownLoad ToolStripMenuItem Click Event"

    '-------------------------------------------------------------------
    '   DownLoad ToolStripMenuItem
    '-------------------------------------------------------------------
    Private Sub DownLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DownLoadToolStripMenuItem.Click, DownLoad.Click
        ' Sends the grid to the controller. The user must confirm, and CheckItem(1) must pass. The
        ' grid is disabled while the transfer runs, and the port is closed afterwards.
        Dim ex As Exception
        Dim flag As Boolean
        Dim mVerStr As String
        Try
            If MessageBox.Show(Others.GetXMLMessage("DownLoadConfirmMessage"), Text, MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
                Exit Sub
            End If

            If Not CheckItem(1) Then
                Exit Sub
            End If

            SplitContainer1.Enabled = False
            DataGridView1.Enabled = False

            mVerStr = ""

            flag = Connect()

            ' get controllor soft ver
            If flag Then
                ReciveToolStripStatusLabel.Image = My.Resources.StateOn

                ' The controller's version string is read over the link opened by Connect. flag
                ' turns False when either step fails, and each later step is then skipped.
                flag = Ver(mVerStr)

                ReciveToolStripStatusLabel.Image = My.Resources.StateOff
            End If

            If flag Then
                ' String comparison against "E09". For example, "E08" sorts before it, so only the
                ' SoftVer message is shown and nothing is sent. "E09" and later go on to SndData.
                If mVerStr.Trim.CompareTo("E09") < 0 Then
                    MessageOutPut(Others.GetXMLMessage("SoftVer"), 10)
                Else

                    SendToolStripStatusLabel.Image = My.Resources.StateOn

                    flag = SndData()

                    ' The send indicator image is switched off whether or not SndData succeeded.
                    SendToolStripStatusLabel.Image = My.Resources.StateOff

                    If flag = True Then
                        MessageOutPut(Others.GetXMLMessage("uploadMessage"), 10)
                    End If
                End If
            End If

            ' The port is closed on every path that reaches here, including a failed connect or
            ' version check.
            If SerialPort1.IsOpen = True Then
                SerialPort1.Close()
            End If

            SplitContainer1.Enabled = True
            DataGridView1.Enabled = True
        Catch ex
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try

    End Sub

    '-------------------------------------------------------------------
    '   UpLoad ToolStripMenuItem
    '-------------------------------------------------------------------
    Private Sub UpLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpLoadToolStripMenuItem.Click, UpLoad.Click
        ' Reads all values from the controller into the grid. When m_LoadEventFlag is set, both
        ' the confirmation and the success message are skipped.
        Dim ex As Exception
        Dim flag As Boolean
        Try
            If Not m_LoadEventFlag Then
                If MessageBox.Show(Others.GetXMLMessage("UpLoadConfirmMessage"), Text, MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
                    Exit Sub
                End If
            End If

            SplitContainer1.Enabled = False
            DataGridView1.Enabled = False

            flag = Connect()

            If flag Then
                ReciveToolStripStatusLabel.Image = My.Resources.StateOn

                ' verdion control
                flag = VerSerial()

                ReciveToolStripStatusLabel.Image = My.Resources.StateOff
            End If

            If flag Then
                ReciveToolStripStatusLabel.Image = My.Resources.StateOn

                ' Down Load
                flag = RcvData()

                ReciveToolStripStatusLabel.Image = My.Resources.StateOff

                If Not flag Then
                    ' nothing to do
                Else
                    ' These steps match the post-load order in CSVLoad_Click and run only when
                    ' RcvData returns True.
                    SetAlarmPvTPvU()

                    Recalculation(0)

                    ReBGColor()

                    SetGridInitValue()

                    ' value compare
                    GridValueCompare()

                    If Not m_LoadEventFlag Then
                        MessageOutPut(Others.GetXMLMessage("downloadMessage"), 10)
                    End If
                End If
            End If

            If SerialPort1.IsOpen = True Then
                SerialPort1.Close()
            End If

            SplitContainer1.Enabled = True
            DataGridView1.Enabled = True
        Catch ex
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try

    End Sub

    ''' <summary>
    ''' For an address mapped to a grid row, returns that row's PCValue converted by
    ''' ChangeValueToMachine. For any other address, returns the word stored at that address in
    ''' m_sendMBC through ReadWordData, and still reports True. A PCValue outside the Short range
    ''' makes CShort throw, which the Catch turns into False.
    ''' </summary>
    Private Function GetGridValueByAdress(ByVal mAdress As UShort, ByRef mValue As Integer) As Boolean
        Dim index As UShort
        Dim ex As Exception

        Try
            GetGridValueByAdress = True
            mValue = 0

            If (Not (m_AdressHashtable(mAdress) Is Nothing)) Then
                index = CUShort(m_AdressHashtable(mAdress))
                If index > DataGridView1.RowCount Then
                    GetGridValueByAdress = False
                    Exit Function
                End If
                ' has comboData
                mValue = CInt(DataGridView1.Rows(index).Cells("PCValue").Value)
                mValue = ChangeValueToMachine(CShort(mValue))
            Else
                mValue = CInt(m_sendMBC.ReadWordData(mAdress))

            End If
        Catch ex
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
            GetGridValueByAdress = False
        End Try
    End Function

    ''' <summary>
    ''' Stores a controller value for a mapped address. PCValue receives the converted value. For a
    ''' combo cell, the raw value picks the displayed item, and values at or beyond the item count
    ''' leave the displayed value unchanged. An unmapped address returns False. A negative value
    ''' fails in CUShort and is reported through the Catch.
    ''' </summary>
    Private Function SetGridValueByAdress(ByVal mAdress As UShort, ByVal mValue As Integer) As Boolean
        Dim index As UShort
        Dim combo As DataGridViewComboBoxCell
        Dim ex As Exception

        Try
            SetGridValueByAdress = True
            If (Not (m_AdressHashtable(mAdress) Is Nothing)) Then
                index = CUShort(m_AdressHashtable(mAdress))
                If index > DataGridView1.RowCount Then
                    SetGridValueByAdress = False
                    Exit Function
                End If

                With DataGridView1
                    .Rows(index).Cells("PCValue").Value = ChangeValueToPC(CUShort(mValue))
                    If TypeOf (.Rows(index).Cells("Value")) Is DataGridViewComboBoxCell Then
                        combo = CType(.Rows(index).Cells("Value"), DataGridViewComboBoxCell)
                        If mValue < combo.Items.Count Then
                            .Rows(index).Cells("Value").Value = combo.Items(mValue)
                        End If
                    End If
                End With
            Else
                SetGridValueByAdress = False
            End If
        Catch ex
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
            SetGridValueByAdress = False
        End Try
    End Function

    ''' <summary>
    ''' Looks up a row by its abbreviation in m_AbbrNameHashtable and returns the displayed Value as
    ''' text. An unknown abbreviation returns False with an empty string.
    ''' </summary>
    Private Function GetGridValueByAbbrName(ByVal mAbbr As String, ByRef mValue As String) As Boolean
        Dim index As Integer
        Dim ex As Exception

        ' The result and output value are set before the Try, so every exit path has defined
        ' values.
        GetGridValueByAbbrName = True
        mValue = ""

        Try
            If (Not (IsNothing(m_AbbrNameHashtable(mAbbr)))) Then
                index = CInt(m_AbbrNameHashtable(mAbbr))
                If index > DataGridView1.RowCount Then
                    GetGridValueByAbbrName = False
                    Exit Function
                End If
                mValue = CStr(DataGridView1.Rows(index).Cells("Value").Value)

            Else
                GetGridValueByAbbrName = False
            End If
        Catch ex
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
            GetGridValueByAbbrName = False
        End Try
    End Function
    ''' <summary>
    ''' Same lookup as GetGridValueByAbbrName, but returns the numeric PCValue as a Long, with 0
    ''' when the lookup fails.
    ''' </summary>
    Private Function GetGridPCValueByAbbrName(ByVal mAbbr As String, ByRef mValue As Long) As Boolean
        Dim index As Integer
        Dim ex As Exception

        GetGridPCValueByAbbrName = True
        mValue = 0
        Try
            If (Not (IsNothing(m_AbbrNameHashtable(mAbbr)))) Then
                index = CInt(m_AbbrNameHashtable(mAbbr))
                If index > DataGridView1.RowCount Then
                    GetGridPCValueByAbbrName = False
                    Exit Function
                End If
                mValue = CLng(DataGridView1.Rows(index).Cells("PCValue").Value)

            Else
                GetGridPCValueByAbbrName = False
            End If
        Catch ex
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
            GetGridPCValueByAbbrName = False
        End Try
    End Function

#End Region

#Region "  Report Click Event"

    ''' <summary>
    ''' Writes the grid as a text report after the user confirms. SaveCSVAndText(0) selects the .txt
    ''' dialog and SaveReport.
    ''' </summary>
    Private Sub Report_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportToolStripMenuItem.Click, Report.Click
        Dim ex As Exception
        Try
            If MessageBox.Show(Others.GetXMLMessage("ReportConfirmMessage"), Text, MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
                Exit Sub
            End If
            If SaveCSVAndText(0) Then
                MessageOutPut(Others.GetXMLMessage("reportMessage"), 10)
            End If

        Catch ex
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try
    End Sub

#End Region

#Region " Message Output "

    ''' <summary>
    ''' MessageLogFile (1) logs only. ErrorMessageLogFile (2) logs and shows an error box.
    ''' ErrorMessageStop (3) logs, sets the status text and shows an error box. Any other value (10
    ''' is used for success) sets the status text and shows an information box without logging.
    ''' </summary>
    Private Sub MessageOutPut(ByVal msg As String, ByVal mFlag As Integer)
        Select Case mFlag
            Case E_MessageFlag.MessageLogFile
                Others.LogWrite(msg)
            Case E_MessageFlag.ErrorMessageLogFile
                Others.LogWrite(msg)
                MsgBox(msg, MsgBoxStyle.Critical, Text)
            Case E_MessageFlag.ErrorMessageStop
                Others.LogWrite(msg)
                CommunicationResult.Text = msg
                MsgBox(msg, MsgBoxStyle.Critical, Text)
            Case Else
                CommunicationResult.Text = msg
                MsgBox(msg, MsgBoxStyle.Information, Text)
        End Select
    End Sub

#End Region

End Class
