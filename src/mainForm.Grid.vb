' Fills and maintains the form's parameter grid from the buffered m_dataTable, one grid row per
' table row in the same order, so table and grid row indexes are used interchangeably.
' InitGridData builds the rows, turning rows with a comma-separated AttrString into drop-down
' cells and indexing rows by AbbrName and address, then recolors and recalculates. Each grid row
' keeps a raw PCValue beside the displayed Value; CellValidating converts an edit through the
' shared m_tParameter into a new PCValue, rejects it when out of limits, and may trigger
' Recalculation, which rebuilds every text row's Value, allowed range and text color. ReBGColor
' and GetBGColor derive backgrounds from each row's BGColor code, while CSVToDataGrid and SaveCsv
' read and write AbbrName,PCValue files behind a four-line header.
Partial Public Class mainForm
    Inherits System.Windows.Forms.Form

#Region "メンバ変数定義"
#End Region

#Region "グリッドデータ初期化"
    ''' <summary>
    ''' Rebuilds the grid from m_dataTable, which must already be loaded; any exception stops the
    ''' loop, leaves only the rows copied so far and is reported through MessageOutPut.
    ''' </summary>
    Private Sub InitGridData()
        Dim mRow As Integer
        Dim mComboBoxCell As DataGridViewComboBoxCell
        Dim mAttrString As String
        Dim mAttrStringArray() As String
        Dim i As UShort

        Try
            ' Only the grid rows are cleared, not m_AbbrNameHashtable or m_AdressHashtable, so
            ' both must be empty before this runs or the first repeated key makes Add throw.
            DataGridView1.Rows.Clear()
            'バッファにもたせたデータをグリッドに表示する
            For mRow = 0 To (m_dataTable.Rows.Count - 1)
                ' Growing RowCount by one per pass keeps grid row mRow aligned with table row
                ' mRow, which CellValidating and SelectGridData rely on when they index
                ' m_dataTable with a grid row index.
                DataGridView1.RowCount += 1
                '行の高さを直に合わせる
                DataGridView1.Rows(mRow).MinimumHeight = GRIDROWHEIGHT
                With DataGridView1.Rows(mRow).Cells
                    .Item("AbbrName").ValueType = Type.GetType("System.String")
                    .Item("AbbrName").Value = m_dataTable.Rows(mRow).Item("AbbrName")
                    .Item("Name").ValueType = Type.GetType("System.String")
                    .Item("Name").Value = m_dataTable.Rows(mRow).Item("Name")
                    'Cellの中の属性がComboBoxの場合
                    If Not m_dataTable.Rows(mRow).Item("AttrString").ToString.Equals("") Then
                        ' Each drop-down row gets its own new combo cell in the Value column; rows
                        ' with an empty AttrString keep the column's default text cell.
                        mComboBoxCell = New DataGridViewComboBoxCell
                        'プルダウン項目を表示するときComboBox形式になります
                        mComboBoxCell.DisplayStyleForCurrentCellOnly = True
                        'プルダウン項目の中で一番長い項目の文字数を設定する必要ありません
                        mComboBoxCell.DropDownWidth = 250
                        mAttrString = m_dataTable.Rows(mRow).Item("AttrString").ToString
                        mAttrStringArray = mAttrString.Split(",")
                        For i = 0 To (mAttrStringArray.Length - 1)
                            mComboBoxCell.Items.Add(mAttrStringArray(i))
                        Next i
                        .Item("Value") = mComboBoxCell
                        ' PCValue is the zero-based item index: with AttrString "OFF,ON" and
                        ' PCValue 1 the cell shows ON. A PCValue beyond the last item makes the
                        ' index lookup throw.
                        .Item("Value").Value = mAttrStringArray(CInt(m_dataTable.Rows(mRow).Item("PCValue")))
                    Else
                        .Item("Value").Value = m_dataTable.Rows(mRow).Item("Value")
                    End If
                    .Item("Value").Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                    ' m_CharColor(1) is the normal text color; CellValidating switches to
                    ' m_CharColor(2) when Value differs from InitValue, and Recalculation uses
                    ' m_CharColor(3) when the raw value is outside Min..Max.
                    .Item("Value").Style.ForeColor = m_CharColor(1)
                    .Item("Value").ValueType = Type.GetType("System.String")
                    .Item("Unit").ValueType = Type.GetType("System.String")
                    .Item("Unit").Value = m_dataTable.Rows(mRow).Item("Unit")
                    ' Set after the Value cell is replaced: Mono inserts the combo cell there and
                    ' shifts the cells to its right.
                    .Item("Discription").ValueType = Type.GetType("System.String")
                    .Item("Discription").Value = m_dataTable.Rows(mRow).Item("Discription")
                    .Item("Range").ValueType = Type.GetType("System.String")
                    .Item("Range").Value = m_dataTable.Rows(mRow).Item("Range")
                    .Item("PCValue").ValueType = Type.GetType("System.Int32")
                    .Item("PCValue").Value = m_dataTable.Rows(mRow).Item("PCValue")
                    .Item("Block").ValueType = Type.GetType("System.Int32")
                    .Item("Block").Value = m_dataTable.Rows(mRow).Item("Block")
                    .Item("Adress").ValueType = Type.GetType("System.Int64")
                    .Item("Adress").Value = m_dataTable.Rows(mRow).Item("Adress")
                    .Item("FloatPoint").ValueType = Type.GetType("System.int32")
                    .Item("FloatPoint").Value = m_dataTable.Rows(mRow).Item("FloatPoint")
                    .Item("Min").ValueType = Type.GetType("System.Int32")
                    .Item("Min").Value = m_dataTable.Rows(mRow).Item("Min")
                    .Item("Max").ValueType = Type.GetType("System.Int32")
                    .Item("Max").Value = m_dataTable.Rows(mRow).Item("Max")
                    ' InpMin and InpMax get no value here; Recalculation fills them for every text
                    ' row, and CellValidating checks entered values against them.
                    .Item("InpMin").ValueType = Type.GetType("System.Double")
                    .Item("InpMax").ValueType = Type.GetType("System.Double")
                    .Item("MinMax").ValueType = Type.GetType("System.String")
                    .Item("MinMax").Value = m_dataTable.Rows(mRow).Item("MinMax")
                    .Item("Formula").ValueType = Type.GetType("System.Int32")
                    .Item("Formula").Value = m_dataTable.Rows(mRow).Item("Formula")
                    .Item("BGColor").ValueType = Type.GetType("System.String")
                    .Item("BGColor").Value = m_dataTable.Rows(mRow).Item("BGColor")
                    .Item("Recalculation").ValueType = Type.GetType("System.Int32")
                    .Item("Recalculation").Value = m_dataTable.Rows(mRow).Item("Recalculation")
                    .Item("InitValue").ValueType = Type.GetType("System.String")
                    ' InitValue starts empty; CellValidating compares the Value text against it to
                    ' choose the text color.
                    .Item("InitValue").Value = ""
                End With
                'Hashtableデータを更新する
                m_AbbrNameHashtable.Add(m_dataTable.Rows(mRow).Item("AbbrName"), mRow)
                ' The address key is narrowed to UShort, so Adress must lie within 0..65535 or
                ' CUShort throws; lookups in this table must also use UShort keys, since a boxed
                ' Integer key does not match.
                i = CUShort(m_dataTable.Rows(mRow).Item("Adress"))
                m_AdressHashtable.Add(i, mRow)
            Next mRow
            '背景色初期化
            Call ReBGColor()
            ' Recalculation looks up the Pvb, Pvd, PvF and PvU values, so these calls run only
            ' after every row has been added.
            Call SetAlarmPvTPvU()
            '総表現値を再計算する
            Call Recalculation(0)
            ' 初期値を更新する
            Call SetGridInitValue()
            Call GridValueCompare()
        Catch ex As Exception
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try
    End Sub
#End Region

#Region "グリッドデータ選択"
    ''' <summary>
    ''' Shows only rows whose table Block equals mBlock, or every row when mBlock is 0, and selects
    ''' the Value cell of the first row left visible.
    ''' </summary>
    Private Sub SelectGridData(ByVal mBlock As Byte)
        Dim mRow As Integer
        Dim mFlag As Boolean
        Dim mSelectFlag As Boolean

        Try
            mSelectFlag = False
            For mRow = 0 To (m_dataTable.Rows.Count - 1)
                mFlag = False
                If mBlock <= 0 Then
                    mFlag = True
                Else
                    If CInt(m_dataTable.Rows(mRow).Item("Block")) = mBlock Then
                        mFlag = True
                    Else
                        mFlag = False
                    End If
                End If
                DataGridView1.Rows(mRow).Visible = mFlag
                ' mSelectFlag limits the selection to the first visible row; when no row matches,
                ' every row is hidden and nothing is selected.
                If mSelectFlag = False And mFlag = True Then
                    DataGridView1.Rows(mRow).Cells("Value").Selected = True
                    mSelectFlag = True
                End If
            Next mRow
        Catch ex As Exception
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try
    End Sub
#End Region

#Region "Gridに入力値が正しいかを確認する"
    ''' <summary>
    ''' Checks an edit of a Value cell and, if accepted, stores the new raw value: text cells are
    ''' parsed as a number, converted by m_tParameter into a PCValue and tested against the limits,
    ''' while drop-down cells store the chosen item's index. m_DataCheckFlag ends True only when an
    ''' input was rejected with a message, and e.Cancel keeps the user in the cell.
    ''' </summary>
    Private Sub DataGridView1_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DataGridView1.CellValidating
        Dim mCDGV As DataGridView
        Dim mPCValue As Long
        Dim mRowRecalcuFlag As String
        Dim mFlag As Boolean
        Dim mComboboxCell As DataGridViewComboBoxCell
        Dim mIndex As Integer
        ' Mono's EndEdit raises CellValidating again from inside this handler; that inner call is
        ' skipped.
        Static inEndEdit As Boolean
        ' The guard returns before m_DataCheckFlag is reset, so the nested call leaves the outer
        ' call's result untouched.
        If inEndEdit Then Exit Sub

        'データをチェック中
        m_DataCheckFlag = False

        Try
            mCDGV = CType(sender, DataGridView)

            ' 最終行なら無視
            If e.RowIndex = mCDGV.NewRowIndex Then
                Exit Sub
            End If

            ' 変更前の値なら無視
            ' Mono's DataGridView never sets IsCurrentCellDirty, so an edited text that differs
            ' from the cell's own also counts as a change.
            If Not mCDGV.IsCurrentCellDirty AndAlso e.FormattedValue = mCDGV.Rows(e.RowIndex).Cells(e.ColumnIndex).FormattedValue Then
                Exit Sub
            End If

            '変更したカラムは値カラムに限って、
            If mCDGV.Columns(e.ColumnIndex).Name <> "Value" Then
                Exit Sub
            End If

            ' 値が変わらないときは、入力値をキャンセルする
            If e.FormattedValue = mCDGV.Rows(e.RowIndex).Cells(e.ColumnIndex).FormattedValue Then
                mCDGV.CancelEdit()
                e.Cancel = True
                Exit Sub
            End If

            '変更したカラムは値カラムなら
            If mCDGV.Columns(e.ColumnIndex).Name = "Value" Then
                ' Read before any change is made; it decides at the end whether the whole grid is
                ' recalculated.
                mRowRecalcuFlag = CStr(m_dataTable.Rows(e.RowIndex).Item("Recalculation"))
                'Cellの中の属性はComboBoxではない場合
                If m_dataTable.Rows(e.RowIndex).Item("AttrString").Equals("") Then
                    ' An empty entry is rejected with errorInput1 and the edit is undone.
                    If mCDGV.CurrentCell.EditedFormattedValue.Equals("") Then
                        MessageOutPut(GetXMLMessage("errorInput1"), 4)
                        mCDGV.CancelEdit()
                        e.Cancel = True
                        m_DataCheckFlag = True
                        Exit Sub
                    End If
                    '入力値は数値ではない場合
                    mFlag = True
                    Try
                        ' Parsing into m_tParameter.Value both tests the text and loads the value
                        ' converted below; text that CDbl cannot convert is rejected with
                        ' errorInput2.
                        m_tParameter.Value = CDbl(mCDGV.CurrentCell.EditedFormattedValue)
                    Catch ex As Exception
                        mFlag = False
                    End Try
                    If mFlag = False Then
                        MessageOutPut(GetXMLMessage("errorInput2"), 4)
                        mCDGV.CancelEdit()
                        e.Cancel = True
                        m_DataCheckFlag = True
                        Exit Sub
                    End If
                    'グリッドからパラメータクラスへ値をコピー
                    Call GetGridPCValueByAbbrName("Pvb", mPCValue)
                    m_tParameter.Pvb = mPCValue
                    Call GetGridPCValueByAbbrName("Pvd", mPCValue)
                    m_tParameter.Pvd = mPCValue
                    Call GetGridPCValueByAbbrName("PvF", mPCValue)
                    m_tParameter.Pvf = mPCValue
                    ' The row's own limits, formula and decimal setting are copied so the
                    ' conversion uses this row's rules.
                    With mCDGV.Rows(e.RowIndex).Cells
                        m_tParameter.AbbrName = CStr(.Item("AbbrName").Value)
                        m_tParameter.Max = .Item("Max").Value
                        m_tParameter.Min = .Item("Min").Value
                        m_tParameter.InpMax = .Item("InpMax").Value
                        m_tParameter.InpMin = .Item("InpMin").Value
                        m_tParameter.Formula = CInt(.Item("Formula").Value)
                        m_tParameter.FloatPoint = CStr(.Item("FloatPoint").Value)
                    End With
                    m_tParameter.FormulaRound()
                    '入力値はそのまま反映できない場合
                    mFlag = True
                    Try
                        ' FormulaToPCValue turns the entered value into the raw PCValue; a False
                        ' result and an exception both count as a rejected input.
                        mFlag = m_tParameter.FormulaToPCValue(mPCValue)
                    Catch ex As Exception
                        mFlag = False
                    End Try
                    ' The entered Pvb must stay below the stored PvF value, and PvF must stay
                    ' above Pvb; both are compared as raw values.
                    If m_tParameter.AbbrName.Equals("Pvb") AndAlso (m_tParameter.PCValue >= m_tParameter.Pvf) Then
                        mFlag = False
                    End If
                    If m_tParameter.AbbrName.Equals("PvF") AndAlso (m_tParameter.PCValue <= m_tParameter.Pvb) Then
                        mFlag = False
                    End If
                    If m_tParameter.AbbrName.Equals("(SV)") AndAlso CompareSVByMinMax(CStr(mCDGV.CurrentCell.EditedFormattedValue)) = True Then
                        mFlag = False
                    End If
                    ' Two ranges are checked: the entered value against InpMin..InpMax, which
                    ' Recalculation wrote, and the resulting raw PCValue against Min..Max. Any
                    ' failure shows errorInput3 and undoes the edit.
                    If mFlag = False Or m_tParameter.Value > m_tParameter.InpMax Or m_tParameter.Value < m_tParameter.InpMin Or _
                        m_tParameter.PCValue > m_tParameter.Max Or m_tParameter.PCValue < m_tParameter.Min Then
                        MessageOutPut(GetXMLMessage("errorInput3"), 4)
                        mCDGV.CancelEdit()
                        e.Cancel = True
                        m_DataCheckFlag = True
                        Exit Sub
                    End If
                    ' The value is recomputed from the accepted PCValue, so FormatValue below
                    ' shows what the stored raw value stands for rather than the typed text.
                    m_tParameter.FormulaToValue()
                    inEndEdit = True : mCDGV.EndEdit() : inEndEdit = False
                    mCDGV.Rows(e.RowIndex).Cells("PCValue").Value = m_tParameter.PCValue
                    mCDGV.Rows(e.RowIndex).Cells("Value").Value = m_tParameter.FormatValue
                    ' Mono writes the edited text into the cell after this event, so the formatted
                    ' value is written again once the event is over.
                    Dim mCell As DataGridViewCell = mCDGV.Rows(e.RowIndex).Cells("Value")
                    Dim mFormatted As String = m_tParameter.FormatValue
                    mCDGV.BeginInvoke(New MethodInvoker(Sub() mCell.Value = mFormatted))
                    '初期値とは違う場合、色を変わる
                    If mCDGV.Rows(e.RowIndex).Cells("Value").Value = mCDGV.Rows(e.RowIndex).Cells("InitValue").Value Then
                        mCDGV.Rows(e.RowIndex).Cells("Value").Style.ForeColor = m_CharColor(1)
                    Else
                        mCDGV.Rows(e.RowIndex).Cells("Value").Style.ForeColor = m_CharColor(2)
                    End If
                    'AlarmAlarm最大許容値、最小許容値を変更
                    If mCDGV.Rows(e.RowIndex).Cells("AbbrName").Value.Equals("Sv-L") _
                                                                                    Or _
                        mCDGV.Rows(e.RowIndex).Cells("AbbrName").Value.Equals("Sv-H") Then
                        Call CheckSVByMinMax()
                    End If
                Else '属性はComboBoxです
                    ' The drop-down edit is committed first so that FormattedValue below reflects
                    ' the newly chosen item instead of the previous one.
                    inEndEdit = True : mCDGV.EndEdit() : inEndEdit = False
                    'ComboBoxCellなら
                    If TypeOf mCDGV.CurrentCell Is DataGridViewComboBoxCell Then
                        mComboboxCell = DirectCast(mCDGV.CurrentCell, DataGridViewComboBoxCell)
                        ' The chosen text is mapped back to its item position, which becomes the
                        ' PCValue; choosing ON from OFF,ON gives 1.
                        mIndex = GetIndexByString(mComboboxCell.Items, CStr(mComboboxCell.FormattedValue))
                        '値は変わる場合
                        If mCDGV.Rows(e.RowIndex).Cells("PCValue").Value <> mIndex Then
                            mCDGV.Rows(e.RowIndex).Cells("PCValue").Value = mIndex
                            'Alarmの場合、他のパラメータを変更
                            If mCDGV.Rows(e.RowIndex).Cells("AbbrName").Value.Equals("ALM1") Then
                                Call SetAlarm(1, mIndex)
                            End If
                            If mCDGV.Rows(e.RowIndex).Cells("AbbrName").Value.Equals("ALM2") Then
                                Call SetAlarm(2, mIndex)
                            End If
                            'LIQUID、RSがCHANGEの場合、 Pv-T、 Pv-Uー項目を表示することを変更
                            If mCDGV.Rows(e.RowIndex).Cells("AbbrName").Value.Equals("PvT") _
                                                                                     Or _
                                mCDGV.Rows(e.RowIndex).Cells("AbbrName").Value.Equals("PvU") Then
                                Call PvTPvUChange(1)
                            End If
                            If mCDGV.Rows(e.RowIndex).Cells("AbbrName").Value.Equals("Pvd") Then
                                Call PvTPvUChange(2)
                            End If
                            '値が変わった場合、色は変わるか
                            If BGColorChange(CStr(mCDGV.Rows(e.RowIndex).Cells("AbbrName").Value)) = True Then
                                'Gridの背景色を再設定
                                Call ReBGColor()
                            End If
                            '初期値とは違う場合、色を変わる
                            If mCDGV.Rows(e.RowIndex).Cells("Value").Value = mCDGV.Rows(e.RowIndex).Cells("InitValue").Value Then
                                mCDGV.Rows(e.RowIndex).Cells("Value").Style.ForeColor = m_CharColor(1)
                            Else
                                mCDGV.Rows(e.RowIndex).Cells("Value").Style.ForeColor = m_CharColor(2)
                            End If
                        End If
                    Else
                        ' A Value cell that is not a combo cell although AttrString is set is left
                        ' alone, and no recalculation runs for it.
                        Exit Sub
                    End If
                End If
                '総表現値を再計算する
                If mRowRecalcuFlag.Equals("1") Then
                    Call Recalculation(0)
                    Call GridValueCompare()
                End If

            End If
        Catch ex As Exception
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try
    End Sub
#End Region

#Region "総表現している値を再計算する"
    ''' <summary>
    ''' With mFlag 0 each text row's Value is rebuilt from its raw PCValue; with any other mFlag the
    ''' shown Value is parsed and converted back into PCValue. Either way the formatted Value, its
    ''' text color, the Unit, and the InpMin, InpMax and Range used by CellValidating are rewritten;
    ''' drop-down rows are skipped.
    ''' </summary>
    Private Sub Recalculation(ByVal mFlag As Integer)
        Dim i As Integer
        Dim mInpMax As Double
        Dim mInpMin As Double
        Dim mInpMin_Str As String
        Dim mInpMax_Str As String
        Dim mStr As String
        Dim mUnitStr As String
        Dim mPCValue As Long

        Try
            Call GetGridPCValueByAbbrName("Pvb", mPCValue)
            m_tParameter.Pvb = mPCValue
            Call GetGridPCValueByAbbrName("Pvd", mPCValue)
            m_tParameter.Pvd = mPCValue
            Call GetGridPCValueByAbbrName("PvF", mPCValue)
            m_tParameter.Pvf = mPCValue
            Call GetGridPCValueByAbbrName("PvU", mPCValue)
            ' PvU chooses the unit text for rows whose FloatPoint is Pvd: PvUName0 when it is 0,
            ' PvUName1 otherwise.
            If mPCValue = 0 Then
                mStr = Others.GetXMLMessage("PvUName0")
            Else
                mStr = Others.GetXMLMessage("PvUName1")
            End If
            ' Global limits: INPUTMINVALUE and INPUTMAXVALUE are converted as a Pvb row with
            ' formula 0 and Pvd decimals, and every row's InpMin and InpMax are later clamped into
            ' mInpMin..mInpMax.
            m_tParameter.AbbrName = "Pvb"
            m_tParameter.Min = INPUTMINVALUE
            m_tParameter.Max = INPUTMAXVALUE
            m_tParameter.FloatPoint = "Pvd"
            m_tParameter.Formula = 0
            '最小値の入力可能 Value'
            m_tParameter.PCValue = m_tParameter.Min
            mInpMin = m_tParameter.FormulaToValue()
            '最大値の入力可能 Value'
            m_tParameter.PCValue = m_tParameter.Max
            mInpMax = m_tParameter.FormulaToValue()
            For i = 0 To (DataGridView1.RowCount - 1)
                If Not TypeOf DataGridView1.Rows(i).Cells("Value") Is DataGridViewComboBoxCell Then
                    With DataGridView1.Rows(i).Cells
                        m_tParameter.AbbrName = CStr(.Item("AbbrName").Value)
                        m_tParameter.Min = .Item("Min").Value
                        m_tParameter.Max = .Item("Max").Value
                        m_tParameter.FloatPoint = CStr(.Item("FloatPoint").Value)
                        m_tParameter.Formula = CInt(.Item("Formula").Value)
                        If mFlag = 0 Then
                            ' The raw value is the source here, and CLng requires the PCValue cell
                            ' to hold a number.
                            m_tParameter.PCValue = CLng(.Item("PCValue").Value)
                            m_tParameter.FormulaToValue()
                        Else
                            ' The shown text is the source here, so it must parse as a Double and
                            ' the PCValue cell is overwritten with the converted result.
                            m_tParameter.Value = CDbl(.Item("Value").Value)
                            m_tParameter.FormulaToPCValue(mPCValue)
                            .Item("PCValue").Value = m_tParameter.PCValue
                        End If
                        ' Written before the limit conversion below, which reuses m_tParameter and
                        ' overwrites its PCValue and Value.
                        .Item("Value").Value = m_tParameter.FormatValue

                        '最小と最大の間の場合、文字の色を変わる
                        If m_tParameter.PCValue < m_tParameter.Min Or m_tParameter.PCValue > m_tParameter.Max Then
                            .Item("Value").Style.ForeColor = m_CharColor(3)
                        Else
                            .Item("Value").Style.ForeColor = m_CharColor(1)
                        End If
                        'FloatPointがPvdの場合
                        If .Item("FloatPoint").Value = "Pvd" Then
                            mUnitStr = mStr
                        Else
                            mUnitStr = ChgDBItemToString(.Item("Unit").Value)
                        End If
                        ' Non-time rows get limits from Min and Max converted with the row's own
                        ' formula, then clamped: if Min converts below mInpMin, InpMin becomes
                        ' mInpMin. Range is built as the minimum text, ～, the maximum text and the
                        ' unit.
                        If .Item("Formula").Value <> TIME_DATA_TYPE Then
                            '最小値の入力可能 Value
                            m_tParameter.PCValue = m_tParameter.Min
                            m_tParameter.Value = m_tParameter.FormulaToValue()
                            If m_tParameter.Value < mInpMin Then
                                m_tParameter.Value = mInpMin
                                '最小値以下の場合最小値に換算する
                            End If
                            .Item("InpMin").Value = m_tParameter.FormatValue
                            mInpMin_Str = m_tParameter.FormatValue.ToString
                            '最大値の入力可能
                            m_tParameter.PCValue = m_tParameter.Max
                            m_tParameter.Value = m_tParameter.FormulaToValue()
                            If m_tParameter.Value > mInpMax Then
                                m_tParameter.Value = mInpMax
                                '最大値以上の場合最大値に換算する
                            End If
                            .Item("InpMax").Value = m_tParameter.FormatValue
                            mInpMax_Str = m_tParameter.FormatValue.ToString
                            mInpMin_Str = mInpMin_Str & "～" & mInpMax_Str & mUnitStr
                            .Item("Unit").Value = mUnitStr
                            .Item("Range").Value = mInpMin_Str
                        Else
                            ' Time rows skip the conversion and keep their Range and Unit; their
                            ' input limits are set to 0.0 and 99.59.
                            .Item("InpMin").Value = 0.0
                            .Item("InpMax").Value = 99.59
                        End If
                    End With
                End If
            Next i
            ' DoEvents lets the form repaint after the row-by-row updates.
            My.Application.DoEvents()
        Catch ex As Exception
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try
    End Sub
#End Region

#Region "グリッドの背景色を再設定"
    ''' <summary>
    ''' Repaints the AbbrName and Value backgrounds of every row from that row's BGColor code
    ''' through GetBGColor.
    ''' </summary>
    Private Sub ReBGColor()
        Dim i As Integer
        Dim mColor As Color
        Dim nColor As Color
        Dim mStr As String

        Try
            For i = 0 To (DataGridView1.RowCount - 1)
                mStr = CStr(DataGridView1.Rows(i).Cells("BGColor").Value)
                GetBGColor(mStr, mColor, nColor)
                DataGridView1.Rows(i).Cells("AbbrName").Style.BackColor = mColor
                DataGridView1.Rows(i).Cells("Value").Style.BackColor = nColor
            Next
            My.Application.DoEvents()
        Catch ex As Exception
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try
    End Sub
#End Region

#Region "グリッドの背景色を退避する"
    ''' <summary>
    ''' Splits the BGColor code into a high and a low part: a high part of 1 to 16 picks one
    ''' ColorFormula function, whose True result gives the name cell m_BKColor(1) while False or any
    ''' other number gives m_BKColor(2); a low part of 1 gives the value cell m_BKColor(0),
    ''' otherwise m_BKColor(2). Returns False only when parsing or a formula throws.
    ''' </summary>
    Private Function GetBGColor(ByVal mStr As String, ByRef mColor As Color, ByRef nColor As Color) As Boolean
        Dim mInt As Integer
        Dim mFlag As Integer
        Dim mBGColorFlag As Boolean

        Try
            GetBGColor = True
            ' The code is prefixed with & and parsed as a Visual Basic literal, so it must carry
            ' its own H marker: "H0201" becomes &H0201, which is 513; text without a marker fails
            ' here.
            mInt = CInt("&" + mStr)
            ' For 513, 513 / 256 is about 2.004 and CInt gives 2, which selects ColorFormula2.
            mFlag = CInt(mInt / 256)
            Select Case mFlag
                Case 1
                    mBGColorFlag = ColorFormula1()
                Case 2
                    mBGColorFlag = ColorFormula2()
                Case 3
                    mBGColorFlag = ColorFormula3()
                Case 4
                    mBGColorFlag = ColorFormula4()
                Case 5
                    mBGColorFlag = ColorFormula5()
                Case 6
                    mBGColorFlag = ColorFormula6()
                Case 7
                    mBGColorFlag = ColorFormula7()
                Case 8
                    mBGColorFlag = ColorFormula8()
                Case 9
                    mBGColorFlag = ColorFormula9()
                Case 10
                    mBGColorFlag = ColorFormulaA()
                Case 11
                    mBGColorFlag = ColorFormulaB()
                Case 12
                    mBGColorFlag = ColorFormulaC()
                Case 13
                    mBGColorFlag = ColorFormulaD()
                Case 14
                    mBGColorFlag = ColorFormulaE()
                Case 15
                    mBGColorFlag = ColorFormulaF()
                Case 16
                    mBGColorFlag = ColorFormulaG()
                Case Else
                    mBGColorFlag = False
            End Select
            If mBGColorFlag = True Then
                ' Colors are rebuilt from R, G and B only, so the result is fully opaque whatever
                ' alpha m_BKColor holds.
                mColor = Color.FromArgb(m_BKColor(1).R, m_BKColor(1).G, m_BKColor(1).B)
            Else
                mColor = Color.FromArgb(m_BKColor(2).R, m_BKColor(2).G, m_BKColor(2).B)
            End If
            ' For 513 the remainder is 1, so the value cell gets m_BKColor(0).
            mFlag = CInt(mInt Mod 256)
            If mFlag = 1 Then
                nColor = Color.FromArgb(m_BKColor(0).R, m_BKColor(0).G, m_BKColor(0).B)
            Else
                nColor = Color.FromArgb(m_BKColor(2).R, m_BKColor(2).G, m_BKColor(2).B)
            End If
        Catch ex As Exception
            GetBGColor = False
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try
    End Function
#End Region

#Region "CSVデータをデータグリッドへ変換"
    ''' <summary>
    ''' Loads raw values into dGrid from a text file read in Others.EncodingCode. Four header lines
    ''' are checked in order; each failure closes the file, shows its own loadErrorMessage and
    ''' returns False. True is returned only after the whole file is read, and values applied before
    ''' an exception stay in the grid.
    ''' </summary>
    Private Function CSVToDataGrid(ByVal fName As String, ByVal dGrid As DataGridView) As Boolean
        Dim mRow As Integer
        Dim mIn As System.IO.StreamReader
        Dim mStr As String = ""
        Dim mStrArray() As String
        Dim mCombobox As DataGridViewComboBoxCell

        Try
            CSVToDataGrid = False
            mIn = New System.IO.StreamReader(fName, System.Text.Encoding.GetEncoding(Others.EncodingCode))
            'グリッドデータを編集中の場合、編集を終了する
            If dGrid.IsCurrentCellInEditMode = True Then
                dGrid.EndEdit()
            End If

            ' An empty file gives Nothing here, and the Contains call then throws into the Catch,
            ' which also returns False.
            mStr = mIn.ReadLine()
            If mStr.Contains("PXE Loader Version ") = False Then
                mIn.Close()
                MessageOutPut(GetXMLMessage("loadErrorMessage1"), E_MessageFlag.ErrorMessageStop)
                Exit Function
            End If
            mStr = mIn.ReadLine()
            If mStr.Contains("PILC:") = False Then
                mIn.Close()
                MessageOutPut(GetXMLMessage("loadErrorMessage2"), E_MessageFlag.ErrorMessageStop)
                Exit Function
            End If
            mStr = mIn.ReadLine()
            If mStr.Contains("SerNo:") = False Then
                mIn.Close()
                MessageOutPut(GetXMLMessage("loadErrorMessage3"), E_MessageFlag.ErrorMessageStop)
                Exit Function
            End If
            mStr = mIn.ReadLine()
            If mStr.Contains("Ver:") = False Then
                mIn.Close()
                MessageOutPut(GetXMLMessage("loadErrorMessage4"), E_MessageFlag.ErrorMessageStop)
                Exit Function
            End If

            ' Each data line must be exactly AbbrName,PCValue; lines with another field count, or
            ' a name not in m_AbbrNameHashtable, are skipped without notice.
            Do
                mStr = mIn.ReadLine()
                If mStr IsNot Nothing Then
                    mStrArray = mStr.Split(",")
                    If mStrArray.GetLength(0) = 2 Then
                        If (m_AbbrNameHashtable(mStrArray(0)) IsNot Nothing) Then
                            mRow = m_AbbrNameHashtable(mStrArray(0))
                            'grid Value はcomboboxの場合
                            If TypeOf dGrid.Rows(mRow).Cells("Value") Is DataGridViewComboBoxCell Then
                                mCombobox = DirectCast(dGrid.Rows(mRow).Cells("Value"), DataGridViewComboBoxCell)
                                If CInt(mStrArray(1)) <= (mCombobox.Items.Count - 1) Then
                                    dGrid.Rows(mRow).Cells("Value").Value = mCombobox.Items(CInt(mStrArray(1)))
                                End If
                            End If
                            ' For text rows only PCValue changes here; their shown Value is not
                            ' recomputed by this function. A non-integer second field makes CInt
                            ' throw, ending the load with False.
                            dGrid.Rows(mRow).Cells("PCValue").Value = CInt(mStrArray(1))
                        End If
                    End If
                End If
            Loop While mStr IsNot Nothing
            mIn.Close()
            CSVToDataGrid = True
        Catch ex As Exception
            If mIn IsNot Nothing Then mIn.Close()
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try
    End Function
#End Region

#Region "データグリッドデータをCSVに変換"
    ''' <summary>
    ''' Writes the grid in the layout CSVToDataGrid reads: CONSTVER and the PILC, serial number and
    ''' version status-bar texts as four header lines, then one AbbrName,PCValue line per grid row,
    ''' each ending in CRLF. An existing file is overwritten, not appended to.
    ''' </summary>
    Private Sub SaveCsv(ByVal fName As String, ByVal dGrid As DataGridView)
        Dim i As Integer
        Dim DataLineString As String = ""
        ' The writer is created outside the Try, so a failure to open the file goes straight to
        ' the caller.
        Dim myWriter As System.IO.StreamWriter = New System.IO.StreamWriter(fName, False, System.Text.Encoding.GetEncoding(Others.EncodingCode))
        Dim mCombobox As DataGridViewComboBoxCell

        Try
            DataLineString = CONSTVER + vbCrLf
            myWriter.Write(DataLineString)
            DataLineString = PILCToolStripStatusLabel.Text + vbCrLf
            myWriter.Write(DataLineString)
            DataLineString = SerNoToolStripStatusLabel.Text + vbCrLf
            myWriter.Write(DataLineString)
            DataLineString = VerToolStripStatusLabel.Text + vbCrLf
            myWriter.Write(DataLineString)
            For i = 0 To (dGrid.Rows.Count - 1)
                ' A row whose AbbrName or PCValue is Nothing makes ToString throw, which closes
                ' the writer and rethrows.
                DataLineString = dGrid.Rows(i).Cells("AbbrName").Value.ToString
                DataLineString = DataLineString + ","
                ' combobox の場合PCValueに変換する
                If TypeOf dGrid.Rows(i).Cells("PCValue") Is DataGridViewComboBoxCell Then
                    mCombobox = DirectCast(dGrid.Rows(i).Cells("PCValue"), DataGridViewComboBoxCell)
                    DataLineString = DataLineString + GetIndexByString(mCombobox.Items, CStr(mCombobox.FormattedValue)).ToString
                Else
                    DataLineString = DataLineString + dGrid.Rows(i).Cells("PCValue").Value.ToString
                End If
                DataLineString = DataLineString + vbCrLf
                myWriter.Write(DataLineString)
            Next
            ' ファイルを閉じる
            myWriter.Close()
        Catch ex As Exception
            myWriter.Close()
            ' Rethrown, so that SaveCSVAndText shows the error and reports no success.
            Throw
        End Try
    End Sub
#End Region

End Class
