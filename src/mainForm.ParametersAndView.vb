' Holds the parameter-grid logic of the main form: alarm limit rows, the PvT/PvU/Pvd dependent
' rows, input validation, 16-bit value conversion, grid and form resizing, help menus and one
' Modbus read request over SerialPort1. Rows are found through m_AbbrNameHashtable, which maps an
' abbreviation to a DataGridView1 row index, and many methods read or write the same named cells
' (PCValue, Value, Min, Max, Formula, MinMax). m_tParameter is shared scratch storage, so each
' writer overwrites what the last one left there. SetAlarmPvTPvU reads the ALM1 and ALM2 types and
' passes each to SetAlarm. The resize and column-width handlers share gridColumnWidth, where
' indexes 0 to 5 are AbbrName, Name, Value, Unit, Range and Discription.
Partial Public Class mainForm
    Inherits System.Windows.Forms.Form

#Region "变量和函数定义部分"


    'Modbus通讯Class

    '缩写名和用户名hash列表

    'dataGridView的的值

    'Form读入标志

    'Data检查标志


#End Region

#Region "Alarm设定函数部分"

    ''' <summary>
    ''' Sets the Min, Max and Formula cells of the low and high alarm rows for alarm mNo (1 or 2),
    ''' according to the alarm type mAlarm. Any other mNo throws IndexOutOfRangeException, and this
    ''' method does not catch it.
    ''' </summary>
    Private Sub SetAlarm(ByVal mNo As Integer, ByVal mAlarm As Integer)

        Dim tLowMinMax As String
        Dim tHighMinMax As String
        Dim tAlarmRowIndex(1) As Integer
        Dim tHighAbbrName() As String
        Dim tLowAbbrName() As String

        tLowAbbrName = {"AL1 A1-L", "AL2 A2-L"}
        tHighAbbrName = {"A1-H", "A2-H"}
        '查找gridView
        tAlarmRowIndex(0) = CType(m_AbbrNameHashtable.Item(tLowAbbrName(mNo - 1)), Integer)
        ' A missing key gives Nothing, and CType(Nothing, Integer) is 0, so a name absent from the
        ' hashtable points at row 0.
        tAlarmRowIndex(1) = CType(m_AbbrNameHashtable.Item(tHighAbbrName(mNo - 1)), Integer)

        ' Only the upper bound is tested, and Or evaluates both sides. If the check fails, no cell
        ' is changed.
        If tAlarmRowIndex(0) >= DataGridView1.Rows.Count _
        Or tAlarmRowIndex(1) >= DataGridView1.Rows.Count Then Exit Sub


        With DataGridView1
            ' The MinMax text is expected to be "min1,max1,min2,max2". The first pair goes with
            ' Formula 1 and the second pair with Formula 2.
            tLowMinMax = CType(.Rows(tAlarmRowIndex(0)).Cells("MinMax").Value, String)
            tHighMinMax = CType(.Rows(tAlarmRowIndex(1)).Cells("MinMax").Value, String)
        End With

        Dim tLowRange() As String = tLowMinMax.Split(","c)
        Dim tHighRange() As String = tHighMinMax.Split(","c)


        ' Any other field count, for example a three-value string, leaves both rows unchanged.
        If tLowRange.Length <> 4 Or tHighRange.Length <> 4 Then Exit Sub


        ' Types 0 to 15 touch only the low row: 0-4 and 12-15 use pair 1, and 5-11 use pair 2.
        ' Types 16 to 31 set both rows, chosen by mAlarm Mod 4. Remainder 0 gives pair 1 for both
        ' rows, 1 gives pair 2 for both, 2 gives low pair 2 and high pair 1, and 3 gives low pair
        ' 1 and high pair 2. For example, 22 Mod 4 = 2. Values outside 0 to 31 change nothing.
        Select Case mAlarm
            Case 0 To 4, 12 To 15
                With m_tParameter
                    .Formula = 1
                    ' Converting text that is not numeric throws here, after the Select has begun,
                    ' so rows written earlier in the same case keep their new values.
                    .Min = CType(tLowRange(0), Integer)
                    .Max = CType(tLowRange(1), Integer)
                End With

                With DataGridView1.Rows(tAlarmRowIndex(0)).Cells
                    .Item("Min").Value = m_tParameter.Min
                    .Item("Max").Value = m_tParameter.Max
                    .Item("Formula").Value = m_tParameter.Formula
                End With
            Case 5 To 11
                With m_tParameter
                    .Formula = 2
                    .Min = CType(tLowRange(2), Integer)
                    .Max = CType(tLowRange(3), Integer)
                End With

                With DataGridView1.Rows(tAlarmRowIndex(0)).Cells
                    .Item("Min").Value = m_tParameter.Min
                    .Item("Max").Value = m_tParameter.Max
                    .Item("Formula").Value = m_tParameter.Formula
                End With


            Case 16, 20, 24, 28
                With m_tParameter
                    .Formula = 1
                    .Min = CType(tLowRange(0), Integer)
                    .Max = CType(tLowRange(1), Integer)
                End With

                With DataGridView1.Rows(tAlarmRowIndex(0)).Cells
                    .Item("Min").Value = m_tParameter.Min
                    .Item("Max").Value = m_tParameter.Max
                    .Item("Formula").Value = m_tParameter.Formula
                End With

                ' m_tParameter is reused for the high row. After the method returns it holds
                ' whatever was written last.
                With m_tParameter
                    .Formula = 1
                    .Min = CType(tHighRange(0), Integer)
                    .Max = CType(tHighRange(1), Integer)
                End With

                With DataGridView1.Rows(tAlarmRowIndex(1)).Cells
                    .Item("Min").Value = m_tParameter.Min
                    .Item("Max").Value = m_tParameter.Max
                    .Item("Formula").Value = m_tParameter.Formula
                End With

            Case 17, 21, 25, 29
                With m_tParameter
                    .Formula = 2
                    .Min = CType(tLowRange(2), Integer)
                    .Max = CType(tLowRange(3), Integer)
                End With

                With DataGridView1.Rows(tAlarmRowIndex(0)).Cells
                    .Item("Min").Value = m_tParameter.Min
                    .Item("Max").Value = m_tParameter.Max
                    .Item("Formula").Value = m_tParameter.Formula
                End With

                With m_tParameter
                    .Formula = 2
                    .Min = CType(tHighRange(2), Integer)
                    .Max = CType(tHighRange(3), Integer)
                End With

                With DataGridView1.Rows(tAlarmRowIndex(1)).Cells
                    .Item("Min").Value = m_tParameter.Min
                    .Item("Max").Value = m_tParameter.Max
                    .Item("Formula").Value = m_tParameter.Formula
                End With

            Case 18, 22, 26, 30
                With m_tParameter
                    .Formula = 2
                    .Min = CType(tLowRange(2), Integer)
                    .Max = CType(tLowRange(3), Integer)
                End With

                With DataGridView1.Rows(tAlarmRowIndex(0)).Cells
                    .Item("Min").Value = m_tParameter.Min
                    .Item("Max").Value = m_tParameter.Max
                    .Item("Formula").Value = m_tParameter.Formula
                End With

                With m_tParameter
                    .Formula = 1
                    .Min = CType(tHighRange(0), Integer)
                    .Max = CType(tHighRange(1), Integer)
                End With


                With DataGridView1.Rows(tAlarmRowIndex(1)).Cells
                    .Item("Min").Value = m_tParameter.Min
                    .Item("Max").Value = m_tParameter.Max
                    .Item("Formula").Value = m_tParameter.Formula
                End With

            Case 19, 23, 27, 31
                With m_tParameter
                    .Formula = 1
                    .Min = CType(tLowRange(0), Integer)
                    .Max = CType(tLowRange(1), Integer)
                End With

                With DataGridView1.Rows(tAlarmRowIndex(0)).Cells
                    .Item("Min").Value = m_tParameter.Min
                    .Item("Max").Value = m_tParameter.Max
                    .Item("Formula").Value = m_tParameter.Formula
                End With

                With m_tParameter
                    .Formula = 2
                    .Min = CType(tHighRange(2), Integer)
                    .Max = CType(tHighRange(3), Integer)
                End With
                With DataGridView1.Rows(tAlarmRowIndex(1)).Cells
                    .Item("Min").Value = m_tParameter.Min
                    .Item("Max").Value = m_tParameter.Max
                    .Item("Formula").Value = m_tParameter.Formula
                End With
        End Select
    End Sub
#End Region

#Region "PvU设定函数部分"

    ''' <summary>
    ''' mFlag 1 reloads Pvb, PvF and Pvd from a fixed table indexed by the current PvU and PvT
    ''' codes. mFlag 2 rescales Pvb and PvF by ten after Pvd changes, then clamps them to their
    ''' rows' Min and Max. Other flags only read the grid. Every exception is reported through
    ''' MessageOutPut.
    ''' </summary>
    Private Sub PvTPvUChange(ByVal mFlag As Integer)


        Dim tPvU As Integer
        Dim tPvT As Integer
        Dim tIndexPvF As Integer
        Dim tIndexPvb As Integer
        Dim tIndexPvd As Integer
        Dim tPvFValue As Integer
        Dim tPvbValue As Integer
        Dim tPvdValue As Integer
        Dim tIndexPvT As Integer
        Dim tIndexPvU As Integer
        Dim tMessage As String
        ' The table is indexed (PvU, PvT, field). PvU is 0 or 1 and PvT is 0 to 16. Field 0 is
        ' written to Pvb, field 1 to PvF, and field 2 is the Pvd code. For example, PvU 1 and PvT
        ' 2 give Pvb -300, PvF 1500 and Pvd 0.
        Dim tRange(,,) As Integer = New Integer(1, 16, 2) {}


        '格式化数据
        tRange(0, 0, 0) = -200
        tRange(0, 0, 1) = 600
        tRange(0, 0, 2) = 0
        tRange(0, 1, 0) = -1999
        tRange(0, 1, 1) = 5000
        tRange(0, 1, 2) = 1
        tRange(0, 2, 0) = -200
        tRange(0, 2, 1) = 850
        tRange(0, 2, 2) = 0
        tRange(0, 3, 0) = -1999
        tRange(0, 3, 1) = 5000
        tRange(0, 3, 2) = 1

        tRange(0, 4, 0) = 0
        tRange(0, 4, 1) = 800
        tRange(0, 4, 2) = 0
        tRange(0, 5, 0) = 0
        tRange(0, 5, 1) = 4000
        tRange(0, 5, 2) = 1
        tRange(0, 6, 0) = 0
        tRange(0, 6, 1) = 400
        tRange(0, 6, 2) = 0
        tRange(0, 7, 0) = -200
        tRange(0, 7, 1) = 1200
        tRange(0, 7, 2) = 0
        tRange(0, 8, 0) = 0
        tRange(0, 8, 1) = 4000
        tRange(0, 8, 2) = 1
        tRange(0, 9, 0) = -200
        tRange(0, 9, 1) = 400
        tRange(0, 9, 2) = 0
        tRange(0, 10, 0) = -1999
        tRange(0, 10, 1) = 4000
        tRange(0, 10, 2) = 1
        tRange(0, 11, 0) = 0
        tRange(0, 11, 1) = 1600
        tRange(0, 11, 2) = 0
        tRange(0, 12, 0) = 0
        tRange(0, 12, 1) = 1800
        tRange(0, 12, 2) = 0
        tRange(0, 13, 0) = 0
        tRange(0, 13, 1) = 1600
        tRange(0, 13, 2) = 0
        tRange(0, 14, 0) = -200
        tRange(0, 14, 1) = 800
        tRange(0, 14, 2) = 0
        tRange(0, 15, 0) = 0
        tRange(0, 15, 1) = 1300
        tRange(0, 15, 2) = 0
        tRange(0, 16, 0) = 0
        tRange(0, 16, 1) = 1300
        tRange(0, 16, 2) = 0

        tRange(1, 0, 0) = -300
        tRange(1, 0, 1) = 1100
        tRange(1, 0, 2) = 0
        tRange(1, 1, 0) = -1999
        tRange(1, 1, 1) = 8000
        tRange(1, 1, 2) = 1
        tRange(1, 2, 0) = -300
        tRange(1, 2, 1) = 1500
        tRange(1, 2, 2) = 0
        tRange(1, 3, 0) = -1999
        tRange(1, 3, 1) = 8000
        tRange(1, 3, 2) = 1
        tRange(1, 4, 0) = 0
        tRange(1, 4, 1) = 1500
        tRange(1, 4, 2) = 0
        tRange(1, 5, 0) = 0
        tRange(1, 5, 1) = 7000
        tRange(1, 5, 2) = 1
        tRange(1, 6, 0) = 0
        tRange(1, 6, 1) = 700
        tRange(1, 6, 2) = 0
        tRange(1, 7, 0) = -300
        tRange(1, 7, 1) = 2200
        tRange(1, 7, 2) = 0
        tRange(1, 8, 0) = 0
        tRange(1, 8, 1) = 7000
        tRange(1, 8, 2) = 1
        tRange(1, 9, 0) = -300
        tRange(1, 9, 1) = 700
        tRange(1, 9, 2) = 0
        tRange(1, 10, 0) = -1999
        tRange(1, 10, 1) = 7000
        tRange(1, 10, 2) = 1
        tRange(1, 11, 0) = 0
        tRange(1, 11, 1) = 2900
        tRange(1, 11, 2) = 0
        tRange(1, 12, 0) = 0
        tRange(1, 12, 1) = 3200
        tRange(1, 12, 2) = 0
        tRange(1, 13, 0) = 0
        tRange(1, 13, 1) = 2900
        tRange(1, 13, 2) = 0
        tRange(1, 14, 0) = -300
        tRange(1, 14, 1) = 1400
        tRange(1, 14, 2) = 0
        tRange(1, 15, 0) = 0
        tRange(1, 15, 1) = 2300
        tRange(1, 15, 2) = 0
        tRange(1, 16, 0) = 0
        tRange(1, 16, 1) = 2300
        tRange(1, 16, 2) = 0


        Try
            Dim tPvUValue As Long
            Me.GetGridPCValueByAbbrName("PvU", tPvUValue)
            If tPvUValue = 0 Then
                tMessage = GetXMLMessage("PvUName0")
            Else
                tMessage = GetXMLMessage("PvUName1")
            End If

            'gridView内列和行index

            tIndexPvT = CType(m_AbbrNameHashtable.Item("PvT"), Integer)
            tIndexPvU = CType(m_AbbrNameHashtable.Item("PvU"), Integer)
            tIndexPvF = CType(m_AbbrNameHashtable.Item("PvF"), Integer)
            tIndexPvb = CType(m_AbbrNameHashtable.Item("Pvb"), Integer)
            tIndexPvd = CType(m_AbbrNameHashtable.Item("Pvd"), Integer)

            '判断gridView.Rows的index越界
            If tIndexPvT >= DataGridView1.Rows.Count _
            Or tIndexPvU >= DataGridView1.Rows.Count Then
                Exit Sub
            Else
                With DataGridView1

                    'Pvd是0时候为.1，1时候为1，Pvd的中间值是原始值，一定不变
                    tPvT = CType(.Rows(tIndexPvT).Cells("PCValue").Value, Integer)
                    ' A PvU outside 0..1 or a PvT outside 0..16 makes the tRange lookups below
                    ' throw IndexOutOfRangeException, which the Catch reports.
                    tPvU = CType(.Rows(tIndexPvU).Cells("PCValue").Value, Integer)

                End With
            End If


            Select Case mFlag


                Case 1
                    '设定Pvb,上下线随PvU变化

                    With DataGridView1.Rows(tIndexPvb).Cells
                        .Item("PCValue").Value = tRange(tPvU, tPvT, 0)
                    End With

                    With DataGridView1.Rows(tIndexPvF).Cells
                        .Item("PCValue").Value = tRange(tPvU, tPvT, 1)
                    End With

                    With DataGridView1.Rows(tIndexPvd).Cells
                        .Item("PCValue").Value = tRange(tPvU, tPvT, 2)

                        Dim cBox As DataGridViewComboBoxCell = CType(.Item("Value"), DataGridViewComboBoxCell)
                        ' The combo item at position Pvd (0 or 1) is shown, so the displayed
                        ' choice and PCValue stay in step.
                        .Item("Value").Value = cBox.Items(tRange(tPvU, tPvT, 2))
                    End With

                Case 2

                    '设定Pvb和PvF随Pvd变化
                    With DataGridView1
                        ' These assignments convert cell Objects to Integer implicitly. A
                        ' non-numeric cell throws into the Catch.
                        tPvdValue = .Rows(tIndexPvd).Cells("PCValue").Value
                        tPvbValue = .Rows(tIndexPvb).Cells("PCValue").Value
                        tPvFValue = .Rows(tIndexPvF).Cells("PCValue").Value
                    End With


                    ' Pvd 1 multiplies by ten. Any other Pvd divides by ten. Division gives a
                    ' Double, which goes back into an Integer with banker's rounding, so 125
                    ' becomes 12 and 135 becomes 14.
                    If tPvdValue = 1 Then
                        tPvbValue *= 10
                        tPvFValue *= 10
                    Else
                        tPvbValue /= 10
                        tPvFValue /= 10
                    End If

                    ' Clamping keeps the scaled value inside the row's own limits. For example,
                    ' PvF 5000 times ten is 50000, which drops to the Max cell's value if that is
                    ' lower.
                    With DataGridView1.Rows(tIndexPvb).Cells
                        If tPvbValue < .Item("Min").Value Then
                            tPvbValue = .Item("Min").Value
                        End If


                        If tPvbValue > .Item("Max").Value Then
                            tPvbValue = .Item("Max").Value
                        End If
                    End With

                    With DataGridView1.Rows(tIndexPvF).Cells
                        If tPvFValue < .Item("Min").Value Then
                            tPvFValue = .Item("Min").Value
                        End If

                        If tPvFValue > .Item("Max").Value Then
                            tPvFValue = .Item("Max").Value
                        End If
                    End With

                    With DataGridView1
                        ' Both values are written back only after both are clamped.
                        .Rows(tIndexPvb).Cells("PCValue").Value = tPvbValue
                        .Rows(tIndexPvF).Cells("PCValue").Value = tPvFValue
                    End With
            End Select
        Catch ex As Exception

            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try


    End Sub

    '设定PvU的Alarm值（30&31&32 Pvb (15) 翻译的时候包含温度单位）
    Private Sub SetAlarmPvTPvU()

        Dim tALMIndex1 As Integer
        Dim tALMIndex2 As Integer
        Dim tALarm1 As Integer
        Dim tALarm2 As Integer

        ' Reads the alarm type of each alarm. A missing key resolves to row 0.
        tALMIndex1 = CType(m_AbbrNameHashtable.Item("ALM1"), Integer)
        tALMIndex2 = CType(m_AbbrNameHashtable.Item("ALM2"), Integer)

        Dim tMaxRowIndex As Integer = DataGridView1.RowCount - 1

        ' Comparing against RowCount - 1 with > is the same bound as >= RowCount used elsewhere.
        If tALMIndex1 > tMaxRowIndex Or tALMIndex2 > tMaxRowIndex Then Exit Sub

        With DataGridView1
            tALarm1 = CType(.Rows(tALMIndex1).Cells("PCValue").Value, Integer)
            tALarm2 = CType(.Rows(tALMIndex2).Cells("PCValue").Value, Integer)
        End With

        ' Alarm 1 is applied before alarm 2. Each call rewrites only that alarm's low and high
        ' rows.
        Me.SetAlarm(1, tALarm1)
        Me.SetAlarm(2, tALarm2)

    End Sub

#End Region

#Region "值转换函数部分"

    ''' <summary>
    ''' Reads a raw unsigned register as a signed value. Values above MAXVALUE are shifted down by
    ''' MAXINT, and the rest pass unchanged. CType throws OverflowException if the result falls
    ''' outside the Int16 range.
    ''' </summary>
    Private Function ChangeValueToPC(ByVal mValue As UInt16) As Int16

        If mValue > MAXVALUE Then
            ChangeValueToPC = CType(-MAXINT + mValue, Int16)
        Else
            ChangeValueToPC = CType(mValue, Int16)
        End If

        Return ChangeValueToPC

    End Function


    ''' <summary>
    ''' Does the reverse of ChangeValueToPC. Negative values are moved up by MAXINT, and zero and
    ''' positive values pass unchanged. The result must fit UInt16, or CType throws
    ''' OverflowException.
    ''' </summary>
    Private Function ChangeValueToMachine(ByVal mValue As Int16) As UInt16

        If mValue < 0 Then
            ChangeValueToMachine = CType(MAXINT + mValue, UInt16)
        Else
            ChangeValueToMachine = CType(mValue, UInt16)
        End If
        Return ChangeValueToMachine

    End Function


#End Region

#Region "检查数据是否存在异常函数部分"


    ''' <summary>
    ''' Returns a Boolean boxed as Object. mFlag 1 checks and shows the error list, returning False
    ''' if anything is out of range. mFlag 2 only commits the pending edit. Any other flag checks
    ''' but always returns True. Any exception returns False.
    ''' </summary>
    Private Function CheckItem(ByVal mFlag As Integer) As Object
        Dim tSVValue As String
        Dim tMessage As String = ""
        Dim tAbbrName As String = ""


        ' Starts as True, boxed in the Object result. Each failing path below overwrites it with
        ' False.
        CheckItem = True

        Try
            '强制提交编辑
            ' Mono leaves no current cell after Enter on the last visible row.
            If DataGridView1.IsCurrentCellInEditMode Then
                ' The Tab key moves focus off the edited cell so its edit is committed. DoEvents
                ' then processes the queued key and any validation events before m_DataCheckFlag
                ' is read.
                SendKeys.Send("{TAB}")

                My.Application.DoEvents()

                ' When the flag is set after the commit, the function returns False without
                ' checking any range.
                If m_DataCheckFlag Then
                    CheckItem = False
                    Exit Function

                End If
            End If

            '不进行检查的情况
            If mFlag = 2 Then Exit Function

            '检查输入值
            For i As Integer = 0 To DataGridView1.RowCount - 1
                ' Combo-box rows are skipped. Only free-entry rows are range-checked.
                If Not TypeOf DataGridView1.Rows(i).Cells("Value") Is System.Windows.Forms.DataGridViewComboBoxCell Then

                    With DataGridView1.Rows(i).Cells
                        ' A cell that cannot be converted, such as empty text for a Long, throws,
                        ' and the Catch returns False.
                        m_tParameter.Min = CType(.Item("Min").Value, Long)
                        m_tParameter.Max = CType(.Item("Max").Value, Long)
                        m_tParameter.InpMax = CType(.Item("InpMax").Value, Double)
                        m_tParameter.InpMin = CType(.Item("InpMin").Value, Double)
                        m_tParameter.FloatPoint = CType(.Item("FloatPoint").Value, String)
                        m_tParameter.Formula = CType(.Item("Formula").Value, Integer)
                        m_tParameter.PCValue = CType(.Item("PCValue").Value, Long)
                        m_tParameter.Value = CType(.Item("Value").Value, Double)
                        tAbbrName = CType(.Item("AbbrName").Value, String)
                    End With


                    ' A row fails when its displayed Value is outside InpMin..InpMax or its
                    ' PCValue is outside Min..Max. For example, Value 12.5 with InpMax 10 adds
                    ' that row's AbbrName.
                    If m_tParameter.Value > m_tParameter.InpMax Or m_tParameter.Value < m_tParameter.InpMin _
                    Or m_tParameter.PCValue > m_tParameter.Max Or m_tParameter.PCValue < m_tParameter.Min Then
                        ' Each failing name ends with CR LF, so the message lists one name per
                        ' line.
                        If tMessage.Equals("") Then
                            tMessage = tAbbrName & (vbCr & vbLf)
                        Else
                            tMessage += tAbbrName & (vbCr & vbLf)
                        End If
                    End If
                End If
                ' DoEvents on every row keeps the window processing messages while a long grid is
                ' scanned.
                My.Application.DoEvents()

            Next


            tSVValue = ""
            ' The (SV) value is checked separately. A True result from CompareSVByMinMax is
            ' treated as out of range.
            Me.GetGridValueByAbbrName("(SV)", tSVValue)
            If Me.CompareSVByMinMax(tSVValue) = True Then
                If tMessage.Equals("") Then
                    tMessage = "(SV)" & (vbCr & vbLf)
                Else
                    tMessage += "(SV)" & (vbCr & vbLf)
                End If
            End If

            ' Only flag 1 shows the list and returns False. Other flags still build tMessage but
            ' return True.
            If mFlag = 1 Then
                If Not tMessage.Equals("") Then
                    ' The dialog layout is the header text, a blank line, the failing names, and
                    ' then the footer text.
                    tMessage = GetXMLMessage("errorInput4") & (vbCr & vbLf & vbCr & vbLf) & tMessage
                    tMessage += vbCr & vbLf & GetXMLMessage("errorMessage1") & (vbCr & vbLf & vbCr & vbLf)
                    MsgBox(tMessage, MsgBoxStyle.Critical, Me.Text)
                    CheckItem = False
                End If
            End If

        Catch ex As Exception
            CheckItem = False
        End Try


    End Function
#End Region
    'Check当前的Row是否为设定的最后一行

    Private Function CheckRowVisible(ByVal mRowIndex As Integer) As Boolean
        ' The result stays True when no later row is visible. An index at or after the last row
        ' skips the loop and also returns True.
        CheckRowVisible = True


        For i As Integer = mRowIndex + 1 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(i).Visible = True Then
                CheckRowVisible = False
                Exit For
            End If
        Next

        Return CheckRowVisible

    End Function


#Region "事件处理函数部分"
    '设定串口号
    Private Sub cmbPortName_Click(sender As Object, e As EventArgs) Handles cmbPortName.Click
        ' Calls SetSerialPortName with 0 on every click of the port list.
        SetSerialPortName(0)
    End Sub

    ''' <summary>
    ''' Fits DataGridView1 to Panel2 and scales every stored column width by one ratio, so the
    ''' columns keep their proportions.
    ''' </summary>
    Private Sub SplitContainer1_Resize(sender As Object, e As EventArgs) Handles SplitContainer1.Resize
        Dim tRatio As Double
        Dim tTotalWidth As Double
        Dim tWidth As Int32
        Dim tcontrol As Control = DirectCast(sender, Control)

        Dim tStoredWidth As Double

        ' A square size, including 0 by 0, ends the handler before any width is computed.
        If tcontrol.Size.Height = tcontrol.Size.Width Then Exit Sub

        DataGridView1.Height = tcontrol.Size.Height
        DataGridView1.Width = SplitContainer1.Panel2.Width - dataSplitterDistance1


        tWidth = SplitContainer1.Panel2.Width - dataSplitterDistance1
        ' The grid's columns may not exist yet. Without AbbrName, no width is changed.
        If IsNothing(DataGridView1.Columns("AbbrName")) Then Exit Sub

        tStoredWidth = 0

        ' Sums the stored widths. The loop stops before index 5 when the Discription column is
        ' hidden, so a hidden column takes no share.
        For i As Integer = 0 To gridColumnWidth.Length - 1
            If i = 5 And VisibleToolStripMenuItem1.Checked = False Then Exit For
            tStoredWidth += gridColumnWidth(i)
        Next
        tTotalWidth = tWidth - DataGridView1.RowHeadersWidth - dataSplitterDistance2

        ' Example: 600 pixels available and a stored sum of 500 give a ratio of 1.2, so a
        ' 100-pixel column becomes 120.
        tRatio = tTotalWidth / tStoredWidth

        With DataGridView1.Columns("AbbrName")
            ' The stored widths are overwritten, so the next resize scales from the new values.
            ' Setting Width also raises ColumnWidthChanged, which stores the same values again
            ' unless m_LoadEventFlag is set.
            gridColumnWidth(0) = Math.Round(gridColumnWidth(0) * tRatio)
            .Width = CType(gridColumnWidth(0), Int32)
        End With

        With DataGridView1.Columns("Name")
            gridColumnWidth(1) = Math.Round(gridColumnWidth(1) * tRatio)
            .Width = CType(gridColumnWidth(1), Int32)
        End With


        With DataGridView1.Columns("Value")
            gridColumnWidth(2) = Math.Round(gridColumnWidth(2) * tRatio)
            .Width = CType(gridColumnWidth(2), Int32)
        End With
        With DataGridView1.Columns("Unit")
            gridColumnWidth(3) = Math.Round(gridColumnWidth(3) * tRatio)
            .Width = CType(gridColumnWidth(3), Int32)
        End With
        With DataGridView1.Columns("Range")
            gridColumnWidth(4) = Math.Round(gridColumnWidth(4) * tRatio)
            .Width = CType(gridColumnWidth(4), Int32)
        End With
        With DataGridView1.Columns("Discription")
            ' The hidden column's stored width is scaled as well, so it matches the new layout
            ' when it is shown again.
            gridColumnWidth(5) = Math.Round(gridColumnWidth(5) * tRatio)

            If VisibleToolStripMenuItem1.Checked Then
                .Width = CType(gridColumnWidth(5), Int32)
            End If

        End With
    End Sub

    ''' <summary>
    ''' Copies the user's column widths into gridColumnWidth so SplitContainer1_Resize and the
    ''' Discription toggle start from them. This is skipped while m_LoadEventFlag is set.
    ''' </summary>
    Private Sub DataGridView1_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles DataGridView1.ColumnWidthChanged

        Try
            If m_LoadEventFlag Then Exit Sub

            With DataGridView1.Columns("AbbrName")
                gridColumnWidth(0) = .Width
            End With


            With DataGridView1.Columns("Name")
                gridColumnWidth(1) = .Width
            End With


            With DataGridView1.Columns("Value")
                gridColumnWidth(2) = .Width
            End With


            With DataGridView1.Columns("Unit")
                gridColumnWidth(3) = .Width
            End With


            With DataGridView1.Columns("Range")
                gridColumnWidth(4) = .Width
            End With


            With DataGridView1.Columns("Discription")

                ' While Discription is hidden its width is MinimumWidth. Not storing it keeps the
                ' saved width for when the column returns.
                If VisibleToolStripMenuItem1.Checked Then
                    gridColumnWidth(5) = .Width
                End If
            End With


        Catch ex As Exception
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try


    End Sub

    Private Sub VisibleToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VisibleToolStripMenuItem1.Click

        ' Shows or hides Discription according to the menu's Checked state. When shown, the width
        ' saved in gridColumnWidth(5) is restored.
        If VisibleToolStripMenuItem1.Checked Then
            If Not IsNothing(DataGridView1.Columns("Discription")) Then
                With DataGridView1.Columns("Discription")
                    .Visible = True
                    .Width = CType(gridColumnWidth(5), Int32)
                End With
            End If

        Else

            If Not IsNothing(DataGridView1.Columns("Discription")) Then
                With DataGridView1.Columns("Discription")
                    .Visible = False
                    ' The stored width is kept and restored when the column is shown again. The
                    ' smallest width a column takes is its MinimumWidth (Mono refuses less).
                    .Width = .MinimumWidth
                End With
            End If

        End If


    End Sub

    Private Sub VisibleToolStripMenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VisibleToolStripMenuItem2.Click
        ' Shows or hides both status labels together, following the menu's Checked state.
        If VisibleToolStripMenuItem2.Checked Then
            PILCToolStripStatusLabel.Visible = True
            SerNoToolStripStatusLabel.Visible = True
        Else
            PILCToolStripStatusLabel.Visible = False
            SerNoToolStripStatusLabel.Visible = False
        End If
    End Sub
    Private Sub mainForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize


        Dim tcontrol As Control = DirectCast(sender, Control)


        ' Uses the same square-size guard as SplitContainer1_Resize. Resizing SplitContainer1
        ' below raises its own Resize, which then lays out the grid.
        If tcontrol.Size.Height = tcontrol.Size.Width Then Exit Sub

        ' otherWidth and otherHeight are the margins left outside SplitContainer1. Its height runs
        ' from its top to the top of the status strip.
        SplitContainer1.Width = tcontrol.Size.Width - otherWidth

        SplitContainer1.Height = StatusStrip1.Top - SplitContainer1.Top - otherHeight


    End Sub

    Private Sub HelpToolStripMenuItem2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HelpToolStripMenuItem2.Click
        Dim tHelpForm As New HelpForm
        Try

            ' ShowDialog blocks until the help window closes. Dispose runs afterwards, whether or
            ' not ShowDialog threw.
            tHelpForm.ShowDialog()
        Catch ex As Exception
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try
        tHelpForm.Dispose()
    End Sub

    Private Sub HelpToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpToolStripMenuItem1.Click

        ' The help file is looked up under the folder of the running application.
        Dim tFilePath As String = My.Application.Info.DirectoryPath
        Try
            ' Path.Combine joins with the separator of the system. The language folder comes
            ' from My.Settings.Language, and a missing Help.htm is reported through
            ' MessageOutPut.
            Process.Start(IO.Path.Combine(tFilePath, My.Settings.Language, "Help.htm"))
        Catch ex As Exception
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try


    End Sub

    ''' <summary>
    ''' Sends one Modbus read request (function code 03 or 04) and reads the reply. It returns True
    ''' only when the port is open, the frame is built, a reply arrives, is read and passes
    ''' recvFunctionCode03_04. Every failure shows a message and returns False.
    ''' </summary>
    Private Function RcvVerSerial(ByVal funCode As Byte, ByVal sendStationNo As UInt16, ByVal sendAddress As UInt16, ByVal sendWordDatalen As UInt16) As Boolean

        Try

            ' False is the default, so each Exit Function below returns False.
            RcvVerSerial = False


            If Not SerialPort1.IsOpen Then
                MessageOutPut(GetXMLMessage("SerialPortConnectMessage"), E_MessageFlag.ErrorMessageStop)
                Exit Function
            End If

            m_sendMBC.Init()
            m_sendMBC.createFunctionCode03_04(funCode, sendStationNo, sendAddress, sendWordDatalen)

            ' A Modbus RTU read request is 8 bytes: station, function, two address bytes, two
            ' count bytes and a two-byte CRC.
            If m_sendMBC.sendBufferByte.Length <> 8 Then
                MessageOutPut(GetXMLMessage("errorDataLength"), E_MessageFlag.ErrorMessageStop)
                Exit Function
            End If

            SerialPort1.Write(m_sendMBC.sendBufferByte, 0, m_sendMBC.sendBufferByte.Length)

            SndWait()

            ' When RcvWait reports no reply, the receive buffer is reset to a single zero byte and
            ' an empty string before the error is shown.
            If Not RcvWait() Then
                m_sendMBC.recvBufferByte = New Byte(0) {}
                m_sendMBC.recvBufferString = ""
                m_sendMBC.InfoText = GetXMLMessage("errorDataAnswer")
                MessageOutPut(m_sendMBC.InfoText, E_MessageFlag.ErrorMessageStop)

                Exit Function
            End If

            If Not ReadSerialPortData() Then
                ' BitConverter.ToString keeps the received bytes as dash-separated hex pairs, such
                ' as "01-03-02".
                m_sendMBC.recvBufferString = BitConverter.ToString(m_sendMBC.recvBufferByte)
                m_sendMBC.InfoText = GetXMLMessage("errorDataLength")
                MessageOutPut(m_sendMBC.InfoText, E_MessageFlag.ErrorMessageStop)

                Exit Function
            End If

            '校验数据数据是否合法
            If m_sendMBC.recvFunctionCode03_04() = False Then
                MessageOutPut(m_sendMBC.InfoText, E_MessageFlag.ErrorMessageStop)
                Exit Function
            End If

            RcvVerSerial = True

        Catch ex As Exception
            ' Exceptions, such as a failed Write on the port, are reported here, and the result
            ' stays False.
            MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
        End Try


    End Function

#End Region

End Class
