' Drives a dot-matrix display module by building its byte command sequences and sending them over
' a serial port, TCP, UDP or an in-memory buffer, chosen by ifMode. Each command method fills a
' small byte array and passes it to ifOut, which either sends it unchanged or, when moduleAdd is
' set, wraps it in addressed, checksummed frames of up to 128 data bytes. ifOpen must succeed
' before any send or receive, and ifClose ends the session. ifCheck opens the link, asks for the
' module's dot size through getModuleName and closes it again, so later sends need their own
' ifOpen. IfIn and IfInStr read replies with a per-call timeout.
Imports System.IO.Ports
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Partial Friend Class GU3000N

    ''' <summary>
    ''' Only one of these connection objects is in use at a time; ifOpen, ifOut, IfIn and ifClose
    ''' each branch on ifMode to pick it.
    ''' </summary>
    Dim serialPort As New SerialPort
    Dim objNetStream As NetworkStream
    Dim objTcpClient As TcpClient
    Dim objUdpClient As UdpClient

    'Bitmapオブジェクトのオフセット
    Private Const X_DOT_OFFSET As Integer = 18
    Private Const Y_DOT_OFFSET As Integer = 22
    Private Const PAT_OFFSET As Integer = 62

    'モジュール情報
    Public moduleName As String = ""
    ''' <summary>
    ''' printBmp and printBmpRam size their send buffers from these defaults (a 256 by 64 panel)
    ''' until getModuleName replaces them with the sizes the module reports.
    ''' </summary>
    Public moduleDotX As Integer = 256
    Public moduleDotY As Integer = 64
    ''' <summary>
    ''' Compared as exact, case-sensitive strings against "COM", "LAN", "TCP", "UDP" and "BUF"; any
    ''' other value makes every send, receive, open and close do nothing.
    ''' </summary>
    Public ifMode As String
    Public commPort As String
    Public commSettings As String
    Public ipAddress As String
    Public tcpPort As Integer
    ''' <summary>
    ''' When not empty, ifOut converts this text to a byte with CByte for each frame, so it must be
    ''' a number from 0 to 255, or the conversion throws and ifOut returns False.
    ''' </summary>
    Public moduleAdd As String


    'Bitmapオブジェクト
    Dim bmph(327680) As Byte
    Dim debugs As String
    Dim bmpFrombuf(524288) As Byte
    Public bmpFrombufP As Integer
    ''' <summary>
    ''' Receives every byte sent in "BUF" mode; BufP is the index of the next free byte and grows by
    ''' each payload or frame length, so it also equals the number of bytes held.
    ''' </summary>
    Dim sbuf(16777216) As Byte
    Public BufP As Long
    Public source As String
    Dim mcode As String
    Dim ListHensuu(20) As String
    Dim ListHensuuH(20) As String
    Dim ListHensuuI(4) As String
    Dim ListHensuuIH(4) As String
    Dim ListHensuuC(6) As String
    Dim ListHensuuCH(6) As String
    Dim ListLabel(4095) As String
    Dim ListLabelH(4095) As String
    Dim ListLabelA(4095) As String
    Dim ListRoutine(1023) As String
    Dim ListRoutineH(1023) As String
    Dim List1H(255) As String
    Dim List1P As Short
    Dim List2H(255) As String
    Dim List2P As Short
    Dim iflevel As Short
    Dim ifserial(16) As Short
    Dim forlevel As Short
    Dim forserial(16) As Short
    Dim sellevel As Short
    Dim henserial(16) As String
    Dim selserial(16) As Short
    Dim caseserial(16) As Short
    Dim groutine As String
    Dim mErrorMessage As String
    Dim codegena As Integer
    Dim codegenk As Integer

    ''' <summary>
    ''' Blocks the calling thread for the given number of milliseconds.
    ''' </summary>
    Private Sub Sleep(ByVal dwMilliseconds As Integer)
        Threading.Thread.Sleep(dwMilliseconds)
    End Sub

    '-------------------------------------
    ' バッファ内容取得
    '-------------------------------------
    Public Sub getBUF(ByVal h() As Byte)
        Dim i As Long

        ' Copies the first BufP bytes of the BUF-mode buffer into h, which must already be at
        ' least BufP long.
        For i = 0 To BufP - 1
            h(i) = sbuf(i)
        Next
    End Sub

    ' BMPバッファ解放
    Public Sub clearFromBuf()
        ' Drops the reference to the bitmap buffer; code that later uses bmpFrombuf needs a new
        ' array first.
        bmpFrombuf = Nothing
    End Sub

    ' LED色設定
    Public Sub ledPage(ByVal red As Integer, ByVal green As Integer, ByVal blue As Integer)
        Dim buf(5) As Byte

        ' Each colour value is multiplied by 16 before CByte, so inputs must be 0 to 15 (15 gives
        ' 240); 16 or more gives 256 or above and CByte throws before anything is sent.
        buf(0) = &H1F
        buf(1) = &H4C
        buf(2) = &H80
        buf(3) = CByte(blue * 16)
        buf(4) = CByte(green * 16)
        buf(5) = CByte(red * 16)
        ifOut(buf)
    End Sub

    Public Sub New()
        ' Defaults are 38400 baud, 8 data bits, no parity and one stop bit, with code page 932
        ' (Shift-JIS) as the port's text encoding; comSet replaces the port name and line settings
        ' from commPort and commSettings on each ifOpen.
        serialPort = New SerialPort("COM1", 38400, Parity.None, 8, StopBits.One)
        serialPort.Encoding = System.Text.Encoding.GetEncoding(932)
    End Sub
    '--------------------------
    ' モジュール名取得
    '--------------------------
    Public Function getModuleName() As String
        Dim dots As Integer
        ' The name is built only when both dot counts are non-zero; for example 256 and 64 give
        ' "GU256X64". moduleDotX is already updated when the Y query then returns 0.
        dots = readXDot()
        If dots = 0 Then
            getModuleName = ""
        Else
            moduleDotX = dots
            dots = readYDot()
            If dots = 0 Then
                getModuleName = ""
            Else
                moduleDotY = dots
                moduleName = "GU" & moduleDotX.ToString & "X" & moduleDotY.ToString
                getModuleName = moduleName
            End If
        End If

    End Function
    '------------------------------------
    'シリアルポート設定
    '------------------------------------
    Public Function comSet() As Integer
        '//--------------------------------------------
        '// ポート接続設定をプロパティからデータコピー
        '//--------------------------------------------
        serialPort.PortName = commPort    ' // 通信ポート
        Dim dSettings() As String


        ' commSettings is expected as "baud,parity,databits,stopbits", for example "38400,n,8,1";
        ' lower-casing lets "N" and "n" match, and fewer than four fields makes the indexing
        ' throw.
        dSettings = LCase(commSettings).Split(",")
        serialPort.BaudRate = dSettings(0)
        ' A parity letter other than n, e and o leaves the port's earlier parity unchanged.
        Select Case dSettings(1)
            Case "n"
                serialPort.Parity = Parity.None
            Case "e"
                serialPort.Parity = Parity.Even
            Case "o"
                serialPort.Parity = Parity.Odd
        End Select
        serialPort.DataBits = dSettings(2)
        ' The string field is compared against numbers, so "1.5" selects OnePointFive; an
        ' unmatched value keeps the previous stop-bit setting.
        Select Case dSettings(3)
            Case 0
                serialPort.StopBits = StopBits.None
            Case 1
                serialPort.StopBits = StopBits.One
            Case 1.5
                serialPort.StopBits = StopBits.OnePointFive
            Case 2
                serialPort.StopBits = StopBits.Two
        End Select

        serialPort.Handshake = Handshake.RequestToSend '// ハンドシェイク
        serialPort.WriteTimeout = 60000       ' // 送信タイムアウト


        ' ifOpen ignores this result, so the fixed -1 carries no status.
        Return -1
    End Function
    ''' <summary>
    ''' Turns ifOpen's result codes into message boxes and returns 0 only when the link opens and a
    ''' module name is read; on success it closes the link again, so the caller must call ifOpen
    ''' before sending. Unlisted codes fall through to return 1.
    ''' </summary>
    Public Function ifCheck() As Integer
        ' 通信可能（モジュールは電源ON、接続）ならばGU名を取得し「0」を返す	
        ' 通信不能なら「1」を返す
        Select Case ifOpen()
            Case 1
                MsgBox(commPort & "が存在しないか、" & vbCrLf & "他のアプリケーションで使用中です。", MsgBoxStyle.Critical, "シリアル通信エラー")
                Return 1
            Case 2
                MsgBox("ケーブルの接続が切れているか、" & vbCrLf & "モジュールの電源が入っていない可能性が考えられます。", MsgBoxStyle.Critical, "シリアル通信エラー")
                serialPort.Close()
                Return 1
            Case 11
                MsgBox("IPアドレス[" & ipAddress & "]が存在しません。(Ping失敗)", MsgBoxStyle.Critical, "シリアル通信エラー")
                Return 1
            Case 12
                MsgBox("IPアドレス[" & ipAddress & "]と接続できません。" & vbCrLf & "TCPポートが間違っているなどの可能性が考えられます。", MsgBoxStyle.Critical, "シリアル通信エラー")
                Return 1
            Case 0
                ' An empty name means a dot-size query returned 0; the link is closed before the
                ' message is shown so the port is not left open.
                If getModuleName() = "" Then
                    ifClose()
                    If ifMode = "COM" Then
                        MsgBox("モジュールがノーマルコマンドモード状態でありません。" & vbCrLf & "PMacro実行中の可能性などが考えられます。", MsgBoxStyle.Critical, "シリアル通信エラー")
                    Else
                        MsgBox("RS232ケーブルの接続が切れているか、" & vbCrLf & "モジュールの電源が入っていないか、" & vbCrLf & "モジュールがノーマルコマンドモード状態でない（PMacro実行中）" & vbCrLf & "などの可能性が考えられます。", MsgBoxStyle.Critical, "シリアル通信エラー")
                    End If

                    Return 1
                Else
                    ifClose()
                    Return 0
                End If
        End Select

        Return 1
    End Function
    ''' <summary>
    ''' Returns 0 on success, 1 if the serial port cannot be opened, 2 if CTS is low, 11 if the host
    ''' does not answer a 300 ms ping and 12 if the TCP connect or the UDP client creation fails;
    ''' "BUF" and unknown modes open nothing and return 0.
    ''' </summary>
    Public Function ifOpen() As Integer
        Dim E As Exception
        Select Case ifMode
            Case "COM"
                'シリアルポート設定
                Call comSet()
                'ポートオープン
                Try
                    serialPort.Open()
                Catch E
                    Return 1
                End Try

                'シリアルケーブル接続チェック
                If (serialPort.CtsHolding = False) Then
                    ' With RTS/CTS handshaking set by comSet, a low CTS line right after opening
                    ' is treated as no device on the cable, so the port is closed again and 2 is
                    ' returned.
                    serialPort.Close()
                    Return 2
                End If

                '送信バッファクリア
                serialPort.DiscardOutBuffer()
                ' Waits, while still pumping window messages, until the driver reports both queues
                ' empty, so no stale bytes mix with the first command or reply.
                While serialPort.BytesToWrite > 0
                    My.Application.DoEvents()
                End While

                '受信バッファクリア
                serialPort.DiscardInBuffer()
                While serialPort.BytesToRead > 0
                    My.Application.DoEvents()
                End While

            Case "LAN", "TCP"
                ' The ping is a quick reachability test before the slower connect; a host that
                ' blocks ping is reported as 11 even if the TCP port would accept.
                If My.Computer.Network.Ping(ipAddress, 300) = False Then
                    Return 11
                End If
                objTcpClient = New TcpClient()
                With objTcpClient
                    Try
                        objTcpClient.Connect(ipAddress, tcpPort)
                        objNetStream = .GetStream()
                    Catch E
                        '// オブジェクトメモリ解放
                        .Close()
                        Return 12
                    End Try
                End With
            Case "UDP"
                If My.Computer.Network.Ping(ipAddress, 300) = False Then
                    Return 11
                End If
                Try
                    ' The UDP client stays unconnected; ifOut passes ipAddress and tcpPort on
                    ' every Send, so changes to either take effect on the next send.
                    objUdpClient = New UdpClient()
                Catch E
                    Return 12
                End Try
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Serial mode waits for queued output to drain before closing so the last command is not cut
    ''' off; network modes close at once.
    ''' </summary>
    Public Sub ifClose()

        Select Case ifMode
            Case "COM"
                While serialPort.BytesToWrite > 0
                    My.Application.DoEvents()
                End While
                serialPort.DiscardInBuffer()
                While serialPort.BytesToRead > 0
                    My.Application.DoEvents()
                End While
                serialPort.Close()
            Case "LAN", "TCP"
                objTcpClient.Close()
            Case "UDP"
                objUdpClient.Close()
        End Select
    End Sub
    '-------------------------------------
    'バイナリデータ出力
    '-------------------------------------
    Public Function ifOut(ByRef data() As Byte) As Boolean
        ' With moduleAdd empty the payload goes out unchanged; otherwise it is cut into frames of
        ' STX (2), the address byte, a length byte, up to 128 data bytes, ETX (3) and an XOR
        ' checksum. Any exception, including a failed CByte on moduleAdd or an unopened link,
        ' returns False.
        Dim i As Long
        Dim check As Byte
        Try

            ' バイナリデータを送信
            If moduleAdd = "" Then
                Select Case ifMode
                    Case "COM"
                        ' UBound + 1 sends the whole array, so callers must size arrays exactly to
                        ' the command length.
                        serialPort.Write(data, 0, UBound(data) + 1)
                    Case "LAN", "TCP"
                        objNetStream.Write(data, 0, UBound(data) + 1)
                    Case "UDP"
                        objUdpClient.Send(data, (UBound(data) + 1), ipAddress, tcpPort)
                    Case "BUF"
                        ' BUF mode appends to sbuf at BufP and advances it, so repeated calls
                        ' build one continuous byte stream for getBUF.
                        For i = 0 To UBound(data)
                            sbuf(BufP + i) = data(i)
                        Next
                        BufP = BufP + UBound(data) + 1
                End Select
            Else
                ' A frame holds at most 2 + 1 + 128 + 1 + 1 = 133 bytes, so the 256-byte arrays
                ' never overflow; an empty payload sends no frame.
                Dim frameData() As Byte
                Dim frame As Byte()
                Dim frameLen As Integer
                Dim start As Integer
                Dim datalen As Integer
                Dim chcount As Integer
                ReDim frameData(255)
                ReDim frame(255)

                datalen = UBound(data) + 1
                ' Example: a 300-byte payload yields frames carrying 128, 128 and 44 data bytes,
                ' starting at offsets 0, 128 and 256.
                For start = 0 To datalen - 1 Step 128

                    frame(0) = &H2
                    frame(1) = CByte(moduleAdd)
                    frameLen = 2
                    ' After a full pass the For variable ends at 128; after Exit For it holds the
                    ' bytes remaining, so chcount is always the data count written into the length
                    ' byte.
                    For chcount = 0 To 127
                        If start + chcount >= datalen Then
                            Exit For
                        End If
                        frameData(chcount) = data(start + chcount)
                    Next
                    frame(frameLen) = CByte(chcount)
                    frameLen = frameLen + 1

                    For i = 0 To chcount - 1
                        frame(frameLen) = frameData(i)
                        frameLen = frameLen + 1
                    Next
                    frame(frameLen) = &H3

                    frameLen = frameLen + 1
                    check = 0
                    ' The checksum XORs every byte already in the frame, from STX through ETX, and
                    ' is appended as the last byte.
                    For i = 0 To frameLen - 1
                        check = check Xor frame(i)
                    Next i
                    frame(frameLen) = check
                    frameLen = frameLen + 1
                    Select Case ifMode
                        Case "COM"
                            serialPort.Write(frame, 0, frameLen)
                        Case "LAN", "TCP"
                            objNetStream.Write(frame, 0, frameLen)
                        Case "UDP"
                            objUdpClient.Send(frame, frameLen, ipAddress, tcpPort)
                        Case "BUF"
                            For i = 0 To frameLen - 1
                                sbuf(BufP + i) = frame(i)
                            Next
                            BufP = BufP + frameLen
                    End Select
                    ' Lets the window stay responsive between frames of a long transfer.
                    System.Windows.Forms.Application.DoEvents()
                Next
            End If
        Catch E As Exception
            ' Send errors are swallowed here; callers see only False.
            Return False
        End Try
        Return True
    End Function


    '-------------------------------------
    'データ入力
    '-------------------------------------
    ' res: 受信応答(上限256byte)
    ' timeOutSec: タイムアウト時間(指定秒数間隔で受信を行う)
    ' 戻り： false: タイムアウトにより返信なし  
    '-------------------------------------
    Public Function IfInStr(ByRef res As String, ByRef timeOutSec As Integer) As Boolean

        ' The length of res on entry sets how many bytes to wait for; the reply is decoded with
        ' Encoding.Default, not the Shift-JIS used when sending text.
        Dim sIn(res.Length - 1) As Byte
        Dim ret As Boolean

        ' 受信（エラー処理は上位で行う）
        ret = IfIn(sIn, timeOutSec)
        ' In serial and TCP modes IfIn swaps sIn for its 256-byte buffer, so res decodes all 256
        ' bytes, unused tail included.
        res = System.Text.Encoding.Default.GetString(sIn)
        Return ret
    End Function
    ''' <summary>
    ''' Reads until at least data.Length bytes have arrived, then replaces the caller's array with
    ''' the receive buffer and returns True; a timeout, closed connection or other exception returns
    ''' False with data unchanged. "BUF" mode returns True at once without reading.
    ''' </summary>
    Public Function IfIn(ByRef data() As Byte, ByRef timeOutSec As Integer) As Boolean
        Dim buf(255) As Byte
        Dim wanted As Integer
        Dim received As Integer
        Dim got As Integer
        Dim sender As IPEndPoint
        Dim datagram() As Byte

        received = 0
        wanted = data.Length

        ' 受信
        Try
            Select Case ifMode
                Case "COM"
                    serialPort.ReadTimeout = timeOutSec * 1000
                    ' データ受信を待つ
                    Do
                        ' Each Read appends at offset received; a read that exceeds ReadTimeout
                        ' throws, which the outer Catch turns into False.
                        received = serialPort.Read(buf, received, buf.Length - received) + received
                        If received >= wanted Then
                            ' The array handed back is the full 256-byte buffer, not one trimmed
                            ' to the bytes received.
                            data = buf
                            Return True
                        End If
                    Loop
                Case "LAN", "TCP"
                    ' TCP always waits 3 seconds; COM and UDP wait timeOutSec.
                    objTcpClient.ReceiveTimeout = 3000
                    ' A stalled stream throws once the 3000 ms receive timeout passes, which also
                    ' ends in False.
                    Do
                        got = objNetStream.Read(buf, received, buf.Length - received)
                        ' A closed connection reads 0 bytes and brings no more.
                        If got = 0 Then Exit Do
                        received = got + received
                        If received >= wanted Then
                            data = buf
                            Return True
                        End If
                    Loop
                Case "UDP"
                    ' Each Receive returns one whole datagram from any sender; the loop keeps
                    ' collecting datagrams until enough bytes have arrived.
                    objUdpClient.Client.ReceiveTimeout = timeOutSec * 1000
                    Do
                        sender = Nothing
                        datagram = objUdpClient.Receive(sender)
                        ' The buffer is resized to exactly the bytes received so far, so in UDP
                        ' mode the returned array is trimmed, unlike the serial and TCP paths.
                        ReDim Preserve buf(datagram.Length - 1 + received)
                        For i As Integer = 0 To datagram.Length - 1
                            buf(received + i) = datagram(i)
                        Next
                        received = datagram.Length + received
                        '読み込み上限に達した場合は中断
                        If received >= wanted Then
                            data = buf
                            Return True
                        End If
                    Loop
                Case "BUF"
                    ' Nothing is read in buffer mode, so data keeps its earlier contents.
                    Return True
            End Select
        Catch
        End Try
        ' Reached after an exception, a zero-byte TCP read or an unknown mode.
        Return False
    End Function

    '-------------------------------------
    'テキスト出力
    '-------------------------------------
    ' text: 出力文字列
    '-------------------------------------
    Public Sub printText(ByRef text As String)
        ' Text is encoded as Shift-JIS before sending; printTextNum uses the same encoding, so its
        ' count matches the bytes this sends (one per ASCII character, two per full-width
        ' character).
        Dim buf() As Byte

        'バイト列に変換
        buf = System.Text.Encoding.GetEncoding("shift-jis").GetBytes(text)
        ' データ出力
        ifOut(buf)
    End Sub

    '-------------------------------------
    ' 出力文字列のバイト数取得
    '-------------------------------------
    ' text: 出力文字列
    '-------------------------------------
    Public Function printTextNum(ByRef text As String) As Integer
        '出力文字列バイト数を返す
        Return System.Text.Encoding.GetEncoding("shift-jis").GetBytes(text).Length
    End Function


    '-------------------------------------
    ' シングルバイト文字コード出力
    '-------------------------------------
    ' code: 出力文字コード
    '-------------------------------------
    Public Sub printCode(ByRef code As Integer)
        Dim buf(0) As Byte

        ' code must be 0 to 255 or CByte throws before anything is sent.
        buf(0) = CByte(code)
        ifOut(buf)
    End Sub


    '-----------------------------------------
    ' コマンド関連
    '-----------------------------------------

    ' バックスペース
    Public Sub bs()
        Dim buf(0) As Byte

        buf(0) = &H8
        ifOut(buf)
    End Sub
    ' 水平タブ
    Public Sub ht()
        Dim buf(0) As Byte

        buf(0) = &H9
        ifOut(buf)
    End Sub
    Public Sub lf()
        Dim buf(0) As Byte

        buf(0) = &HA
        ifOut(buf)
    End Sub
    ' 行頭移動
    Public Sub hom()
        Dim buf(0) As Byte

        buf(0) = &HB
        ifOut(buf)
    End Sub
    ' 復帰
    Public Sub cr()
        Dim buf(0) As Byte

        buf(0) = &HD                          '//      13 Carriage Return
        ifOut(buf)
    End Sub
    ' クリア
    Public Sub clear()
        Dim buf(0) As Byte

        buf(0) = &HC                          '/       12 Form Feed
        ifOut(buf)
    End Sub
    ' 照度
    Public Sub bright(ByRef bright As Integer)
        ' bright is sent as a single byte, so it must be 0 to 255.
        Dim buf(2) As Byte

        buf(0) = &H1F
        buf(1) = &H58
        buf(2) = CByte(bright)
        ifOut(buf)
    End Sub
    ' 初期化
    Public Sub Initialize()
        Dim buf(1) As Byte

        buf(0) = &H1B                '//      27 Initialize
        buf(1) = &H40
        ifOut(buf)
    End Sub
    ' カーソル位置移動
    Public Sub cursorSet(ByRef X As Integer, ByRef Y As Integer)                ' //  31 Cursor Set
        Dim buf(5) As Byte
        buf(0) = &H1F                      '//      31 Cursor Set
        buf(1) = &H24
        ' Coordinates are sent low byte first; for example X = 300 gives 44 then 1. Values from 0
        ' to 65535 fit, and negative ones make CByte throw.
        buf(2) = CByte(X Mod 256)
        buf(3) = CByte(X \ 256)
        buf(4) = CByte(Y Mod 256)
        buf(5) = CByte(Y \ 256)
        ifOut(buf)

    End Sub
    ' カーソル出力モード変更 (上位で対応)
    Public Sub cursorSelect(ByRef mode As Integer)
        ' //  31 Cursor Select
        Dim buf(2) As Byte
        buf(0) = &H1F
        buf(1) = &H43
        buf(2) = CByte(mode)
        ifOut(buf)

    End Sub
    ' 国際スイッチ
    Public Sub international(ByRef fontSet As Integer)
        Dim buf(2) As Byte
        buf(0) = &H1B                ' 27
        buf(1) = &H52
        buf(2) = CByte(fontSet)
        ifOut(buf)

    End Sub
    ' 文字コードテーブル切替
    Public Sub characterCode(ByRef codeTable As Integer)
        Dim buf(2) As Byte
        buf(0) = &H1B                ' 27
        buf(1) = &H74
        ' Tables up to 5 and 255 are sent as they are; any other value is offset by 10, so 6
        ' becomes 16. Values below 0 or above 245 (other than 255) make CByte throw.
        If codeTable <= 5 Then
            buf(2) = CByte(codeTable)
        ElseIf codeTable = 255 Then
            buf(2) = 255
        Else
            buf(2) = CByte(10 + codeTable)
        End If

        ifOut(buf)

    End Sub
    ' 漢字ドット設定
    Public Sub KanjiMode(ByRef value As Integer)
        Dim buf(4) As Byte
        buf(0) = &H1F
        buf(1) = &H28
        buf(2) = &H67
        buf(3) = &H2
        buf(4) = CByte(value)
        ifOut(buf)
    End Sub

    '文字種類設定
    Public Sub characterType(ByRef value As Integer)
        Dim buf(4) As Byte
        buf(0) = &H1F
        buf(1) = &H28
        buf(2) = &H67
        buf(3) = &H3
        buf(4) = CByte(value)
        ifOut(buf)
    End Sub
    ' フォントサイズ切替
    Public Sub fontSize(ByRef value As Integer)
        ' fontSize, KanjiMode and characterType share the same four-byte prefix and differ only in
        ' the fourth byte, which selects the setting.
        Dim buf(4) As Byte
        buf(0) = &H1F
        buf(1) = &H28
        buf(2) = &H67
        buf(3) = &H1
        buf(4) = CByte(value)
        ifOut(buf)
    End Sub
    ' フォント拡大
    Public Sub fontScale(ByRef X As Integer, ByRef Y As Integer)
        Dim buf(5) As Byte
        buf(0) = &H1F
        buf(1) = &H28
        buf(2) = &H67
        buf(3) = &H40
        ' X and Y scale factors go out as one byte each, X first.
        buf(4) = CByte(X)
        buf(5) = CByte(Y)
        ifOut(buf)
    End Sub

    ' フォントボールド設定
    Public Sub fontBold(ByRef value As Integer)

        Dim buf(4) As Byte
        buf(0) = &H1F
        buf(1) = &H28
        buf(2) = &H67
        buf(3) = &H41
        buf(4) = CByte(value)

        ifOut(buf)
    End Sub

    '-------------------------------------
    ' コマンドパターンを使用して表示
    ' value: 表示モード指定
    '-------------------------------------
    Public Sub displayMode(ByRef value As Integer)
        Dim buf(1) As Byte

        ' The mode value itself is the second command byte, so this sends a two-byte command
        ' picked entirely by value.
        buf(0) = &H1F                        '  31 Display Mode
        buf(1) = CByte(value)

        ifOut(buf)
    End Sub

    ' 文字走行速度
    Public Sub scrollVelocity(ByRef value As Integer)
        Dim buf(2) As Byte

        buf(0) = &H1F
        buf(1) = &H73
        buf(2) = CByte(value)

        ifOut(buf)
    End Sub

    ' スクロール画質
    Public Sub scrollQuality(ByRef value As Integer)
        Dim buf(2) As Byte

        buf(0) = &H1F
        buf(1) = &H6D
        buf(2) = CByte(value)

        ifOut(buf)
    End Sub

    'スクリーンモード]
    Public Sub screenMode(ByRef value As Integer)
        Dim buf(4) As Byte
        buf(0) = &H1F
        buf(1) = &H28
        buf(2) = &H77
        buf(3) = &H10
        buf(4) = CByte(value)

        ifOut(buf)
    End Sub

    '[SPB]
    Public Sub wait(ByRef WaitTime As Integer)
        Dim buf(4) As Byte

        buf(0) = &H1F
        buf(1) = &H28 '// (
        buf(2) = &H61
        buf(3) = &H1
        buf(4) = CByte(WaitTime)

        ifOut(buf)
    End Sub

    ' 短い時間のスペース
    Public Sub shortwait(ByRef WaitTime As Integer)
        Dim buf(4) As Byte

        buf(0) = &H1F
        buf(1) = &H28 '// (
        buf(2) = &H61
        buf(3) = &H2
        buf(4) = CByte(WaitTime)

        ifOut(buf)
    End Sub

    ' リピート走行
    Public Sub scroll(ByRef sstep As Integer, ByRef count As Integer, ByRef speed As Integer)
        Dim buf(8) As Byte

        buf(0) = &H1F
        buf(1) = &H28 '// (
        buf(2) = &H61
        buf(3) = &H10
        ' Step and count are each split into low and high bytes, so they must be 0 to 65535; speed
        ' is one byte.
        buf(4) = CByte(sstep Mod 256)
        buf(5) = CByte(sstep \ 256)
        buf(6) = CByte(count Mod 256)
        buf(7) = CByte(count \ 256)
        buf(8) = CByte(speed)


        ifOut(buf)
    End Sub

    '' 点滅
    Public Sub blink(ByRef pattern As Integer, ByRef normalTime As Integer, ByRef eventTime As Integer, ByRef count As Integer)
        Dim buf(7) As Byte

        buf(0) = &H1F
        buf(1) = &H28 '// (
        buf(2) = &H61
        buf(3) = &H11
        buf(4) = CByte(pattern)
        buf(5) = CByte(normalTime)
        buf(6) = CByte(eventTime)
        buf(7) = CByte(count)

        ifOut(buf)
    End Sub
    '' カーテン走行(Pa:0-2 Pb:0 Pc:0)
    '' direction: 0 下 1 上 2 左 3 右
    Public Sub curtain(ByRef direction As Integer, ByRef speed As Integer, ByRef pattern As Integer)
        Dim buf(6) As Byte

        buf(0) = &H1F
        buf(1) = &H28 '// (
        buf(2) = &H61
        buf(3) = &H12
        buf(4) = CByte(direction)
        buf(5) = CByte(speed)
        buf(6) = CByte(pattern)

        ifOut(buf)
    End Sub

    '' ばね走行スクロール(Pa:0-2 Pb:1-99 Pc:n1,n2 n2=-128 to 127)
    '' direction: 0 下 1 上
    Public Sub spring(ByRef direction As Integer, ByRef speed As Integer, ByRef address As Integer)
        Dim buf(7) As Byte

        buf(0) = &H1F
        buf(1) = &H28 '// (
        buf(2) = &H61
        buf(3) = &H13
        buf(4) = CByte(direction)
        buf(5) = CByte(speed)
        ' The address is split low byte first, so it must be 0 to 65535; a negative value makes
        ' Mod and CByte throw.
        buf(6) = CByte(address Mod 256)
        buf(7) = CByte(address \ 256)


        ifOut(buf)
    End Sub
    '' らんだむ走行
    Public Sub random(ByRef speed As Integer, ByRef address As Integer)
        Dim buf(6) As Byte

        buf(0) = &H1F
        buf(1) = &H28 '// (
        buf(2) = &H61
        buf(3) = &H14
        buf(4) = CByte(speed)
        ' Same low-then-high split as spring, preceded by a single speed byte.
        buf(5) = CByte(address Mod 256)
        buf(6) = CByte(address \ 256)

        ifOut(buf)
    End Sub

    '' パワーダウン
    Public Sub power(ByRef power As Integer)
        Dim buf(4) As Byte

        buf(0) = &H1F
        buf(1) = &H28 '// (
        buf(2) = &H61
        buf(3) = &H40
        buf(4) = CByte(power)

        ifOut(buf)

    End Sub

    ' ドット単位の描画
    Public Sub dotDraw(ByRef color As Integer, ByRef X As Integer, ByRef Y As Integer)
        Dim buf(8) As Byte

        buf(0) = &H1F
        buf(1) = &H28 '// (
        buf(2) = &H64   '               d ドットモード切替
        buf(3) = &H10 ' 点描画
        buf(4) = CByte(color)
        buf(5) = CByte(X Mod 256)
        buf(6) = CByte(X \ 256)
        buf(7) = CByte(Y Mod 256)
        buf(8) = CByte(Y \ 256)

        ifOut(buf)

    End Sub

    ' 線描画（塗りつぶし）
    ' 描画モード設定 (Pc,Pd,Pe,Pf,Pgは描画モードによって有効な数値が異なる)
    '　0：点描画
    '  1：線描画
    ' （2：バー描画）：バー描画の場合は上記と同様だが,Pcのバーの太さ指定が有効(4ｘ4が基本)
    ' （3：四角（線）描画)：Pdの太さ指定、Pe,Pfの対角線の座標指定が有効
    ' （4：四角（塗）描画)：Pcのバーの太さ指定が有効(4ｘ4が基本)
    Public Sub lineDraw(ByRef mode As Integer, ByRef color As Integer, ByRef x1 As Integer, ByRef y1 As Integer, ByRef x2 As Integer, ByRef y2 As Integer)
        Dim buf(13) As Byte

        buf(0) = &H1F
        buf(1) = &H28 '// (
        buf(2) = &H64   '               d ドットモード切替
        buf(3) = &H11 ' 線描画
        buf(4) = CByte(mode)
        buf(5) = CByte(color)
        buf(6) = CByte(x1 Mod 256)
        buf(7) = CByte(x1 \ 256)
        buf(8) = CByte(y1 Mod 256)
        buf(9) = CByte(y1 \ 256)
        buf(10) = CByte(x2 Mod 256)
        buf(11) = CByte(x2 \ 256)
        buf(12) = CByte(y2 Mod 256)
        buf(13) = CByte(y2 \ 256)

        ifOut(buf)

    End Sub

    Public Sub printBmp(ByRef bmpWidth As Integer, ByRef bmpHeight As Integer, ByRef BmpData() As Byte)

        Dim dataLength As Integer

        ' The buffer holds a 9-byte header plus one full screen of column bytes (moduleDotX ×
        ' moduleDotY / 8); for a 256 by 64 panel that is 8 + 2048, giving 2057 elements.
        dataLength = 8 + moduleDotX * (moduleDotY \ 8)
        Dim buf(dataLength) As Byte
        Dim sendPage As Integer

        sendPage = bmpHeight \ 8

        buf(0) = &H1F
        buf(1) = &H28
        buf(2) = &H66
        buf(3) = &H11
        buf(4) = CByte(bmpWidth Mod 256)
        buf(5) = CByte(bmpWidth \ 256)
        buf(6) = CByte(sendPage Mod 256)
        buf(7) = CByte(sendPage \ 256)
        buf(8) = &H1


        ' The image is stored column by column, sendPage bytes per column, and copied in the same
        ' order; for a 256 by 64 image the 2048 bytes fill the buffer exactly, and BmpData must
        ' hold at least bmpWidth × sendPage bytes.
        For wcount As Integer = 0 To bmpWidth - 1
            For pcount As Integer = 0 To sendPage - 1
                buf(9 + wcount * sendPage + pcount) = BmpData(wcount * sendPage + pcount)
            Next
        Next

        ' The whole screen-sized buffer is sent, so a narrower image is followed by zero bytes up
        ' to the full length.
        ifOut(buf)

    End Sub

    ' フレームバッファへBMP出力

    Public Sub printBmpRam(ByRef address As Integer, ByRef dataLength As Integer, ByRef BmpData() As Byte)

        Dim totaldata As Integer
        ' Sized one byte larger than printBmp's buffer because the RAM address takes three bytes
        ' instead of two.
        totaldata = 9 + moduleDotX * (moduleDotY \ 8)
        Dim buf(totaldata) As Byte

        buf(0) = &H1F
        buf(1) = &H28
        buf(2) = &H66
        buf(3) = &H1
        ' The address is split into three bytes, low first; for example 70000 gives 112, 17 and 1
        ' (112 + 17 × 256 + 1 × 65536).
        buf(4) = CByte(address Mod 256)
        buf(5) = CByte((address Mod 65536) \ 256)
        buf(6) = CByte(address \ 65536)
        buf(7) = CByte(dataLength Mod 256)
        buf(8) = CByte(dataLength \ 256)
        buf(9) = &H0

        ' dataLength bytes are copied from index 10; it must not exceed one screen of data, or the
        ' copy runs past the end of buf.
        For wcount As Integer = 0 To dataLength - 1
            buf(10 + wcount) = BmpData(wcount)
        Next

        ' As with printBmp, the full buffer is sent whatever dataLength is, so bytes after the
        ' copied data go out as zeros.
        ifOut(buf)

    End Sub

End Class
