' Reads the controller's firmware version and model/serial text over Modbus into the status bar,
' and colours the parameter grid. The colouring compares each row's current value with a baseline
' captured earlier, and range-checks each row against its limits. The ColorFormula functions each
' test one condition on the PC values of a few named grid items, and BGColorChange lists those
' item names. The SV row gets an extra check against its Sv-L/Sv-H limits. SetGridInitValue must
' run before GridValueCompare so that the InitValue column holds the baseline to compare against.
Imports PXELoader.ModBusComm
Imports PXELoader.Others


Partial Public Class mainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Does two Modbus reads in order and stops at the first failure with False, so later labels
    ''' keep their old text. The first read is 3 words from 30042 with function code 04, giving a
    ''' 6-character version. The second is 9 words from 40001 with function code 03, giving the
    ''' model and serial text. Each 16-bit word yields two characters: the Mod 256 part first, then
    ''' the /256 part.
    ''' </summary>
    Private Function VerSerial() As Boolean
        VerSerial = False
        Dim lRet As Boolean
        Dim sTmp, sTmpData As String
        Try

            lRet = RcvVerSerial(FUNCTION_CODE_04, 1, 30042, 3)

            If (lRet) Then
                With m_sendMBC
                    sTmpData = ChgToChar(.ReadWordData(0) Mod 256)
                    sTmpData = sTmpData & ChgToChar(.ReadWordData(0) / 256)
                    sTmpData = sTmpData & ChgToChar(.ReadWordData(1) Mod 256)
                    sTmpData = sTmpData & ChgToChar(.ReadWordData(1) / 256)
                    sTmpData = sTmpData & ChgToChar(.ReadWordData(2) Mod 256)
                    sTmpData = sTmpData & ChgToChar(.ReadWordData(2) / 256)
                    ' Ordinal string order, not numeric: "E08" sorts before "E09" and fails, while
                    ' "E09" and "E10" pass. On failure the message is shown and the function
                    ' returns False before either label is updated.
                    If (sTmpData.Trim.CompareTo("E09") < 0) Then
                        Call MessageOutPut(GetXMLMessage("SoftVer"), 10)
                        Exit Function
                    End If
                    sTmpData = "Ver:" & sTmpData
                End With
                VerToolStripStatusLabel.Text = sTmpData
            Else
                Exit Function
            End If

            ' Only starts after the version check passed. Word 0 of this block is never read
            ' below.
            lRet = RcvVerSerial(FUNCTION_CODE_03, 1, 40001, 9)

            If (lRet) Then
                With m_sendMBC

                    ' Builds the model text from four characters (words 1–2), a dash, and five
                    ' more (words 3–4 plus the Mod 256 part of word 5).
                    sTmpData = ChgToChar(.ReadWordData(1) Mod 256)
                    sTmpData = sTmpData & ChgToChar(.ReadWordData(1) / 256)
                    sTmpData = sTmpData & ChgToChar(.ReadWordData(2) Mod 256)
                    sTmpData = sTmpData & ChgToChar(.ReadWordData(2) / 256)

                    sTmpData = sTmpData & "-" & ChgToChar(.ReadWordData(3) Mod 256)
                    sTmpData = sTmpData & ChgToChar(.ReadWordData(3) / 256)
                    sTmpData = sTmpData & ChgToChar(.ReadWordData(4) Mod 256)
                    sTmpData = sTmpData & ChgToChar(.ReadWordData(4) / 256)
                    sTmpData = sTmpData & ChgToChar(.ReadWordData(5) Mod 256)
                    sTmp = sTmpData.Trim
                    ' When both character groups trim away, only the dash is left, and the label
                    ' shows the bare "PILC:PXE*" prefix.
                    If (sTmp.Equals("-")) Then
                        sTmpData = "PILC:PXE*"
                    Else
                        sTmpData = "PILC:PXE*" & sTmpData
                    End If
                    PILCToolStripStatusLabel.Text = sTmpData

                    ' Builds the serial number from the /256 part of word 5 and the characters of
                    ' words 6–8, seven characters in all.
                    sTmpData = ChgToChar(.ReadWordData(5) / 256)
                    sTmpData = sTmpData & ChgToChar(.ReadWordData(6) Mod 256)
                    sTmpData = sTmpData & ChgToChar(.ReadWordData(6) / 256)
                    sTmpData = sTmpData & ChgToChar(.ReadWordData(7) Mod 256)
                    sTmpData = sTmpData & ChgToChar(.ReadWordData(7) / 256)
                    sTmpData = sTmpData & ChgToChar(.ReadWordData(8) Mod 256)
                    sTmpData = sTmpData & ChgToChar(.ReadWordData(8) / 256)
                    sTmp = sTmpData.Trim
                    ' An all-blank serial shows just "SerNo:" without the trailing "C".
                    If (sTmp.Equals("")) Then
                        sTmpData = "SerNo:"
                    Else
                        sTmpData = "SerNo:" & sTmpData & "C"
                    End If
                    SerNoToolStripStatusLabel.Text = sTmpData

                End With
            Else
                Exit Function
            End If
            ' Reached only after both reads succeeded and all three labels were written.
            VerSerial = True
        Catch ex As Exception
            Call MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try
    End Function
    ''' <summary>
    ''' Uses the same version read as VerSerial but touches no label and does no "E09" check. The
    ''' untrimmed 6-character text is returned through mVer.
    ''' </summary>
    Private Function Ver(ByRef mVer As String) As Boolean
        Ver = False
        Dim lRet As Boolean
        Dim sTmpData As String
        Try
            ' Cleared first, so on a failed read or an exception the caller gets an empty string
            ' alongside False.
            mVer = ""
            lRet = RcvVerSerial(FUNCTION_CODE_04, 1, 30042, 3)
            If (lRet) Then
                With m_sendMBC
                    sTmpData = ChgToChar(.ReadWordData(0) Mod 256)
                    sTmpData = sTmpData & ChgToChar(.ReadWordData(0) / 256)
                    sTmpData = sTmpData & ChgToChar(.ReadWordData(1) Mod 256)
                    sTmpData = sTmpData & ChgToChar(.ReadWordData(1) / 256)
                    sTmpData = sTmpData & ChgToChar(.ReadWordData(2) Mod 256)
                    sTmpData = sTmpData & ChgToChar(.ReadWordData(2) / 256)
                    mVer = sTmpData
                End With
            Else
                Exit Function
            End If
            Ver = True
        Catch ex As Exception
            Call MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try
    End Function
    ''' <summary>
    ''' False if either lookup fails or if A1oP or A2oP ends in the digit 1. For example, 21 gives
    ''' 21 Mod 10 = 1, so the result is False. A value of -1 gives -1 Mod 10 = -1, so it does not
    ''' match.
    ''' </summary>
    Private Function ColorFormula1() As Boolean
        ColorFormula1 = False
        Dim lA1oP As Long = 0
        Dim lA2oP As Long = 0
        If GetGridPCValueByAbbrName("A1oP", lA1oP) = False Then Exit Function
        If GetGridPCValueByAbbrName("A2oP", lA2oP) = False Then Exit Function
        If lA1oP Mod 10 = 1 Or lA2oP Mod 10 = 1 Then Exit Function
        ColorFormula1 = True
    End Function
    ''' <summary>
    ''' True only when the CTrL lookup succeeds and its value is exactly 0.
    ''' </summary>
    Private Function ColorFormula2() As Boolean
        ColorFormula2 = False
        Dim lCTrL As Long = 0
        If GetGridPCValueByAbbrName("CTrL", lCTrL) = False Then Exit Function
        If lCTrL = 0 Then
            ColorFormula2 = True
        End If
    End Function
    Private Function ColorFormula3() As Boolean
        ColorFormula3 = False
        Dim lALM1 As Long = 0
        Dim rEv As Long = 0
        If Me.GetGridPCValueByAbbrName("ALM1", lALM1) = False Then Exit Function
        If Me.GetGridPCValueByAbbrName("rEv", rEv) = False Then Exit Function
        ' When rEv is 2, this guard never fires, so the result is True. Otherwise ALM1 values 1–11
        ' or 16–31 give False; 12–15, 0 and values above 31 give True. And binds tighter than Or,
        ' so the two ranges stay separate.
        If rEv <> 2 And (lALM1 >= 1 And lALM1 <= 11 Or lALM1 >= 16 And lALM1 <= 31) Then Exit Function
        ColorFormula3 = True
    End Function
    Private Function ColorFormula4() As Boolean
        ColorFormula4 = False
        Dim lALM1 As Long = 0
        Dim rEv As Long = 0
        If Me.GetGridPCValueByAbbrName("ALM1", lALM1) = False Then Exit Function
        If Me.GetGridPCValueByAbbrName("rEv", rEv) = False Then Exit Function
        ' Narrower than ColorFormula3: only ALM1 in 16–31 with rEv not 2 gives False. So ALM1 = 5
        ' gives True here but False in ColorFormula3.
        If rEv <> 2 And lALM1 >= 16 And lALM1 <= 31 Then Exit Function
        ColorFormula4 = True
    End Function
    Private Function ColorFormula5() As Boolean
        ColorFormula5 = False
        Dim lALM2 As Long = 0
        If Me.GetGridPCValueByAbbrName("ALM2", lALM2) = False Then Exit Function
        ' Same ranges as ColorFormula3 but on ALM2, and with no rEv exemption. ALM2 = 12 gives
        ' True, and ALM2 = 20 gives False.
        If lALM2 >= 1 And lALM2 <= 11 Or lALM2 >= 16 And lALM2 <= 31 Then Exit Function
        ColorFormula5 = True
    End Function
    Private Function ColorFormula6() As Boolean
        ColorFormula6 = False
        Dim lALM2 As Long = 0
        If Me.GetGridPCValueByAbbrName("ALM2", lALM2) = False Then Exit Function
        ' ALM2 from 16 to 31 gives False; any other value read successfully gives True.
        If lALM2 >= 16 And lALM2 <= 31 Then Exit Function
        ColorFormula6 = True
    End Function
    Private Function ColorFormula7() As Boolean
        ColorFormula7 = False
        Dim dSPC As Long = 0
        Dim CTrL As Long = 0
        If Me.GetGridPCValueByAbbrName("dSPC", dSPC) = False Then Exit Function
        If Me.GetGridPCValueByAbbrName("CTrL", CTrL) = False Then Exit Function
        ' False only for the pair dSPC = 1 with CTrL = 0. For example, dSPC = 1 with CTrL = 2
        ' gives True.
        If dSPC = 1 And CTrL = 0 Then Exit Function
        ColorFormula7 = True
    End Function
    Private Function ColorFormula8() As Boolean
        ColorFormula8 = False
        Dim dSPC As Long = 0
        If Me.GetGridPCValueByAbbrName("dSPC", dSPC) = False Then Exit Function
        ' True for any successfully read dSPC other than 1, including 0 and negative values.
        If dSPC <> 1 Then
            ColorFormula8 = True
        End If
    End Function
    Private Function ColorFormula9() As Boolean
        ColorFormula9 = False
        Dim dSPC As Long = 0
        Dim CTrL As Long = 0
        ' Either lookup failing returns False before the condition is evaluated.
        If Me.GetGridPCValueByAbbrName("dSPC", dSPC) = False Then Exit Function
        If Me.GetGridPCValueByAbbrName("CTrL", CTrL) = False Then Exit Function
        If (dSPC = 1 And (CTrL = 1 Or CTrL)) Then Exit Function
        ColorFormula9 = True
    End Function
    Private Function ColorFormulaA() As Boolean
        ColorFormulaA = False
        Dim lALM1 As Long = 0
        Dim lALM2 As Long = 0
        ' False when either ALM1 or ALM2 equals 12.
        If GetGridPCValueByAbbrName("ALM1", lALM1) = False Then Exit Function
        If GetGridPCValueByAbbrName("ALM2", lALM2) = False Then Exit Function
        If lALM1 = 12 Or lALM2 = 12 Then Exit Function
        ColorFormulaA = True
    End Function
    Private Function ColorFormulaB() As Boolean
        ColorFormulaB = False
        Dim CTrL As Long = 0
        If Me.GetGridPCValueByAbbrName("CTrL", CTrL) = False Then Exit Function
        ' The complement of ColorFormula2 when the lookup succeeds: any nonzero CTrL gives True.
        If CTrL <> 0 Then
            ColorFormulaB = True
        End If
    End Function
    Private Function ColorFormulaC() As Boolean
        ColorFormulaC = False
        Dim CTrL As Long = 0
        Dim rEv As Long = 0
        If Me.GetGridPCValueByAbbrName("CTrL", CTrL) = False Then Exit Function
        If Me.GetGridPCValueByAbbrName("rEv", rEv) = False Then Exit Function
        ' False only when rEv is 2 and CTrL is nonzero. For example, rEv = 2 with CTrL = 0 gives
        ' True.
        If rEv = 2 And CTrL <> 0 Then Exit Function
        ColorFormulaC = True
    End Function
    Private Function ColorFormulaD() As Boolean
        ColorFormulaD = False
        Dim rEv As Long = 0
        ' ColorFormulaD and ColorFormulaF are opposite on rEv = 2, and both return False when the
        ' lookup fails.
        If Me.GetGridPCValueByAbbrName("rEv", rEv) = False Then Exit Function
        If rEv <> 2 Then
            ColorFormulaD = True
        End If
    End Function
    Private Function ColorFormulaE() As Boolean
        ColorFormulaE = False
        Dim CTrl As Long = 0
        If Me.GetGridPCValueByAbbrName("CTrL", CTrl) = False Then Exit Function
        ' Any CTrL except 3 gives True.
        If CTrl <> 3 Then
            ColorFormulaE = True
        End If
    End Function
    Private Function ColorFormulaF() As Boolean
        ColorFormulaF = False

        Dim rEv As Long = 0
        If Me.GetGridPCValueByAbbrName("rEv", rEv) = False Then Exit Function
        If rEv = 2 Then
            ColorFormulaF = True
        End If
    End Function
    Private Function ColorFormulaG() As Boolean
        ColorFormulaG = False
        Dim dSPC As Long = 0
        Dim rEv As Long = 0
        If Me.GetGridPCValueByAbbrName("dSPC", dSPC) = False Then Exit Function
        If Me.GetGridPCValueByAbbrName("rEv", rEv) = False Then Exit Function
        ' False only for dSPC = 1 with rEv not 2. With rEv = 2, any dSPC gives True.
        If dSPC = 1 And rEv <> 2 Then Exit Function
        ColorFormulaG = True
    End Function
    ''' <summary>
    ''' True when mItem exactly matches, case-sensitively, one of the seven abbreviations the
    ''' ColorFormula functions read. Any other name, or an empty string, gives False.
    ''' </summary>
    Private Function BGColorChange(ByVal mItem As String) As Boolean

        Dim abbrItems() As String = {"A1oP", "A2oP", "CTrL", "ALM1", "ALM2", "dSPC", "rEv"}
        BGColorChange = False
        For x As Integer = 0 To abbrItems.Length - 1
            If abbrItems(x).Equals(mItem) Then BGColorChange = True : Exit For
        Next x
    End Function

    ''' <summary>
    ''' Captures every row's current Value into InitValue, as the baseline GridValueCompare uses to
    ''' decide whether a row has changed.
    ''' </summary>
    Private Sub SetGridInitValue()
        Dim i As Integer
        Try
            For i = 0 To DataGridView1.RowCount - 1
                With DataGridView1.Rows(i).Cells
                    .Item("InitValue").Value = .Item("Value").Value
                End With
            Next i

            ' Lets pending window messages run so the grid repaints before control returns.
            My.Application.DoEvents()
        Catch ex As Exception
            Call MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try
    End Sub
    ''' <summary>
    ''' Sets each row's Value text colour. m_CharColor(1) marks a value equal to its baseline.
    ''' m_CharColor(2) marks a changed value within limits. m_CharColor(3) marks a changed value
    ''' outside limits. Grid row i is matched to m_dataTable row i, so both must hold the same rows
    ''' in the same order.
    ''' </summary>
    Private Sub GridValueCompare()
        Dim i As Integer
        Dim lPcValue As Long
        Dim dDBValue As Double
        Dim sSV As String
        Dim mRow As Integer
        Try

            For i = 0 To DataGridView1.RowCount - 1
                With DataGridView1.Rows(i).Cells
                    'コメント項目には背景色をつけない
                    If (m_dataTable.Rows(i).Item("AttrString").Equals("")) Then
                        If (.Item("Value").Value.Equals(.Item("InitValue").Value)) Then
                            .Item("Value").Style.ForeColor = m_CharColor(1)
                        Else
                            ' The limits are kept in the shared m_tParameter, so each changed row
                            ' overwrites the previous row's values there.
                            m_tParameter.Max = CType(.Item("Max").Value, Long)
                            m_tParameter.Min = CType(.Item("Min").Value, Long)
                            m_tParameter.InpMax = CType(.Item("InpMax").Value, Double)
                            m_tParameter.InpMin = CType(.Item("InpMin").Value, Double)

                            dDBValue = CType(.Item("Value").Value, Double)

                            lPcValue = CType(Me.DataGridView1.Rows(i).Cells("PCValue").Value, Long)

                            'Rangeオーバーの場合の色の選択
                            If (dDBValue > m_tParameter.InpMax Or dDBValue < m_tParameter.InpMin Or lPcValue > m_tParameter.Max Or lPcValue < m_tParameter.Min) Then
                                .Item("Value").Style.ForeColor = m_CharColor(3)
                            Else
                                .Item("Value").Style.ForeColor = m_CharColor(2)
                            End If
                        End If
                    Else
                        ' Rows with a non-empty AttrString skip the range check, so a changed
                        ' value there can only get m_CharColor(2).
                        If (.Item("Value").Value.Equals(.Item("InitValue").Value)) Then
                            .Item("Value").Style.ForeColor = m_CharColor(1)
                        Else
                            .Item("Value").Style.ForeColor = m_CharColor(2)
                        End If
                    End If

                End With
            Next i
            ' Runs after the loop, so an SV outside its limits turns m_CharColor(3) even if the
            ' loop gave that row colour 1 or 2.
            sSV = ""
            GetGridValueByAbbrName("(SV)", sSV)
            If CompareSVByMinMax(sSV) Then    'Check SV value by Min and Max value
                ' m_AbbrNameHashtable maps an abbreviation to its grid row index.
                mRow = CType(m_AbbrNameHashtable.Item("(SV)"), Integer)
                With DataGridView1.Rows(mRow).Cells
                    .Item("Value").Style.ForeColor = m_CharColor(3)
                End With
            End If

            My.Application.DoEvents()
        Catch ex As Exception
            Call MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try
    End Sub
    '/////////////////////////////////////////////////////////////////////////
    'Function		:	IsTheSameCellValue
    '
    'Description	:	Checks if Description(C) is the same or not.
    '
    'Returns		:	0:self
    '                   1:HIDDEN_BORDER_TOP
    '                   2:HIDDEN_BORDER_BOTTOM
    '                   3.different value between top and bottom
    '
    'Parameters		:	dgv - Reference of DataGridView
    '                   row - current focused row
    '
    'Notes          :   Copy from sample code MSDN
    '/////////////////////////////////////////////////////////////////////////
    Public Function IsTheSameCellValue(ByVal dgv As DataGridView, ByVal row As Integer) As Integer
        ' Checked first so the last row never reads row + 1, which would be past the end of the
        ' table.
        If row = (dgv.RowCount - 1) Then Return 3

        ' An empty description returns 2, which hides this cell's top border. A non-empty
        ' description followed by an empty one returns 1, which hides the bottom border. Together
        ' these make a labelled row appear merged with the empty rows below it.
        If m_dataTable.Rows(row)("Discription").Equals("") Then
            Return 2
        ElseIf m_dataTable.Rows(row + 1)("Discription").Equals("") Then
            Return 1
        Else
            Return 3
        End If
    End Function

    '/////////////////////////////////////////////////////////////////////////
    'Function		:	dgv_CellPainting
    '
    'Description	:	Event handler for drawing Description(C) and Unit cell
    '                   when processing. Must be hooked with event DataGridView1.CellPainting.
    '
    'Returns		:	-
    '
    'Parameters		:	sender - Reference of sender
    '                   e      - Reference of DataGridViewCellPaintingEventArgs
    '
    'Notes			: http://msdn.microsoft.com/library/ja-jp/cc482316.aspx
    '/////////////////////////////////////////////////////////////////////////
    Public Sub dgv_CellPainting(ByVal sender As Object, _
        ByVal e As DataGridViewCellPaintingEventArgs) _
        Handles DataGridView1.CellPainting

        ' Only column index 5 is restyled. The header row (index -1) and the last row keep the
        ' default borders.
        Dim dgv As DataGridView = CType(sender, DataGridView)

        '// criteria
        If e.RowIndex < 0 Or e.ColumnIndex <> 5 Or _
            e.RowIndex = dgv.RowCount - 1 Then
            Return
        End If

        ' Result 3 leaves both borders as drawn, so that row stays a separate cell.
        Select Case IsTheSameCellValue(dgv, e.RowIndex)
            Case 1
                ' merge with next
                e.AdvancedBorderStyle.Bottom = _
                    DataGridViewAdvancedCellBorderStyle.None
            Case 2
                ' merge with previous
                e.AdvancedBorderStyle.Top = _
                    DataGridViewAdvancedCellBorderStyle.None
        End Select
    End Sub

    'Check SV value by Min and Max value
    Private Function CompareSVByMinMax(ByVal mSv As String) As Boolean
        ' True when the SV number is below Sv-L or above Sv-H, for example SV "150" with Sv-L "0"
        ' and Sv-H "100". A value equal to either limit gives False. An exception shows the error
        ' and returns False.
        CompareSVByMinMax = False
        Try
            Dim sMin As String = ""
            Dim sMax As String = ""
            GetGridValueByAbbrName("Sv-L", sMin)
            GetGridValueByAbbrName("Sv-H", sMax)

            If StringToDouble(mSv) < StringToDouble(sMin) Then CompareSVByMinMax = True
            If StringToDouble(mSv) > StringToDouble(sMax) Then CompareSVByMinMax = True
        Catch ex As Exception
            Call MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try

    End Function
    'Check SV value by Min and Max value
    Private Sub CheckSVByMinMax()
        ' Same SV check and colouring as the last step of GridValueCompare, without re-colouring
        ' the other rows.
        Dim sSV As String = ""
        GetGridValueByAbbrName("(SV)", sSV)
        If CompareSVByMinMax(sSV) Then
            Dim mRow As Integer
            mRow = CType(m_AbbrNameHashtable.Item("(SV)"), Integer)
            With DataGridView1.Rows(mRow).Cells
                .Item("Value").Style.ForeColor = m_CharColor(3)
            End With
        End If

    End Sub
End Class
