' Holds program-wide constants and shared state (timing counts, column and grid names, file names,
' message and item lookups), small conversion helpers, and the TParameter class, which turns a raw
' device count into a display value and back. A caller sets a TParameter's Pvf, Pvb, Pvd, Formula
' and FloatPoint. It then either sets PCValue and calls FormulaToValue, which stores its result in
' Value for FormatValue and FormulaRound, or sets Value and calls FormulaToPCValue, which writes
' PCValue. GetXMLMessage reads m_MessageHashtable and GetXMLItem reads xmlItemsDoc, so both must
' be filled before a lookup can find anything. Several helpers catch their own errors, show a
' message box and return 0 or an empty string.
Option Explicit On 
Option Strict On

Imports System
Imports System.Collections
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Reflection
Imports Microsoft.VisualBasic
Imports System.Xml

''' <summary>
''' Members are declared in a Module, so they are shared across the program and can be used without
''' the Module name.
''' </summary>
Module Others
    '   制御機器共数
    Public Const FUNCTION_CODE_03 As Byte = &H3               'FUNCTION CODE
    Public Const FUNCTION_CODE_04 As Byte = &H4               'FUNCTION CODE
    Public Const FUNCTION_CODE_10 As Byte = &H10              'FUNCTION CODE
    Public Const FUNCTION_ERROR_CODE As Byte = &H80           '異常応答
    Public Const RECVSENDWORD_MAX As Byte = 57                'DATA SEND AND RECV MAX
    Public Const FUNCTION_10_LENTH As Byte = 8                'FUNCTION 10 LENTH
    Public Const FUNCTION_ERROR_LENTH As Byte = 5             'FUNCTION ERROR LENTH
    Public Const DATA_MAX As Byte = 127                       'DATA SEND AND RECV MAX
    Public Const WAITTIME As Integer = 2                      '２マイクロ秒
    Public Const WAITNUM As Integer = 200                     '送信ウェイト回数
    Public Const SENDSLEEPTIME As Integer = 50                'SEND受信SLEEP Time
    Public Const RECVWAITNUM As Integer = 400                 '受信ウェイト回数
    Public Const SENDWAITNUM As Integer = 400                 '送信ウェイト回数
    Public Const SENDWAITTIME1 As Integer = 1                 '送信Sleep SELECTするとき
    Public Const RECVWAITTIME1 As Integer = 1                 '受信Sleep SELECTするとき
    Public Const RETRYNUM As Integer = 3                      '再送回数
    Public Const SENDWAITTIME As Integer = 2500               '送信待機時間
    Public Const RECVWAITTIME As Integer = 20                 '受信待機時間

    ''' <summary>
    ''' COLUMN_ADRESS and COLUMN_ADDRESS below hold the same text, so either name selects the same
    ''' column; renaming the column means changing both.
    ''' </summary>
    Public Const COLUMN_ADRESS As String = "Adress"
    Public Const COLUMN_VALUE As String = "Value"
    Public Const COLUMN_PCVALUE As String = "PCValue"
    Public Const COLUMN_ABBRNAME As String = "AbbrName"
    Public Const COLUMN_NAME As String = "Name"
    Public Const COLUMN_MIN As String = "Min"
    Public Const COLUMN_MAX As String = "Max"
    Public Const COLUMN_INPMIN As String = "InpMin"
    Public Const COLUMN_INPMAX As String = "InpMax"
    Public Const COLUMN_FLOATPOINT As String = "FloatPoint"
    Public Const COLUMN_FORMULA As String = "Formula"
    Public Const COLUMN_BGCOLOR As String = "BGColor"
    Public Const COLUMN_RECALCULATION As String = "Recalculation"
    Public Const COLUMN_ATTRSTRING As String = "AttrString"
    Public Const COLUMN_DISCRIPTION As String = "Discription"
    Public Const COLUMN_BLOCK As String = "Block"
    Public Const COLUMN_ADDRESS As String = "Adress"
    Public Const COLUMN_MINMAX As String = "MinMax"
    Public Const COLUMN_PERVALUE As String = "PerValue"
    Public Const COLUMN_UNIT As String = "Unit"
    Public Const COLUMN_RANGE As String = "Range"
    Public Const COLUMN_INITVALUE As String = "InitValue"

    Public Const ABBR_PVF As String = "PvF"
    Public Const ABBR_PVB As String = "Pvb"
    ''' <summary>
    ''' When a TParameter's FloatPoint equals this text, the decimal count comes from Pvd instead of
    ''' from FloatPoint parsed as a number. The match uses Equals or Select Case with the default
    ''' binary comparison, so "PVD" or "pvd" do not match.
    ''' </summary>
    Public Const ABBR_PVD As String = "Pvd"
    Public Const ABBR_PVU As String = "PvU"
    Public Const ABBR_ALM1 As String = "ALM1"
    Public Const ABBR_ALM2 As String = "ALM2"
    Public Const ABBR_PVT As String = "PvT"
    Public Const ABBR_SV As String = "(SV)"
    Public Const ABBR_SVL As String = "Sv-L"
    Public Const ABBR_SVH As String = "Sv-H"

    ''' <summary>
    ''' 32767 is the largest signed 16-bit value and 65536 is 2^16, the number of distinct 16-bit
    ''' values.
    ''' </summary>
    Public Const MAXVALUE As Integer = 32767
    Public Const MAXINT As Integer = 65536
    Public Const DATA_ARRAY_MAX As Byte = 128
    Public Const FROMTO As String = "～"
    Public Const STREMPTY As String = ""
    Public Const KUBUN As String = ","
    Public Const PRTKUBUN As String = ","
    Public Const DATATABLENAME As String = "dataTable"
    Public Const GRIDABBRNAME As String = "gridAbbrName"
    Public Const GRIDPARANAME As String = "gridParaName"
    Public Const GRIDCOMMENTNAME As String = "gridCommentName"
    Public Const GRIDRANGENAME As String = "gridRangeName"
    Public Const GRIDVALUENAME As String = "gridValueName"
    Public Const GRIDUNITNAME As String = "gridUnitName"

    Public Const ERROR_NOTHING As Byte = 0
    Public Const ERROR_RESPONSENONE As Byte = 1
    Public Const ERROR_RESPONSENG As Byte = 2
    Public Const ERROR_CRC As Byte = 3
    Public Const ERROR_TimeOut As Byte = 4

    '   スレーブへの要求ファンクションコード
    Public Enum SlaveFuncCode As Byte
        ''' <summary>
        ''' The enum member takes its value from FUNCTION_CODE_03, so the two cannot drift apart.
        ''' </summary>
        Func03 = FUNCTION_CODE_03
    End Enum

    '   MessageOutPut の出力区分
    Public Enum E_MessageFlag
        MessageLogFile = 1          'ログのみ
        ErrorMessageLogFile = 2     'ログとエラー表示
        ErrorMessageStop = 3        'ログとエラー表示（処理中止）
    End Enum

    '   アセンブリ情報
    Public CONSTVER As String = CONSTVER1
    '   プロシージャー内では、CONST宣言は使用できない
    Public Const CONSTVER1 As String = "PXE Loader Version "
    Public Const CONSTPATH As String = ""
    ''' <summary>
    ''' Visual Basic strings do not escape backslashes, so each of these paths really starts with
    ''' two backslash characters.
    ''' </summary>
    Public Const XMLGROUPFILE As String = "\\Group.XML"                    'グループＸＭＬファイルのパス名
    Public Const XMLMESSAGEFILE As String = "\\Messages.XML"               'メッセージＸＭＬファイルのパス名
    Public Const XMLITEMFILE As String = "\\Itemes.XML"
    Public Const XMLPARAMETERFILE As String = "\\ParameterData.XML"        'パラメータＸＭＬファイルのパス名
    Public Const PDFHELPFILE As String = "\\Help.htm"                       'ヘルプファイルのパス名
    Public Const VERSTRING As String = "Ver:"
    ''' <summary>
    ''' PILCSTRING_45 and PILCSTRING hold identical text, and PILCSTRING1 is the leading part of
    ''' both.
    ''' </summary>
    Public Const PILCSTRING_45 As String = "PILC:PXE*"
    Public Const PILCSTRING As String = "PILC:PXE*"
    Public Const PILCSTRING1 As String = "PILC:"
    Public Const SERNOSTRING As String = "SerNo:"
    Public Const CSOFTVER As String = "E09"

    '   フォーム関連定数
    Public Const TREEITEMHEIGHT As Integer = 20                'アイテムツリーの表示高さ  
    Public Const GRIDROWHEIGHT As Integer = 34                 'ロギンググリッドの表示高さ
    Public Const INPUTMAXVALUE As Integer = 9999               '入力最大値
    Public Const INPUTMINVALUE As Integer = -1999              '入力最小値

    '   共通メッセージ(XML)
    Public m_MessageHashtable As New System.Collections.Hashtable '共通メッセージハッシュテーブル
    Public m_Language As String                         '　言語設定
    Public m_newFont As System.Drawing.Font             '　文字フォント設定

    ''' <summary>
    ''' GetXMLItem searches this document and returns empty text while it is Nothing.
    ''' </summary>
    Public xmlItemsDoc As XmlDocument

    '   フォーム関連定数
    Public m_ModeSelect As Integer                   'アイテム設定モードカウンタ

    ' WEB表示用
    Public EncodingCode As String = "utf-8"
    ' ----------------------------------------------
    ' データグリッドビュー用列幅
    ' ----------------------------------------------
    Public gridColumnWidth As Double() = {56, 180, 170, 38, 100, 254}
    ''' <summary>
    ''' Both width arrays have six entries, so the same index refers to the same column position in
    ''' each.
    ''' </summary>
    Public txtColumnWidth As Double() = {16, 64, 56, 8, 24, 0}

    Public otherWidth As Integer = 14       'ALLGRID SCROLLBAR
    Public otherHeight As Integer = 4      'ALLGRID SCROLLBAR

    Public splitterDistance As Integer = 146
    Public dataSplitterDistance1 As Integer = 10
    Public dataSplitterDistance2 As Integer = 20

    ''' <summary>
    ''' Passed to ChangeAdress, 40114 would give (40114 Mod 10000) - 1 = 113.
    ''' </summary>
    Public Const FROMCTRLADRESS As Integer = 40114  'データを取得するアドレス
    Public Const FROMCTRLVALUE As Integer = 64      'データを取得するデータ数


    ''' <summary>
    ''' A Formula equal to this value selects the minutes-and-seconds handling in TParameter. It
    ''' also skips the FloatPoint and Pvd decimal rules in FormulaToValue, FormatValue and
    ''' FormulaToPCValue, and makes FormulaRound use two decimals.
    ''' </summary>
    Public Const TIME_DATA_TYPE As Integer = 8
    ''' <summary>
    ''' FormatValue formats time values with this pattern, and Formula8ToPCValue splits this
    ''' formatted text at the "." to read its two parts, so changing the pattern changes how time
    ''' input is parsed.
    ''' </summary>
    Public TIME_FORMAT As String = "0.00"


    '
    ' -------------------------------------------------------------------- 共通ロジック
    '  機能  : DBNullチェックを行い Long に変換
    '  入力  : cItem          : 変換項目
    ' -------------------------------------------------------------------- 
    '
    Public Function ChgDBItemToLong(ByVal cItem As Object) As Long
        ' DBNull becomes 0. Any other value goes through CLng, which rounds halves to even, so 2.5
        ' gives 2 and 3.5 gives 4. Text that is not numeric, or a value outside the Long range,
        ' shows the error in a message box and returns 0.
        Try
            If IsDBNull(cItem) Then
                ChgDBItemToLong = 0
            Else
                ChgDBItemToLong = CLng(cItem)
            End If
        Catch ex As Exception
            ChgDBItemToLong = 0
            MsgBox(ex.Message, MsgBoxStyle.Critical, "")
        End Try
    End Function

    '
    ' -------------------------------------------------------------------- 共通ロジック
    '  機能  : DBNullチェックを行い Short に変換
    '  入力  : cItem          : 変換項目
    ' -------------------------------------------------------------------- 
    '
    Public Function ChgDBItemToShort(ByVal cItem As Object) As Short
        ' Same pattern as ChgDBItemToLong, but with CShort, so anything outside -32768 to 32767
        ' (for example 40000) shows an error box and returns 0.
        Try
            If IsDBNull(cItem) Then
                ChgDBItemToShort = 0
            Else
                ChgDBItemToShort = CShort(cItem)
            End If
        Catch ex As Exception
            ChgDBItemToShort = 0
            MsgBox(ex.Message, MsgBoxStyle.Critical, "")
        End Try
    End Function


    '
    ' -------------------------------------------------------------------- 共通ロジック
    '  機能  : DBNullチェックを行い Double に変換
    '  入力  : cItem          : 変換項目
    ' -------------------------------------------------------------------- 
    '
    Public Function ChgDBItemToDouble(ByVal cItem As Object) As Double
        ' DBNull gives 0; text is parsed by CDbl with the current culture's number format, and
        ' failures show an error box and return 0.
        Try
            If IsDBNull(cItem) Then
                ChgDBItemToDouble = 0
            Else
                ChgDBItemToDouble = CDbl(cItem)
            End If
        Catch ex As Exception
            ChgDBItemToDouble = 0
            MsgBox(ex.Message, MsgBoxStyle.Critical, "")
        End Try
    End Function

    '
    ' -------------------------------------------------------------------- 共通ロジック
    '  機能  : DBNullチェックを行い String に変換
    '  入力  : cItem          : 変換項目
    ' -------------------------------------------------------------------- 
    '
    Public Function ChgDBItemToString(ByVal cItem As Object) As String
        ' DBNull gives an empty string; numbers are turned into text using the current culture's
        ' format.
        Try
            If IsDBNull(cItem) Then
                ChgDBItemToString = ""
            Else
                ChgDBItemToString = CStr(cItem)
            End If
        Catch ex As Exception
            ChgDBItemToString = ""
            MsgBox(ex.Message, MsgBoxStyle.Critical, "")
        End Try
    End Function

    '
    ' -------------------------------------------------------------------- 共通ロジック
    '  機能  : バイトを文字に変換（0 は空白）
    '  入力  : cItem          : 変換項目
    ' -------------------------------------------------------------------- 
    '
    Public Function ChgToChar(ByVal cItem As Byte) As String
        ' A zero byte becomes a single space, so zero-filled fields show as blanks. Other bytes
        ' map to the character with the same code, so 65 gives "A".
        Try
            If cItem = &H0 Then
                ChgToChar = " "
            Else
                ChgToChar = CStr(Convert.ToChar(cItem))
            End If
        Catch ex As Exception
            ChgToChar = ""
            MsgBox(ex.Message, MsgBoxStyle.Critical, "")
        End Try
    End Function

    ''' <summary>
    ''' Holds one parameter's conversion settings together with both forms of its value: the raw
    ''' count PCValue and the unit value Value. FormulaToValue goes from count to unit value and
    ''' FormulaToPCValue goes back. They must use the same Formula, FloatPoint, Pvd, Pvf and Pvb for
    ''' the round trip to match.
    ''' </summary>
    Public Class TParameter
        Private m_Pvf As Long
        Private m_Pvb As Long
        Private m_Pvd As Integer
        Private m_AbbrName As String
        Private m_Value As Double
        ''' <summary>
        ''' Keeps the unit value during FormulaToPCValue so that the Pvd scaling applied to m_Value
        ''' does not last after the call.
        ''' </summary>
        Private mtValue As Double
        Private m_PCValue As Long
        Private m_FloatPoint As String
        Private m_Min As Long
        Private m_Max As Long
        Private m_InpMin As Double
        Private m_InpMax As Double
        Private m_Formula As Integer
        Private m_Unit As String
        Private m_Range As String

        ''' <summary>
        ''' m_AbbrName and m_FloatPoint are not set here and stay Nothing. FloatPoint must be
        ''' assigned before FormulaToValue, FormulaRound or FormulaToPCValue, because they call
        ''' Equals on it.
        ''' </summary>
        Public Sub New()
            m_Pvf = 0
            m_Pvb = 0
            m_Pvd = 0
            m_Value = 0
            mtValue = 0
            m_PCValue = 0
            m_Min = 0
            m_Max = 0
            m_InpMin = 0
            m_InpMax = 0
            m_Formula = 0
            m_Unit = ""
            m_Range = ""
        End Sub

        ''' <summary>
        ''' Pvf and Pvb are the two ends of the span used by formulas 1 and 2. If Pvf equals Pvb,
        ''' the reverse conversion divides by zero and FormulaToPCValue returns False.
        ''' </summary>
        Public Property Pvf() As Long
            Get
                Return m_Pvf
            End Get
            Set(ByVal value As Long)
                m_Pvf = value
            End Set
        End Property

        Public Property Pvb() As Long
            Get
                Return m_Pvb
            End Get
            Set(ByVal value As Long)
                m_Pvb = value
            End Set
        End Property

        ''' <summary>
        ''' Decimal count used only when FloatPoint equals ABBR_PVD.
        ''' </summary>
        Public Property Pvd() As Integer
            Get
                Return m_Pvd
            End Get
            Set(ByVal value As Integer)
                m_Pvd = value
            End Set
        End Property

        Public Property AbbrName() As String
            Get
                Return m_AbbrName
            End Get
            Set(ByVal value As String)
                m_AbbrName = value
            End Set
        End Property

        ''' <summary>
        ''' Unit value; FormulaToValue and FormulaRound overwrite it, and FormatValue reads it.
        ''' </summary>
        Public Property Value() As Double
            Get
                Return m_Value
            End Get
            Set(ByVal value As Double)
                m_Value = value
            End Set
        End Property


        Public Property PCValue() As Long
            Get
                Return m_PCValue
            End Get
            Set(ByVal value As Long)
                m_PCValue = value
            End Set
        End Property


        ''' <summary>
        ''' Either ABBR_PVD or the decimal count written as text; text that CInt cannot parse counts
        ''' as 0 decimals.
        ''' </summary>
        Public Property FloatPoint() As String
            Get
                Return m_FloatPoint
            End Get
            Set(ByVal value As String)
                m_FloatPoint = value
            End Set
        End Property

        ''' <summary>
        ''' Min and Max are only stored; no method of this class checks Value or PCValue against
        ''' them.
        ''' </summary>
        Public Property Min() As Long
            Get
                Return m_Min
            End Get
            Set(ByVal value As Long)
                m_Min = value
            End Set
        End Property

        Public Property Max() As Long
            Get
                Return m_Max
            End Get
            Set(ByVal value As Long)
                m_Max = value
            End Set
        End Property

        Public Property InpMin() As Double
            Get
                Return m_InpMin
            End Get
            Set(ByVal value As Double)
                m_InpMin = value
            End Set
        End Property

        Public Property InpMax() As Double
            Get
                Return m_InpMax
            End Get
            Set(ByVal value As Double)
                m_InpMax = value
            End Set
        End Property

        ''' <summary>
        ''' Selects the conversion: 1, 2, 3, 4, 6, 7 and 8 have their own formulas, and any other
        ''' number, 5 included, passes the value through unchanged.
        ''' </summary>
        Public Property Formula() As Integer
            Get
                Return m_Formula
            End Get
            Set(ByVal value As Integer)
                m_Formula = value
            End Set
        End Property

        Public Property Unit() As String
            Get
                Return m_Unit
            End Get
            Set(ByVal value As String)
                m_Unit = value
            End Set
        End Property

        Public Property Range() As String
            Get
                Return m_Range
            End Get
            Set(ByVal value As String)
                m_Range = value
            End Set
        End Property

        '   FORMULA 1 に従ったPCVALUEから該当単位への変換
        Public Function Formula1ToValue() As Double
            Try
                ' Maps a PCValue of 0 to 10000 onto Pvb to Pvf: with Pvb 0 and Pvf 1000, a PCValue
                ' of 2500 gives 2500 * 1000 / 10000 + 0 = 250. The product is Long arithmetic, so
                ' an overflow is caught and gives 0.
                Formula1ToValue = (m_PCValue * (m_Pvf - m_Pvb)) / 10000 + m_Pvb     '四捨五入は行わない
            Catch ex As Exception
                Formula1ToValue = 0
                Exit Function
            End Try
        End Function

        '   FORMULA 2 に従ったPCVALUEから該当単位への変換
        Public Function Formula2ToValue() As Double
            Try
                ' Same scaling without the Pvb offset: a span of 200 and a PCValue of 5000 give
                ' 100.
                Formula2ToValue = (m_PCValue * (m_Pvf - m_Pvb)) / 10000     '四捨五入は行わない
            Catch ex As Exception
                Formula2ToValue = 0
                Exit Function
            End Try
        End Function

        '   FORMULA 3 に従ったPCVALUEから該当単位への変換
        Public Function Formula3ToValue() As Double
            ' Formulas 3, 4, 6 and 7 divide by 10, 100, 1000 and 10000; for example, 1234 gives
            ' 123.4 under formula 3.
            Formula3ToValue = m_PCValue / 10
        End Function

        '   FORMULA 4 に従ったPCVALUEから該当単位への変換
        Public Function Formula4ToValue() As Double
            Formula4ToValue = m_PCValue / 100
        End Function

        '   FORMULA 6 に従ったPCVALUEから該当単位への変換
        Public Function Formula6ToValue() As Double
            Formula6ToValue = m_PCValue / 1000
        End Function

        '   FORMULA 7 に従ったPCVALUEから該当単位への変換
        Public Function Formula7ToValue() As Double
            Formula7ToValue = m_PCValue / 10000
        End Function

        '   FORMULA 8 に従ったPCVALUEから該当単位への変換(時間　分　秒）
        Public Function Formula8ToValue() As Double
            ' Integer-divides by 60 and puts the remainder after the point as hundredths, so 125
            ' gives 2 + 5/100 = 2.05.
            Formula8ToValue = m_PCValue \ 60 + (m_PCValue Mod 60) / 100
        End Function

        '  Formula に従ったPCVALUEから該当単位への変換
        Public Function FormulaToValue() As Double
            ' Runs the selected formula, applies the decimal rule, stores the result in m_Value
            ' and also returns it. There is no Try here, so a FloatPoint of Nothing or an invalid
            ' decimal count raises an exception to the caller.
            Dim lFormula As Integer
            Dim retFormulaToValue As Double
            Select Case m_Formula
                Case 1
                    retFormulaToValue = Me.Formula1ToValue()
                Case 2
                    retFormulaToValue = Me.Formula2ToValue()
                Case 3
                    retFormulaToValue = Me.Formula3ToValue()
                Case 4
                    retFormulaToValue = Me.Formula4ToValue()
                Case 6
                    retFormulaToValue = Me.Formula6ToValue()
                Case 7
                    retFormulaToValue = Me.Formula7ToValue()
                Case 8
                    retFormulaToValue = Me.Formula8ToValue()
                Case Else
                    retFormulaToValue = m_PCValue
            End Select

            ' With ABBR_PVD the result is divided by 10^Pvd without rounding; for example, formula
            ' 3 with PCValue 1234 and Pvd 1 gives 123.4 / 10 = 12.34. Otherwise the result is
            ' rounded to the FloatPoint count, so "0" turns 123.4 into 123.
            If m_Formula <> TIME_DATA_TYPE Then
                If m_FloatPoint.Equals(ABBR_PVD) Then
                    retFormulaToValue = retFormulaToValue / (10 ^ m_Pvd)
                Else
                    Try
                        lFormula = CInt(m_FloatPoint)
                    Catch ex As Exception
                        lFormula = 0
                    End Try
                    ' AwayFromZero turns 2.5 into 3 and -2.5 into -3. Math.Round accepts only 0 to
                    ' 15 decimals, so other counts throw.
                    retFormulaToValue = Math.Round(retFormulaToValue, lFormula, MidpointRounding.AwayFromZero)
                End If
            End If
            ' Stored so that FormatValue and FormulaRound can work on the converted value without
            ' converting again.
            m_Value = retFormulaToValue
            Return retFormulaToValue
        End Function
        '  Formula に従ったPCVALUEから該当単位への変換
        Public Function FormatValue() As String
            Dim lFormula As Integer
            Dim lrzValue As Double
            Try
                ' Time values bypass the decimal rules and always show two decimals through
                ' TIME_FORMAT, so 2.05 prints as "2.05".
                If m_Formula <> TIME_DATA_TYPE Then
                    Select Case m_FloatPoint
                        Case ABBR_PVD
                            lFormula = m_Pvd
                        Case Else
                            Try
                                lFormula = CInt(m_FloatPoint)
                            Catch ex As Exception
                                lFormula = 0
                            End Try
                    End Select
                    ' A count above 15 also makes Math.Round throw, and the catch returns "0".
                    lrzValue = Math.Round(m_Value, lFormula, MidpointRounding.AwayFromZero)
                    ' Each place count gets that many decimals, so 4 places show 1.2346 as
                    ' "1.2346". A count of 0 prints as a whole number. A negative place count
                    ' makes Math.Round throw and the result is "0".
                    Select Case lFormula
                        Case 1
                            FormatValue = Format(lrzValue, "0.0")
                        Case 2
                            FormatValue = Format(lrzValue, "0.00")
                        Case 3
                            FormatValue = Format(lrzValue, "0.000")
                        Case Is > 3
                            FormatValue = Format(lrzValue, "0." & New String("0"c, lFormula))
                        Case Else
                            ' For a count of 0 the value is already whole, so CLng only drops the
                            ' decimal part from the text; 123.5 was already rounded to 124 and
                            ' prints "124".
                            FormatValue = CLng(Math.Round(lrzValue, lFormula, MidpointRounding.AwayFromZero)).ToString()
                    End Select
                Else
                    FormatValue = Format(m_Value, TIME_FORMAT)
                End If
            Catch ex As Exception
                FormatValue = CStr(0)
                Exit Function
            End Try
        End Function


        '　FORMULA TOVALUE を単位の小数点にする
        Public Function FormulaRound() As Double
            ' Rounds m_Value in place and returns it. Unlike FormulaToValue, Pvd is used as a
            ' decimal count here rather than as a divisor, so 1.25 with one decimal becomes 1.3.
            ' Time values always keep two decimals. Without a Try, a FloatPoint of Nothing or an
            ' invalid count throws to the caller.
            Dim lFormula As Integer
            Dim retFormulaRound As Double

            retFormulaRound = 0
            '  時間分秒系を除く　Formula8 以外
            If Me.m_Formula <> TIME_DATA_TYPE Then
                lFormula = 0
                '   小数点に従った丸め込み
                If m_FloatPoint.Equals(ABBR_PVD) Then
                    lFormula = m_Pvd
                Else
                    Try
                        lFormula = CInt(m_FloatPoint)
                    Catch ex As Exception
                        lFormula = 0
                    End Try
                End If
            Else
                '   Formula8 の場合は強制的に小数点第２位としておく
                lFormula = 2
            End If
            retFormulaRound = Math.Round(m_Value, lFormula, MidpointRounding.AwayFromZero)
            m_Value = retFormulaRound
            Return retFormulaRound
        End Function

        '   Value を PVDから PCValue に変換する
        '   RZValueからPCValue -> FORMULA(単位型式)に応じた値と小数点に値する
        ' 　PVDにより演算を行う場合は、単位から PVD倍した値に変換する必要あり。
        '   FormulaToPCValueでPVDによる演算(空白)が行われる。
        Public Function Formula1ToPCValue(ByRef mValue As Double) As Boolean
            ' Reverses formula 1: with Pvb -100 and Pvf 100, a Value of 0 gives (0 + 100) * 10000
            ' / 200 = 5000. A zero span gives Infinity or NaN rather than an exception, so this
            ' still returns True, and the CLng in FormulaToPCValue then fails.
            Formula1ToPCValue = True
            Try
                mValue = Math.Round((m_Value - m_Pvb) * 10000 / (m_Pvf - m_Pvb), 0, MidpointRounding.AwayFromZero)     '四捨五入を行う
            Catch ex As Exception
                Formula1ToPCValue = False
                Exit Function
            End Try
        End Function

        Public Function Formula2ToPCValue(ByRef mValue As Double) As Boolean
            Formula2ToPCValue = True
            Try
                ' Reverses formula 2: a Value of 100 over a span of 200 gives 5000.
                mValue = Math.Round(m_Value * 10000 / (m_Pvf - m_Pvb), 0, MidpointRounding.AwayFromZero)     '四捨五入を行う
            Catch ex As Exception
                Formula2ToPCValue = False
                Exit Function
            End Try
        End Function

        ''' <summary>
        ''' Formulas 3, 4, 6 and 7 only multiply and leave rounding to FormulaToPCValue; for
        ''' example, 12.34 * 10 = 123.4 later becomes 123.
        ''' </summary>
        Public Function Formula3ToPCValue(ByRef mValue As Double) As Boolean
            Formula3ToPCValue = True
            Try
                mValue = m_Value * 10
            Catch ex As Exception
                Formula3ToPCValue = False
                Exit Function
            End Try
        End Function

        Public Function Formula4ToPCValue(ByRef mValue As Double) As Boolean
            Formula4ToPCValue = True
            Try
                mValue = m_Value * 100
            Catch ex As Exception
                Formula4ToPCValue = False
                Exit Function
            End Try
        End Function

        Public Function Formula6ToPCValue(ByRef mValue As Double) As Boolean
            Formula6ToPCValue = True
            Try
                mValue = m_Value * 1000
            Catch ex As Exception
                Formula6ToPCValue = False
                Exit Function
            End Try
        End Function

        Public Function Formula7ToPCValue(ByRef mValue As Double) As Boolean
            Formula7ToPCValue = True
            Try
                mValue = m_Value * 10000
            Catch ex As Exception
                Formula7ToPCValue = False
                Exit Function
            End Try
        End Function

        Public Function Formula8ToPCValue(ByRef mValue As Double) As Boolean
            ' Reads a value written as whole part and two digits, such as 2.05, and gives whole *
            ' 60 + digits = 125. The whole part may be at most 99 and the two digits at most 59,
            ' so the largest result is 99 * 60 + 59 = 5999.
            Dim tmpSF As String()
            Formula8ToPCValue = True
            Try
                tmpSF = Format(m_Value, TIME_FORMAT).ToString().Split(CChar("."))
                ' Over the limit returns False without touching mValue; for example, 1.75 is
                ' refused because 75 > 59.
                If CLng(tmpSF(0)) > 99 Then
                    Formula8ToPCValue = False
                    Exit Function
                End If
                If tmpSF.Length > 1 Then
                    If CLng(tmpSF(1)) > 59 Then
                        Formula8ToPCValue = False
                        Exit Function
                    End If
                End If
                If tmpSF.Length > 1 Then
                    ' When the formatted text has no ".", only the whole part is used.
                    mValue = CLng(tmpSF(0)) * 60 + CLng(tmpSF(1))
                Else
                    mValue = CLng(tmpSF(0)) * 60
                End If
            Catch ex As Exception
                Formula8ToPCValue = False
                Exit Function
            End Try
        End Function


        '  Formula に従った単位の数値から PCVALUEへの変換
        '  該当単位からPCVALUEに変換する場合、小数点にしたがって演算を行うために使用する。
        Public Function FormulaToPCValue(ByRef mretValue As Long) As Boolean
            ' Saves Value, applies the Pvd scaling, runs the selected reverse formula, restores
            ' Value, and then rounds the result to a Long. For example, formula 3 with FloatPoint
            ' ABBR_PVD, Pvd 1 and Value 12.3 becomes 123, then 1230, which FormulaToValue turns
            ' back into 12.3.
            Dim mValue As Double
            FormulaToPCValue = True
            mretValue = 0
            Try
                mtValue = Me.m_Value    '　該当単位数値
                mValue = 0              '　計算用PCVALUE
                ' PCValue is cleared before converting, so a failed conversion leaves it at 0
                ' rather than at its earlier value, and mretValue is 0 as well.
                m_PCValue = 0           '　変換後PCVALUE
                If (m_Formula <> TIME_DATA_TYPE) Then
                    '   PVDはエンジニヤリング単位に変換する。
                    If m_FloatPoint.Equals(ABBR_PVD) Then            '小数点別の変換はPVD_OR_ALLにより変更する。
                        ' Multiplying by 10^Pvd undoes the division that FormulaToValue applies
                        ' for ABBR_PVD, so the reverse formulas get the undivided value.
                        m_Value = m_Value * (10 ^ m_Pvd)             'PVD による *演算で 値は取得され、後にInt変換される
                    End If
                End If

                Select Case m_Formula
                    Case 1
                        FormulaToPCValue = Formula1ToPCValue(mValue)
                    Case 2
                        FormulaToPCValue = Formula2ToPCValue(mValue)
                    Case 3
                        FormulaToPCValue = Formula3ToPCValue(mValue)
                    Case 4
                        FormulaToPCValue = Formula4ToPCValue(mValue)
                    Case 6
                        FormulaToPCValue = Formula6ToPCValue(mValue)
                    Case 7
                        FormulaToPCValue = Formula7ToPCValue(mValue)
                    Case 8
                        FormulaToPCValue = Formula8ToPCValue(mValue)
                    Case Else
                        mValue = m_Value
                End Select
                '   最後にMAXMIN確認Errorとならないため戻す。
                '   ERRORの場合、不正な値が影響しないため、それでよいかも。
                m_Value = mtValue
                '   PCValueを丸め込む。
                If FormulaToPCValue Then
                    ' Rounds halves away from zero, so 123.5 gives 124. Infinity, NaN or a value
                    ' beyond the Long range makes CLng throw, and the catch returns False with
                    ' PCValue left at 0.
                    mretValue = CLng(Math.Round(mValue, 0, MidpointRounding.AwayFromZero))
                    '   該当の変換で値が取得されている場合のみMoveしておく。
                    m_PCValue = mretValue         '算出PCValueの格納
                End If
            Catch ex As Exception
                FormulaToPCValue = False
                Exit Function
            End Try
        End Function
        ''' <summary>
        ''' Pads with len zeros and then keeps the last len characters. So 5 with len 8 gives
        ''' "00000101", while 300 with len 8 keeps only its low 8 bits, "00101100". Negative values
        ''' come out in 64-bit two's complement, so -1 with len 4 gives "1111". A negative len makes
        ''' Substring throw.
        ''' </summary>
        Public Function ChangeToBinary(ByVal mValue As Long, ByVal len As Integer) As String
            Dim mPackString As String = ""
            '   FILLを入れておく
            For cnt As Integer = 0 To len - 1
                mPackString += "0"
            Next

            mPackString = mPackString & Convert.ToString(mValue, 2)
            Return mPackString.Substring(mPackString.Length - len, len)
        End Function
    End Class

    '
    ' -------------------------------------------------------------------- 共通ロジック
    '  機能  : コンボボックス項目から文字列のインデックスを求める
    '  入力  : cItem          : 項目コレクション
    '          value          : 検索文字列
    ' -------------------------------------------------------------------- 
    '
    Public Function GetIndexByString(ByVal cItem As DataGridViewComboBoxCell.ObjectCollection, ByVal value As String) As Integer
        ' Returns the index of the first item whose Equals matches the text; string items compare
        ' case-sensitively. When nothing matches, the result is 0, which is the same as a match at
        ' the first item.
        Dim i As Integer
        Dim mindex As Integer = 0

        For i = 0 To cItem.Count - 1
            If cItem(i).Equals(value) Then
                Return i
            End If
        Next

        Return mindex
    End Function

    '
    ' -------------------------------------------------------------------- 共通ロジック
    '  機能  : debug 用ログ出力
    '  入力  : logLine          : LOG項目
    '  出力  : none
    ' -------------------------------------------------------------------- 
    '
    Public Sub LogWrite(ByVal logLine As Object)
        ' The "/" in the date format is replaced by the current culture's date separator. Each
        ' call opens, appends to and closes the file.
        Try
            ' One line with date and time, appended to <program>.log in the program's folder.
            IO.File.AppendAllText(IO.Path.Combine(My.Application.Info.DirectoryPath, My.Application.Info.AssemblyName & ".log"), _
                                  Format(Now, "yyyy/MM/dd HH:mm:ss") & " " & CStr(logLine) & vbCrLf)
        Catch ex As Exception
            ' A log that cannot be written does not stop the program.
        End Try
    End Sub

    '
    ' -------------------------------------------------------------------- 共通ロジック
    '  機能  : wait処理をcpuをreleaseして行う。
    '  入力  : tTime            : タイマータイム
    '  出力  : none
    ' -------------------------------------------------------------------- 
    '
    Public Sub Sleep(ByVal tTime As Long)
        ' DoEvents runs before and after the pause so that queued window messages are handled and
        ' the form keeps repainting. The thread is still blocked during the sleep, and other event
        ' handlers may run inside these calls. The time is in milliseconds and must fit in an
        ' Integer.
        My.Application.DoEvents()
        System.Threading.Thread.Sleep(CInt(tTime))
        My.Application.DoEvents()
    End Sub

    '
    ' -------------------------------------------------------------------- 共通ロジック
    '  機能  : アドレスを求める。
    '  入力  : mAdress            : 項目
    ' -------------------------------------------------------------------- 
    Public Function ChangeAdress(ByVal mAdress As Long) As Long
        ' Keeps the last four decimal digits and subtracts one: 40114 gives 113, 40001 gives 0,
        ' and 10000 gives -1.
        ChangeAdress = (mAdress Mod 10000) - 1
    End Function

    '
    ' -------------------------------------------------------------------- 共通ロジック
    '  機能  : 共通メッセージ取得
    '  入力  : mItem            : 項目
    ' -------------------------------------------------------------------- 
    '
    Public Function GetXMLMessage(ByVal mItem As String) As String
        ' A key that is not in the table raises no error and gives no text. A Nothing key makes
        ' the Hashtable throw, which shows an error box and returns an empty string.
        GetXMLMessage = ""
        Try
            GetXMLMessage = CStr(m_MessageHashtable(mItem))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "")
        End Try
    End Function
    '
    ' -------------------------------------------------------------------- 共通ロジック
    '  機能  : 各アイテムXMLから項目取得
    '  入力  : mItem            : 項目
    '          mToolTip         : ツールチップ
    ' -------------------------------------------------------------------- 
    '
    Public Function GetXMLItem(ByVal mItem As String, ByRef mToolTip As String) As String
        ' Scans every setting element in the document for the first one whose name attribute
        ' matches exactly. It returns that element's text attribute and puts its tooltiptext
        ' attribute in mToolTip. A missing attribute reads as empty text. With no match or no
        ' document, both results stay empty.
        GetXMLItem = ""
        Try
            mToolTip = ""
            If Not xmlItemsDoc Is Nothing Then
                For Each settingNode As XmlNode In xmlItemsDoc.SelectNodes("//setting")
                    Dim xmlEle As XmlElement = DirectCast(settingNode, XmlElement)
                    ' The "//setting" path selects only elements, so the DirectCast above always
                    ' holds.
                    If xmlEle.GetAttribute("name").Equals(mItem) Then
                        GetXMLItem = xmlEle.GetAttribute("text")
                        mToolTip = xmlEle.GetAttribute("tooltiptext")
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, GetXMLMessage("FormTitle"))
        End Try
    End Function


    '
    ' -------------------------------------------------------------------- 共通ロジック
    '  機能  : 文字列を Double に変換
    '  入力  : mItem            : 変換文字列
    ' -------------------------------------------------------------------- 
    '
    Public Function StringToDouble(ByVal mItem As String) As Double
        ' Nothing and empty text give 0. Other text goes through CDbl using the current culture,
        ' with no Try, so non-numeric text throws to the caller instead of showing a message box.
        StringToDouble = 0

        ' AndAlso stops before Equals when mItem is Nothing.
        If Not IsNothing(mItem) AndAlso (mItem.Equals("") = False) Then
            StringToDouble = CDbl(mItem)
        End If
    End Function


End Module
