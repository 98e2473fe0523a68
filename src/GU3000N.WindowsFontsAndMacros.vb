#Region "Imports"

Imports System.IO
#End Region
Partial Friend Class GU3000N
#Region "getFontbmp"


#End Region


    'command
    '**************
    'リスト デシジョナルコマンドを配列にストアする
    '**************

    '          ...................end of declaration.............


#Region "ユーザーコマンド"
    ''' <summary>
    ''' Loads the file through readBmpFileEx, which also sets width and height and fails for
    ''' anything but a monochrome file; on failure it shows a message and returns False. Otherwise
    ''' it sends width * (height \ 8) bytes of bmph: 128 x 32 gives 512 bytes, and a height of 30
    ''' counts only 3 rows of 8, giving 384.
    ''' </summary>
    Public Function printBmpFileFrombufEx(ByRef FileName As String, ByRef width As Integer, ByRef height As Integer)
        If readBmpFileEx(FileName, width, height) = False Then
            MsgBox("monochrome File only!")
            Return False
        End If
        printBmpFrombuf(width * (height \ 8), bmph)
        Return True
    End Function
    ''' <summary>
    ''' Sends 1F 28 65 10, the FROM address and the size, then size bytes of bmpFrombuf starting at
    ''' bmpFrombufAddress. Address and size each take three bytes, low byte first, so both must stay
    ''' below 16777216. FromAddress 65536 gives 00 00 01, and size 18928 gives F0 49 00.
    ''' </summary>
    Public Sub printBmpFrombufOut(ByRef FromAddress As Integer, ByRef bmpFrombufAddress As Integer, ByRef size As Integer)
        Dim i As Integer
        Dim d() As Byte
        ReDim d(9 + size)
        d(0) = &H1F
        d(1) = &H28    'Fn
        d(2) = &H65    'a
        d(3) = &H10    'pL
        d(4) = FromAddress Mod 256
        d(5) = (FromAddress Mod 65536) \ 256
        d(6) = FromAddress \ 65536
        d(7) = size Mod 256
        d(8) = (size Mod 65536) \ 256
        d(9) = size \ 65536

        ' Index 10 onward holds the data, so d is 10 + size bytes long.
        For i = 0 To size - 1
            d(10 + i) = bmpFrombuf(bmpFrombufAddress + i)
        Next
        ifOut(d)
    End Sub
    'コンパイル済みコードをFROMの先頭（画像領域の下）に書き込む
    Public Sub rewriteOnly()
        ' Each byte of the compiled code is three hex characters of mcode, so m holds codeLen
        ' bytes. binaryCode fills it, and printBmpFrom writes it from address 0.
        Dim m(codeLen - 1) As Byte
        binaryCode(m)
        printBmpFrom(0, codeLen, m)
    End Sub
    ''' <summary>
    ''' sw is stored in a Byte, so only 0 to 255 fit; the same holds in drawMode.
    ''' </summary>
    Public Sub reverseMode(ByRef sw As Integer)
        Dim d(2) As Byte
        d(0) = &H1F
        d(1) = &H72    'a
        d(2) = sw
        ifOut(d)
    End Sub
    Public Sub drawMode(ByRef sw As Integer)
        Dim d(2) As Byte
        d(0) = &H1F
        d(1) = &H77    'a
        d(2) = sw
        ifOut(d)
    End Sub
    Public Sub windowSelect(ByRef window As Integer)
        Dim d(4) As Byte
        d(0) = &H1F
        d(1) = &H28    'Fn
        d(2) = &H77    'a
        d(3) = &H1 'pL
        d(4) = CByte(window)
        ifOut(d)
    End Sub
    ''' <summary>
    ''' m = 1 defines the window; windowCancel sends the same command with m = 0 and no geometry.
    ''' Each of the four values goes out as two bytes, low byte first, so 300 gives 2C 01 and values
    ''' must stay below 65536.
    ''' </summary>
    Public Sub windowDefine(ByRef window As Integer, _
                               ByRef wLeft As Integer, _
                               ByRef wTop As Integer, _
                               ByRef width As Integer, _
                               ByRef height As Integer)
        Dim d(13) As Byte
        d(0) = &H1F
        d(1) = &H28    'Fn
        d(2) = &H77    'a
        d(3) = &H2 'pL
        d(4) = CByte(window)
        d(5) = &H1 'm
        d(6) = wLeft Mod 256
        d(7) = wLeft \ 256
        d(8) = wTop Mod 256
        d(9) = wTop \ 256
        d(10) = width Mod 256
        d(11) = width \ 256
        d(12) = height Mod 256
        d(13) = height \ 256

        ifOut(d)
    End Sub
    Public Sub windowCancel(ByRef window As Integer)
        Dim d(5) As Byte
        d(0) = &H1F
        d(1) = &H28    'Fn
        d(2) = &H77    'a
        d(3) = &H2 'pL
        d(4) = CByte(window)
        d(5) = &H0 'm
        ifOut(d)
    End Sub
    Public Sub downloadEnable(ByRef sw As Integer)
        Dim d(2) As Byte
        d(0) = &H1B
        d(1) = &H25
        d(2) = CByte(sw)

        ifOut(d)
    End Sub
    ''' <summary>
    ''' ddata is copied in its own order, dWidth columns of dHeight \ 8 bytes each. It must hold at
    ''' least dWidth * h bytes: a 5-dot-wide, 8-dot-high character sends 5 data bytes after the
    ''' 6-byte header. The one code fills both bytes 3 and 4.
    ''' </summary>
    Public Sub downloadDefine1(ByRef size As Integer, ByRef code As Integer, ByRef dWidth As Integer, ByRef dHeight As Integer, ByRef ddata() As Byte)
        Dim i As Integer
        Dim j As Integer
        Dim h As Integer
        Dim d() As Byte
        ReDim d(5 + dWidth * (dHeight \ 8))
        h = dHeight \ 8
        d(0) = &H1B
        d(1) = &H26
        d(2) = CByte(size)
        d(3) = CByte(code)
        d(4) = CByte(code)
        d(5) = CByte(dWidth)
        For i = 0 To dWidth - 1
            For j = 0 To h - 1
                d(6 + i * h + j) = ddata(i * h + j)
            Next
        Next
        ifOut(d)
    End Sub
    Public Sub downloadCancel1(ByRef size As Integer, ByRef code As Integer)
        Dim d(3) As Byte
        d(0) = &H1B
        d(1) = &H3F
        d(2) = CByte(size)
        d(3) = CByte(code)
        ifOut(d)
    End Sub
    ''' <summary>
    ''' Sends exactly 32 bytes of ddata after the two code bytes, so ddata needs at least 32
    ''' elements.
    ''' </summary>
    Public Sub downloadDefine2(ByRef hCode As Integer, ByRef lcode As Integer, ByRef ddata() As Byte)
        Dim i As Integer
        Dim d(37) As Byte
        d(0) = &H1F
        d(1) = &H28
        d(2) = &H67 'g
        d(3) = &H10 'pL
        d(4) = CByte(hCode)
        d(5) = CByte(lcode)
        For i = 0 To 31
            d(6 + i) = ddata(i)
        Next
        ifOut(d)

    End Sub
    Public Sub downloadCancel2(ByRef hCode As Integer, ByRef lcode As Integer)
        Dim d(5) As Byte
        d(0) = &H1F
        d(1) = &H28
        d(2) = &H67 'g
        d(3) = &H11 'pL
        d(4) = CByte(hCode)
        d(5) = CByte(lcode)
        ifOut(d)
    End Sub
    Public Sub downloadSave(ByRef size As Integer)
        Dim d(4) As Byte
        d(0) = &H1F
        d(1) = &H28    'Fn
        d(2) = &H65    'a
        d(3) = &H11 'pL
        d(4) = CByte(size)

        ifOut(d)
    End Sub
    Public Sub downloadTransfer(ByRef size As Integer)
        Dim d(4) As Byte
        d(0) = &H1F
        d(1) = &H28    'Fn
        d(2) = &H65    'a
        d(3) = &H21 'pL
        d(4) = CByte(size)

        ifOut(d)
    End Sub
    ''' <summary>
    ''' Tables 1, 2 and 4 replace s with 6, 16 or 64. Any other table keeps the caller's s, and the
    ''' caller's variable is untouched because s is ByVal. 128 * s bytes follow the header, so table
    ''' 2 sends 2048 bytes and d has 2053.
    ''' </summary>
    Public Sub userFontDefine(ByRef table As Integer, ByVal s As Integer, ByRef ddata() As Byte)
        Dim i As Integer
        Dim d() As Byte
        Select Case table
            Case 1
                s = 6
            Case 2
                s = 16
            Case 4
                s = 64
        End Select

        ReDim d(4 + (s * 128))
        d(0) = &H1F
        d(1) = &H28    'Fn
        d(2) = &H65    'a
        d(3) = &H13 'pL
        d(4) = CByte(table)

        For i = 0 To 128 * s - 1
            d(5 + i) = ddata(i)
        Next

        ifOut(d)
    End Sub
    ''' <summary>
    ''' Sends "IN" and reads a reply through IfInStr into a four-space string whose content and
    ''' result are then dropped. userModeOut sends "OUT" and reads nothing.
    ''' </summary>
    Public Sub userModeIn()
        Dim d(5) As Byte
        d(0) = &H1F
        d(1) = &H28
        d(2) = &H65
        d(3) = &H1
        d(4) = Asc("I")
        d(5) = Asc("N")
        ifOut(d)
        IfInStr(Space(4), 2)
    End Sub
    Public Sub userModeOut()
        Dim d(6) As Byte
        d(0) = &H1F
        d(1) = &H28
        d(2) = &H65
        d(3) = &H2
        d(4) = Asc("O")
        d(5) = Asc("U")
        d(6) = Asc("T")
        ifOut(d)

    End Sub
    Public Sub portSetting(ByRef port As Integer, ByRef portset As Integer)
        Dim d(5) As Byte
        d(0) = &H1F
        d(1) = &H28
        d(2) = &H70
        d(3) = &H1
        d(4) = CByte(port)
        d(5) = CByte(portset)
        ifOut(d)
    End Sub
    Public Sub portOutput(ByRef port As Integer, ByRef pdate As Integer)
        Dim d(5) As Byte
        d(0) = &H1F
        d(1) = &H28
        d(2) = &H70
        d(3) = &H10
        d(4) = CByte(port)
        d(5) = CByte(pdate)
        ifOut(d)
    End Sub
    ''' <summary>
    ''' After the query it waits Sleep(50), reads four bytes and returns the fourth; readMemorySw
    ''' works the same way.
    ''' </summary>
    Public Function portInput(ByRef port As Integer) As Byte
        Dim d(4) As Byte
        d(0) = &H1F
        d(1) = &H28
        d(2) = &H70
        d(3) = &H20
        d(4) = CByte(port)
        ifOut(d)
        Sleep(50)
        Dim c(3) As Byte
        IfIn(c, 20)
        portInput = c(3)
    End Function

#End Region

#Region "add"
    ''' <summary>
    ''' The length goes out as two bytes, low byte first, so dataLength must be below 65536.
    ''' </summary>
    Public Sub fromRamMacroDefine(ByRef macroData() As Byte, ByRef dataLength As Integer)
        Dim i As Integer
        Dim d() As Byte
        ReDim d(3 + dataLength)
        d(0) = &H1F
        d(1) = &H3A
        d(2) = dataLength Mod 256
        d(3) = dataLength \ 256
        For i = 0 To dataLength - 1
            d(4 + i) = macroData(i)
        Next
        ifOut(d)
    End Sub

#Region "macro"
    ''' <summary>
    ''' The header is nine bytes: command, number, two length bytes, stepTimer and loopTimer. The
    ''' macro bytes follow from index 9.
    ''' </summary>
    Public Sub fromMacroDefine(ByRef number As Integer, ByRef stepTimer As Integer, ByRef loopTimer As Integer, ByRef macroData() As Byte, ByRef dataLength As Integer)
        Dim i As Integer
        Dim d() As Byte
        ReDim d(8 + dataLength)
        d(0) = &H1F
        d(1) = &H28
        d(2) = &H65
        d(3) = 18
        d(4) = number
        d(5) = dataLength Mod 256
        d(6) = dataLength \ 256
        d(7) = stepTimer
        d(8) = loopTimer
        For i = 0 To dataLength - 1
            d(9 + i) = macroData(i)
        Next
        ifOut(d)
    End Sub
    Public Sub fromMacroStart(ByRef number As Integer, ByRef stepTimer As Integer, ByRef loopTimer As Integer, ByRef macroData() As Byte, ByRef dataLength As Integer)
        'userMode In
        userModeIn()
        'macro define
        fromMacroDefine(number, stepTimer, loopTimer, macroData, dataLength)


        ' The order matters: define the macro, then dummyRead, then set memory switch 19 to
        ' number, then dummyRead again. Each dummyRead sends the @@ query and reads the answer
        ' before the next command. storelinePmacroOut uses the same sequence with switch 19 set to
        ' 0.
        dummyRead()
        writeMemorySw(19, number)
        dummyRead()

        'userMode Out
        userModeOut()
    End Sub
#End Region

    Public Sub MacroGo(ByRef number As Integer, ByRef stepTimer As Integer, ByRef idleTimer As Integer)
        Dim d(4) As Byte
        d(0) = &H1F
        d(1) = &H5E
        d(2) = CByte(number)
        d(3) = stepTimer
        d(4) = idleTimer
        ifOut(d)
    End Sub
    Public Sub writeMemorySw(ByRef sw As Integer, ByRef d As Integer)

        Dim a(5) As Byte
        a(0) = &H1F
        a(1) = &H28  'Fn
        a(2) = &H65   'a
        a(3) = &H3   'PL
        a(4) = CByte(sw)
        a(5) = CByte(d)

        ifOut(a)
    End Sub
    Public Function readMemorySw(ByRef sw As Integer) As Byte
        Dim a(4) As Byte
        a(0) = &H1F
        a(1) = &H28  'Fn
        a(2) = &H65  'a
        a(3) = &H4   'pL
        a(4) = CByte(sw)

        ifOut(a)
        Sleep(50)
        Dim c(3) As Byte
        IfIn(c, 20)
        readMemorySw = c(3)
    End Function
    ''' <summary>
    ''' Returns 0 when sending or reading fails. Otherwise Val parses characters 4 to 6 of the
    ''' six-character reply, so a reply ending in "256" gives 256, and non-digits there give 0.
    ''' </summary>
    Public Function readXDot() As Integer
        Dim d(4) As Byte
        d(0) = &H1F
        d(1) = &H28
        d(2) = &H65
        d(3) = &H40
        d(4) = &H40    '@@

        If ifOut(d) = False Then Return 0
        Sleep(200)
        Dim ss As String
        ss = Space(6)
        If IfInStr(ss, 2) = False Then Return 0
        readXDot = Val(Mid(ss, 4, 3))

    End Function
    Public Function readYDot() As Integer
        Dim d(4) As Byte
        d(0) = &H1F
        d(1) = &H28
        d(2) = &H65
        d(3) = &H40
        d(4) = &H41    '@A

        If ifOut(d) = False Then Return 0
        Sleep(200)
        Dim ss As String
        ss = Space(6)
        If IfInStr(ss, 2) = False Then Return 0
        readYDot = Val(Mid(ss, 4, 3))

    End Function
    ''' <summary>
    ''' Sends dataLength zero bytes; a new Byte array is already zero, and a dataLength of 0 sends
    ''' an empty array.
    ''' </summary>
    Public Sub dummyWrite(ByRef dataLength As Integer)
        Dim d(dataLength - 1) As Byte
        For i = 0 To dataLength - 1
            d(i) = 0
        Next
        ifOut(d)
    End Sub
    ''' <summary>
    ''' Sends the same @@ query as readXDot but waits only Sleep(50) and ignores failures. It
    ''' returns the raw six-character buffer, which callers use only to pace the exchange.
    ''' </summary>
    Public Function dummyRead() As String
        Dim d(4) As Byte
        d(0) = &H1F
        d(1) = &H28
        d(2) = &H65
        d(3) = &H40
        d(4) = &H40    '@@
        ifOut(d)
        Sleep(50)
        Dim ss As String
        ss = Space(6)
        IfInStr(ss, 20)
        dummyRead = ss
    End Function
#End Region

#Region "Property"
    '                          -----------------------------------------------
    '                           property
    '                          -----------------------------------------------

    Public ReadOnly Property code() As String
        Get
            code = mcode
        End Get
    End Property
    Public ReadOnly Property errorMessage() As String
        Get
            errorMessage = mErrorMessage
        End Get
    End Property
    Public ReadOnly Property codeLen() As Integer
        Get
            ' Three characters of mcode make one byte, so a 9-character code is 3 bytes long;
            ' storelinePmacroOut rejects results above 16384.
            codeLen = Len(mcode) \ 3
        End Get
    End Property


    Public Sub binaryCode(ByRef m() As Byte)
        Dim i As Integer
        For i = 0 To Len(mcode) \ 3 - 1
            ' Each triple is read as hexadecimal: "041" gives 65, so a triple must stay at or
            ' below "0FF" to fit a Byte.
            m(i) = Val("&H" & Mid(mcode, i * 3 + 1, 3))
        Next
    End Sub

    Public Sub addSourceCr(ByRef Text)
        ' Appends one line ending in CRLF; storelinePmacroOut sets source to "" before building a
        ' script with this.
        source = source & Text & vbCrLf
    End Sub

    ''' <summary>
    ''' Lists the three variable tables as name:value lines in one message box, in the order of the
    ''' three loops.
    ''' </summary>
    Public Sub viewHensuu()
        Dim ss As String
        Dim i As Short
        ss = ""
        For i = 0 To UBound(ListHensuu)
            ss = ss & ListHensuu(i) & ":" & ListHensuuH(i) & vbCrLf
        Next
        For i = 0 To UBound(ListHensuuI)
            ss = ss & ListHensuuI(i) & ":" & ListHensuuIH(i) & vbCrLf
        Next
        For i = 0 To UBound(ListHensuuC)
            ss = ss & ListHensuuC(i) & ":" & ListHensuuCH(i) & vbCrLf
        Next
        MsgBox(ss)
    End Sub
    Public Sub viewLabel()
        Dim ss As String
        Dim i As Short
        ss = ""
        For i = 0 To UBound(ListLabel)
            ' Appending stops once the text reaches 1024 characters, though the loop keeps
            ' running. The last line added can carry it past 1024.
            If ss.Length < 1024 Then
                ss = ss & ListLabel(i) & ":" & ListLabelH(i) & ":" & ListLabelA(i) & vbCrLf
            End If
        Next
        MsgBox(ss)
    End Sub
    Public Sub viewRoutine()
        Dim ss As String
        Dim i As Short
        ss = ""
        For i = 0 To UBound(ListRoutine)
            ss = ss & ListRoutine(i) & ":" & ListRoutineH(i) & vbCrLf
        Next
        MsgBox(ss)
    End Sub
#End Region


End Class
