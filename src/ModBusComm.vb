''' <summary>
''' Builds Modbus RTU request frames for function codes 03, 04 and 10 and checks the replies against
''' the request that was built. A create call stores the station number, converted address, function
''' code and word count in the public fields, then fills sendBufferByte with a frame that ends in a
''' CRC. The caller then fills recvBufferByte, can poll recvFunctionEnd to learn when a whole reply
''' has arrived, and calls the matching recv function, which compares the reply with those stored
''' fields. Failures are reported through InfoText, a message looked up by key, and through ErrorNo.
''' Exceptions are shown in a message box instead of propagating.
''' </summary>
Public Class ModBusComm

#Region "変数定義"
    Public StationNo As Byte                '局番
    Public Address As UInt16                'アドレス
    Public FunctionCode As Byte             'ファンク0ションコード
    Public WriteWordData(DATA_MAX) As UInt16     'ライトデータ
    ''' <summary>
    ''' ReadWordData is filled only by recvFunctionCode03_04, from index 0 up to the received word
    ''' count; the upper bound DATA_MAX gives DATA_MAX+1 elements.
    ''' </summary>
    Public ReadWordData(DATA_MAX) As UInt16      'リードデータ
    Public WordDataLength As UInt16         'ワードデータ数
    ''' <summary>
    ''' The create functions resize sendBufferByte with ReDim. The recv functions expect
    ''' recvBufferByte to hold exactly one reply frame, since they check its total length.
    ''' </summary>
    Public sendBufferByte(0) As Byte         '送信データバイト
    Public recvBufferByte(0) As Byte         '受信データバイト
    Public sendBufferString As String = ""   '送信データ文字
    Public recvBufferString As String = ""   '受信データ文字

    ''' <summary>
    ''' Every failed check sets this to 1, and only Init sets it back to 0, so it stays 1 through
    ''' later successful exchanges until Init is called.
    ''' </summary>
    Public ErrorNo As Byte  'エラーが発生するかどうかの制御フラグ
    Public InfoText As String   'エラー内容
    Public recvFlag As Boolean

#End Region

#Region "関数定義(ファンクションコード別）"

    ''' <summary>
    ''' Clears the request header fields and the message state before a new exchange; the data
    ''' arrays, WordDataLength and the byte buffers keep their contents.
    ''' </summary>
    Public Sub Init()
        StationNo = 0
        Address = 0
        FunctionCode = 0
        sendBufferString = ""
        recvBufferString = ""
        ErrorNo = 0
        InfoText = ""
    End Sub


    'ファンクションコード10の送信データ作成処理
    Public Function createFunctionCode10(ByVal sendStationNo As UInt16, ByVal sendAddress As UInt16, ByVal sendLength As UInt16, ByVal sendWordData() As UInt16) As Boolean

        Dim j As Integer    'カウント用
        Dim crcCd As Long
        Try
            InfoText = ""
            StationNo = sendStationNo               '局番
            ' The stored Address is the converted value, and recvFunctionCode10 compares the
            ' echoed address against this converted form, not against sendAddress.
            Address = ChangeAdress(sendAddress)     'アドレス 

            FunctionCode = FUNCTION_CODE_10
            WordDataLength = sendLength      '書込みワードデータ数

            'バッファ準備
            ReDim sendBufferByte(7 + (WordDataLength * 2) - 1)

            '局番、ファンクションコード
            sendBufferByte(0) = StationNo
            sendBufferByte(1) = FunctionCode

            '書込開始アドレス
            sendBufferByte(2) = CByte(Address \ 256)
            sendBufferByte(3) = CByte(Address Mod 256)

            '書込ワード数 
            sendBufferByte(4) = 0
            ' The high byte of the count is always 0 and the low byte comes from CByte, which
            ' throws OverflowException above 255; the Catch turns that into a message box.
            sendBufferByte(5) = CByte(WordDataLength)

            'フィールドバイトカウント 2*Aaram.WordDataLength
            sendBufferByte(6) = CByte(WordDataLength * 2)

            '書込みデータ
            For j = 0 To WordDataLength - 1
                sendBufferByte((j * 2) + 7) = CByte(sendWordData(j) \ 256)
                sendBufferByte((j * 2) + 8) = CByte(sendWordData(j) Mod 256)
            Next j

            'CRC
            crcCd = getCRC16(sendBufferByte)
            j = sendBufferByte.Length
            '送信BUFFER領域の拡張
            ReDim Preserve sendBufferByte(7 + (WordDataLength * 2) - 1 + 2)
            ' The CRC is stored low byte first, then high byte, in Modbus RTU order.
            sendBufferByte(j) = CByte(crcCd And &HFF&)
            sendBufferByte(j + 1) = CByte(((crcCd And &HFF00&) / 256) And &HFF&)

            ' BitConverter yields hex pairs joined by dashes, such as 01-10-00-05, and replacing
            ' the dashes gives the logged form 01 10 00 05.
            sendBufferString = BitConverter.ToString(sendBufferByte)
            sendBufferString = sendBufferString.Replace("-", " ")
            LogWrite("Send:" & sendBufferString)

            Return True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function


    'ファンクションコード03,04の送信データ作成処理(Funcode=03 or 04)
    Public Function createFunctionCode03_04(ByVal funCode As Byte, ByVal sendStationNo As UInt16, ByVal sendAddress As UInt16, ByVal sendWordDatalen As UInt16) As Boolean

        ' Builds the fixed 8-byte read request: station, function code, start address and register
        ' count (both big-endian), then the CRC. funCode is stored as given, so the caller chooses
        ' 03 or 04.
        Dim crcCD As UInt16

        Try
            InfoText = ""
            StationNo = sendStationNo               '局番
            Address = ChangeAdress(sendAddress)     'アドレス 

            FunctionCode = funCode
            WordDataLength = sendWordDatalen      '書込みワードデータ数

            'バッファ準備
            ReDim sendBufferByte(5)

            '局番、ファンクションコード
            sendBufferByte(0) = StationNo
            sendBufferByte(1) = FunctionCode

            '書込開始アドレス
            sendBufferByte(2) = CByte(Address \ 256)
            sendBufferByte(3) = CByte(Address Mod 256)

            '書込ワード数 
            sendBufferByte(4) = CByte(WordDataLength \ 256)
            sendBufferByte(5) = CByte(WordDataLength Mod 256)

            'CRC
            crcCD = getCRC16(sendBufferByte)
            Dim i As Integer
            i = sendBufferByte.Length
            '送信BUFFER領域の拡張
            ReDim Preserve sendBufferByte(7)
            sendBufferByte(i) = CByte(crcCD And &HFF)
            sendBufferByte(i + 1) = CByte(((crcCD And &HFF00) / 256) And &HFF)

            sendBufferString = BitConverter.ToString(sendBufferByte)
            sendBufferString = sendBufferString.Replace("-", " ")
            LogWrite("Send:" & sendBufferString)

            Return True
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Function

    '受信文解析　ファンクションｺｰﾄﾞ10処理
    Public Function recvFunctionCode10() As Boolean
        ' Validates the reply to a function 10 write in this order: length, station, function
        ' code, echoed start address, echoed word count, then CRC. An exception reply is handed to
        ' recvFunctionErrorCode. Every other failure sets InfoText and ErrorNo and returns False.
        Dim crcCD As UInt16
        Dim recvBufferCRCCD As UInt16
        Dim recvStartAddress As UInt16

        Try

            '初期化
            InfoText = ""
            ' The reply is logged as spaced hex before any check, so rejected replies still appear
            ' in the log.
            recvBufferString = BitConverter.ToString(recvBufferByte)
            recvBufferString = recvBufferString.Replace("-", " ")

            LogWrite("Recive:" & recvBufferString)

            ' Both the full write-reply length and the exception-reply length pass here, so an
            ' exception reply can reach the function code check below.
            If recvBufferByte.Length <> FUNCTION_10_LENTH And recvBufferByte.Length <> FUNCTION_ERROR_LENTH Then
                '受信データバイト数エラー
                InfoText = GetXMLMessage("errorDataAnswer")
                ErrorNo = 1
                Return False
            End If
            If recvBufferByte(0) <> StationNo Then
                '受信データの局番エラー
                InfoText = GetXMLMessage("errorStationNo")
                ErrorNo = 1
                Return False
            End If
            If recvBufferByte(1) <> FunctionCode Then
                'エラー応答
                If recvBufferByte(1) = CByte(FunctionCode + FUNCTION_ERROR_CODE) Then
                    Return recvFunctionErrorCode()
                Else
                    InfoText = GetXMLMessage("errorFunctionCode")
                    ErrorNo = 1
                    Return False
                End If
            End If

            'レジスタアドレスの設定
            recvStartAddress = CUShort(recvBufferByte(2) * 256 + recvBufferByte(3))
            If Address <> recvStartAddress Then
                InfoText = GetXMLMessage("errorAddress")
                ErrorNo = 1
                Return False
            End If

            'リクエストの書き込みレジスタ数の設定
            Dim recvWordDataLen As UInt16
            ' The echoed register count, big-endian from bytes 4 and 5, must equal the count that
            ' was requested.
            recvWordDataLen = CUShort(recvBufferByte(4) * 256 + recvBufferByte(5))
            If WordDataLength <> recvWordDataLen Then
                InfoText = GetXMLMessage("errorWordDataLength")
                ErrorNo = 1
                Return False
            End If

            'データのCRCチェック
            Dim crcCDbuf() As Byte
            ' ReDim takes an upper bound, so Length-3 makes Length-2 elements: every byte except
            ' the two CRC bytes, which Array.Copy then fills.
            ReDim crcCDbuf(recvBufferByte.Length - 3)
            Array.Copy(recvBufferByte, crcCDbuf, recvBufferByte.Length - 2)
            crcCD = getCRC16(crcCDbuf)

            ' The received CRC sits at fixed bytes 6 and 7, low byte first, matching how the
            ' create functions append it.
            recvBufferCRCCD = CUShort((recvBufferByte(6)) _
                                    + (recvBufferByte(7) * 256))
            If crcCD <> recvBufferCRCCD Then
                InfoText = GetXMLMessage("errorCRC")
                ErrorNo = 1
                Return False
            End If

            Return True

        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try

    End Function


    'エラーコード判定
    Public Function recvFunctionErrorCode() As Boolean
        ' Any exception reply counts as a failure. Exception code 1, 2 or 3 at byte 2 picks its
        ' own message, any other code the general one, and the result is False on every path.
        Try

            ErrorNo = 1
            Select Case recvBufferByte(2)
                Case 1
                    InfoText = GetXMLMessage("errorCODE1")
                Case 2
                    InfoText = GetXMLMessage("errorCODE2")
                Case 3
                    InfoText = GetXMLMessage("errorCODE3")
                Case Else
                    InfoText = GetXMLMessage("errorCODEOther")
            End Select

            Return False

        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try
    End Function

    '受信文解析　ファンクションｺｰﾄﾞ(03,04)処理
    Public Function recvFunctionCode03_04() As Boolean

        ' Validates a 03/04 read reply and unpacks its data words. At least 3 bytes are needed
        ' before the byte count at index 2 can be read. After that come the station, function
        ' code, byte count, exact length and CRC checks, in that order.
        Dim crcCD As UInt16
        Dim recvBufferCRCCD As UInt16
        Dim i As Integer
        Try

            '初期化
            InfoText = ""
            recvBufferString = BitConverter.ToString(recvBufferByte)
            recvBufferString = recvBufferString.Replace("-", " ")

            LogWrite("Recive:" & recvBufferString)

            '受信バイト数確認
            If recvBufferByte.Length < 3 Then
                '受信データバイト数エラー
                InfoText = GetXMLMessage("errorDataAnswer")
                ErrorNo = 1
                Return False
            End If

            '受信した局番チェック  
            If recvBufferByte(0) <> StationNo Then
                '受信データの局番エラー
                InfoText = GetXMLMessage("errorStationNo")
                ErrorNo = 1
                Return False
            End If

            If recvBufferByte(1) <> FunctionCode Then
                'エラー応答
                If recvBufferByte(1) = CByte(FunctionCode + FUNCTION_ERROR_CODE) Then
                    Return recvFunctionErrorCode()
                Else
                    InfoText = GetXMLMessage("errorFunctionCode")
                    ErrorNo = 1
                    Return False
                End If
            End If

            '受信ワードデータ数チェック
            Dim recvDataByteLen As UInt16
            ' Byte 2 is the number of data bytes that follow; for 2 requested words it must be 4.
            recvDataByteLen = recvBufferByte(2)
            If WordDataLength * 2 <> recvDataByteLen Then
                InfoText = GetXMLMessage("errorRecvWordDataLength")
                ErrorNo = 1
                Return False
            End If

            ' Station, function code, byte count and the two CRC bytes add 5, so 4 data bytes mean
            ' a 9-byte reply; the CRC step below relies on this exact length.
            If recvBufferByte.Length <> recvDataByteLen + 5 Then
                InfoText = GetXMLMessage("errorDataLength")
                ErrorNo = 1
                Return False
            End If

            'データのCRCチェック
            Dim crcCDbuf() As Byte
            ReDim crcCDbuf(recvBufferByte.Length - 3)
            Array.Copy(recvBufferByte, crcCDbuf, recvBufferByte.Length - 2)
            crcCD = getCRC16(crcCDbuf)

            ' The CRC is read from the last two bytes, low byte first, because the reply length
            ' varies with the word count.
            recvBufferCRCCD = CUShort((recvBufferByte((recvBufferByte.Length) - 1) * 256) _
                                    + (recvBufferByte((recvBufferByte.Length) - 2)))
            If crcCD <> recvBufferCRCCD Then
                InfoText = GetXMLMessage("errorCRC")
                ErrorNo = 1
                Return False
            End If

            '応答データの取り出し
            WordDataLength = CUShort(Int(recvDataByteLen / 2))
            For i = 0 To WordDataLength - 1
                ReadWordData(i) = CUShort(recvBufferByte((2 * i) + 3) * 256 + recvBufferByte((2 * i) + 4))
            Next i

            Return True

        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try
    End Function

#End Region

#Region "CRCコード"

    '＊＊＊　テストコード　＊＊＊
    Function getCRC16MM(ByVal byteBuf() As Byte) As Integer
        ' Runs the same bitwise CRC loop as getCRC16 on a signed Integer. When the value is below
        ' zero it clears bit 15 before the halving and sets bit 14 afterward, and it returns the
        ' result as an Integer.
        Dim i As Integer        ' ループカウンタ
        Dim j As Integer        ' ループカウンタ
        Dim lngWork As Integer  ' 作業用バッファ
        Dim iWork As Integer    ' 作業用バッファ
        Dim iWork2 As Integer   ' 作業用バッファ
        Try
            '初期化
            lngWork = &HFFFF
            ' 入力データからCRCを計算する
            For i = 0 To UBound(byteBuf)
                lngWork = lngWork Xor byteBuf(i)        ' 入力データとCRCの排他論理和

                For j = 0 To 7 ' 8bit分ループ

                    iWork = lngWork And &H1 ' シフト前にビット0を退避
                    If lngWork < 0 Then     ' シフト前にビット15を退避
                        iWork2 = 1
                        lngWork = lngWork And &H7FFF    ' パッチ　ビット15がたまに化ける　不定値が入る
                    Else
                        iWork2 = 0
                    End If
                    lngWork = Int(lngWork / 2)          ' 右にシフト

                    If iWork2 = 1 Then
                        lngWork = lngWork Or &H4000     ' 右にシフト
                    End If

                    If iWork = 1 Then
                        lngWork = lngWork Xor &HA001    ' 退避したビット0=1なら特定のビットパターンと排他論理和
                    End If

                Next

            Next
            getCRC16MM = lngWork

        Catch ex As Exception
            MsgBox(ex.Message)
            Return 0
        End Try
    End Function

    'CRCコード計算処理
    'バイナリ形式
    '     MSB　　　・・・　　　LSB
    ' x^15+x^14+・・・+　x^i+・・・+X^1+X^0
    '                 i=16
    '
    '                 G(X)=Σ（Gi*x^i)   Gi=0,1
    '                i=0

    Function getCRC16_readerror(ByVal byteBuf() As Byte) As UInt16
        ' A form of the getCRC16 loop that also clears bit 15 and sets bit 14 around the halving
        ' whenever CRC16 compares below zero, before the 0xA001 step.
        Dim i As Integer        ' ループカウンタ
        Dim j As Integer        ' ループカウンタ
        Dim CRC16 As UInt16     ' 算出後CRC値格納用バッファ
        Dim iMSB As Integer
        Dim iWork As Integer
        Try
            CRC16 = &HFFFF
            For i = 0 To UBound(byteBuf)
                CRC16 = CRC16 Xor byteBuf(i)
                For j = 0 To 7
                    iWork = CRC16 And &H1
                    If CRC16 < 0 Then     ' シフト前にビット15を退避
                        iMSB = 1
                        CRC16 = CRC16 And &H7FFF
                    Else
                        iMSB = 0
                    End If
                    CRC16 = Int(CRC16 / 2)

                    If iMSB = 1 Then
                        CRC16 = CRC16 Or &H4000
                    End If
                    If iWork = &H1 Then
                        CRC16 = CRC16 Xor &HA001    'X16+X15+X2+1
                    End If

                Next j
            Next i

            getCRC16_readerror = CRC16

        Catch ex As Exception
            MsgBox(ex.Message)
            Return 0
        End Try

    End Function


    'CRCコード算出
    'THIS FUNCSION CALCULATES THE MODBUS PROTOCOL CRC VALUE
    'AND RETURN IT AS AN INTEGER
    Function getCRC16(ByVal byteBuf() As Byte) As UInt16

        ' Computes the Modbus RTU CRC-16. It starts at 0xFFFF and XORs in each byte; for each of
        ' that byte's 8 bits it halves the value and XORs with 0xA001 when the bit shifted out was
        ' 1. Int(CRC16 / 2) floors the half, so it acts as a one-bit right shift within UInt16. An
        ' empty array returns 0xFFFF, and an exception shows a message box and returns 0.
        Dim i As Integer        ' ループカウンタ
        Dim j As Integer        ' ループカウンタ
        Dim CRC16 As UInt16     ' 算出後CRC値格納用バッファ
        Dim iMSB As Integer
        Dim iWork As Integer
        Try
            CRC16 = &HFFFF
            For i = 0 To UBound(byteBuf)
                CRC16 = CRC16 Xor byteBuf(i)

                For j = 0 To 7
                    iWork = CRC16 And &H1
                    If iWork <> 0 Then
                        iMSB = 1
                    Else
                        iMSB = 0
                    End If

                    CRC16 = Int(CRC16 / 2)
                    If iMSB = 1 Then
                        CRC16 = CRC16 Xor &HA001
                    End If

                Next j
            Next i

            getCRC16 = CRC16

        Catch ex As Exception
            MsgBox(ex.Message)
            Return 0
        End Try
    End Function

    'CRCコード算出
    'THIS FUNCSION CALCULATES THE MODBUS PROTOCOL CRC VALUE
    'AND RETURN IT AS AN INTEGER
    Function getCRC16T(ByVal byteBuf() As Byte) As Integer

        ' An Integer form of the same loop: bit 15 is cleared before every halving, and bit 14 is
        ' set afterward when the value was below zero.
        Dim i As Integer        ' ループカウンタ
        Dim j As Integer        ' ループカウンタ
        Dim iWork As Integer    ' 作業用バッファ
        Dim crc16 As Integer    ' 算出後CRC値格納用バッファ
        Dim iNegative As Integer

        ' 入力データ格納用バッファは変数 byteBuf に格納されている
        Try
            crc16 = &HFFFF
            ' 入力データからCRC16を計算する
            For i = 0 To UBound(byteBuf)
                crc16 = crc16 Xor byteBuf(i)        ' 入力データとCRC16の排他論理和

                For j = 0 To 7 ' 8bit分ループ
                    iWork = crc16 And &H1 ' シフト前にビット0を退避
                    If crc16 < 0 Then     ' シフト前にビット15を退避
                        iNegative = 1
                    Else
                        iNegative = 0
                    End If

                    crc16 = crc16 And &H7FFF    ' パッチ　ビット15がたまに化ける　不定値が入る
                    crc16 = Int(crc16 / 2)        ' 右にシフト

                    If iNegative = 1 Then
                        crc16 = crc16 Or &H4000     ' 右にシフト
                    End If

                    If iWork = 1 Then
                        crc16 = crc16 Xor &HA001   ' 退避したビット0=1なら特定のビットパターンと排他論理和
                    End If

                Next
            Next
            getCRC16T = crc16

        Catch ex As Exception
            MsgBox(ex.Message)
            Return 0
        End Try

    End Function
#End Region

    '受信応答データの終了確認
    Public Function recvFunctionEnd() As Boolean

        ' Reports whether recvBufferByte already holds a complete reply for the stored
        ' FunctionCode, so a receive loop knows when to stop; it checks only length and function
        ' code, not station or CRC.
        Dim recvDataByteLen As Integer
        Dim result As Boolean = False

        '最低受信データはエラーの５バイト

        If recvBufferByte.Length < FUNCTION_ERROR_LENTH Then
            Return False
        End If

        '受信したファンクションコードのチェック
        If recvBufferByte(1) <> FunctionCode Then
            'エラー応答でない場合は異常終了
            If recvBufferByte(1) <> CType(FunctionCode + FUNCTION_ERROR_CODE, Byte) Then
                Return False
            Else
                If recvBufferByte.Length >= FUNCTION_ERROR_LENTH Then
                    Return True
                Else
                    Return False
                End If
            End If
        End If

        '終了確認のチェック
        result = False

        ' Here the reply's function code equals FunctionCode. A 03/04 reply is complete at byte
        ' count + 5 (9 bytes for 4 data bytes) and a function 10 reply at FUNCTION_10_LENTH, while
        ' any other code leaves result False.
        Select Case recvBufferByte(1)
            Case FUNCTION_CODE_03, FUNCTION_CODE_04
                recvDataByteLen = recvBufferByte(2)
                If recvBufferByte.Length >= recvDataByteLen + 5 Then
                    result = True
                End If
            Case FUNCTION_CODE_10
                If recvBufferByte.Length >= FUNCTION_10_LENTH Then
                    result = True
                End If
        End Select

        Return result

    End Function

End Class
