''' <summary>
''' Checks the output side of the program: pictures turned into 8-dot column bands, programs
''' compiled by GU3000N, buffered display commands, and the START.DAT and on/off streams built from
''' a document. Those streams are sequences of frames, which FrameAt walks one frame at a time.
''' TwoLineDocument is a shared fixture that the panel and tool tests also build on. Tests that
''' touch the program's folders or its global GU run inside App.Run.
''' </summary>
<Collection("app")>
Public Class OutputTests
    ''' <summary>
    ''' A two-line document: line 0 a page with typed text, line 1 two steps, a scroll and a wait.
    ''' </summary>
    Public Shared Sub TwoLineDocument()
        App.NewPanel(2, 1)
        icfPanel.page(0).message(0).text = "PAGE"
        ' Sets the step count directly, without the step buttons.
        icfPanel.line(1).stepNum = 2
        icfPanel.line(1).stepmessage(0).text = "SCROLL"
        icfPanel.line(1).stepmessage(0).stepAction = "左スクロール"
        icfPanel.line(1).stepmessage(1).bmpFile = "四角"
        icfPanel.line(1).stepmessage(1).stepAction = "静止ディゾルブ"
    End Sub

    ''' <summary>
    ''' Where the payload of a frame addressed to address starts with bytes, or -1.
    ''' </summary>
    Public Shared Function FrameAt(ByVal stream() As Byte, ByVal address As Byte, ByVal bytes() As Byte) As Integer
        Dim p As Integer = 0
        ' Each frame is 2, the address, the payload length, the payload, then two more bytes. The
        ' walk stops at a byte that is not 2, or when fewer than three bytes are left.
        Do While p + 2 < stream.Length AndAlso stream(p) = 2
            If stream(p + 1) = address AndAlso stream.Skip(p + 3).Take(bytes.Length).SequenceEqual(bytes) Then Return p
            ' Skips the whole frame. For 2,5,1,&HAA,3,check the length is 1, so the next frame
            ' starts 1 + 5 = 6 bytes on.
            p += stream(p + 2) + 5
        Loop
        Return -1
    End Function

    ''' <summary>
    ''' A monochrome BMP file of width x height dots, all lit, at a lowercase path.
    ''' </summary>
    Public Shared Function MonochromeBmp(ByVal width As Integer, ByVal height As Integer) As String
        ' Rows are padded to whole 32-bit words: width 100 gives (131 \ 32) * 4 = 16 bytes per
        ' row.
        Dim stride = ((width + 31) \ 32) * 4
        ' 62 header bytes come first: a 14-byte file header, a 40-byte info header and an 8-byte
        ' two-entry palette; the rows follow.
        Dim data(62 + stride * height - 1) As Byte
        data(0) = Asc("B") : data(1) = Asc("M") : data(10) = 62 : data(14) = 40
        ' Width takes two bytes, little-endian. Height takes one byte, so it must stay below 256.
        ' Then one plane and 1 bit per pixel.
        data(18) = width Mod 256 : data(19) = width \ 256 : data(22) = height : data(26) = 1 : data(28) = 1
        For i = 62 To data.Length - 1
            data(i) = &HFF
        Next
        Dim file = Path.Combine(Path.GetTempPath(), "zaltevan-mono.bmp")
        IO.File.WriteAllBytes(file, data)
        Return file
    End Function

    <Fact>
    Public Sub PicturesBecomeColumnsOfEightDotBandsTopDotInBit7()
        ' A new Bitmap starts fully transparent black, so only the pixels set below can light
        ' dots, and dark blue turns out not to.
        Using img As New Bitmap(16, 16)
            img.SetPixel(0, 0, Color.White)
            img.SetPixel(1, 9, Color.LightGreen)
            img.SetPixel(2, 3, Color.DarkBlue)
            Dim data = GU.bitmapToBmpH(img, 16, 16)
            ' 16 columns of two bands, one byte each.
            Assert.Equal(32, data.Length)
            Assert.Equal(&H80, CInt(data(0)))
            ' Pixel (1,9) is in column 1, band 1, at index 1 * 2 + 1 = 3. It is the second dot of
            ' that band, so bit 6, &H40.
            Assert.Equal(&H40, CInt(data(3)))
            Assert.Equal(2, data.Count(Function(b) b <> 0))
        End Using
        App.Run(Sub()
                    ' 384 columns of four bands make 1536 bytes. frame(16) is column 4's top band,
                    ' with rows 4 to 7 lit.
                    Dim frame = GU.bitmapToBmpH(GU.BmpFileToBitmapFrame(imageDir & "\四角.bmp", False), 384, 32)
                    Assert.Equal(1536, frame.Length)
                    Assert.Equal(&HF, CInt(frame(4 * 4)))
                    ' With the flag True, column 0's whole top band is lit.
                    Assert.Equal(&HFF, CInt(GU.bitmapToBmpH(GU.BmpFileToBitmapFrame(imageDir & "\四角.bmp", True), 384, 32)(0)))
                    Assert.Equal(64, GU.BmpFileToBitmap32fit(imageDir & "\四角.bmp", False).Width)
                    Assert.ThrowsAny(Of Exception)(Function() GU.BmpFileToBitmap32fit(imageDir & "\ない.bmp", False))
                End Sub)
    End Sub

    <Fact>
    Public Sub PrintPassesJoinPrintsButKeepWhereJumpsLand()
        Dim g As New GU3000N
        g.source = "Sub Start()" & vbCrLf & " A = 1" & vbCrLf & " Print A" & vbCrLf & " Print A" & vbCrLf &
                   " Print &h41" & vbCrLf & " Print &h42" & vbCrLf & "LP:" & vbCrLf & " Print &h43" & vbCrLf & " GoTo LP" & vbCrLf & "End Sub" & vbCrLf
        Assert.True(g.compile())
        Dim code As String = g.code
        Assert.Contains("50 52 02 00 ", code)
        ' The two literal prints join into one print, 50 23 02 00 41 42. The print at LP stays
        ' separate because the GoTo lands on it, and 4A follows it.
        Assert.Contains("50 23 02 00 41 42 50 23 01 00 43 4A 50 ", code)
        ' The jump's offset counts from the end of its operand and must reach the print at LP.
        Dim lp As Integer = code.IndexOf("50 23 01 00 43 ") \ 3
        Dim jump As Integer = code.IndexOf("4A 50 ") \ 3
        ' The signed 16-bit offset sits little-endian in the two bytes after 4A 50, so a backward
        ' jump gives a negative value.
        Dim offset As Integer = CShort(Val("&H" & code.Substring(jump * 3 + 9, 2) & code.Substring(jump * 3 + 6, 2)))
        Assert.Equal(lp, jump + 4 + offset)
    End Sub

    <Fact>
    Public Sub CompilerTakesWordOperatorsInAnyCaseAndEmptyStringsAndRefusesUnknownStatements()
        Dim g As New GU3000N
        Dim program = Function(body As String) "Sub Start()" & vbCrLf & body & vbCrLf & "End Sub" & vbCrLf
        g.source = program(" A = 7" & vbCrLf & " B = A Mod 3")
        Assert.True(g.compile(), g.errorMessage)
        Dim code As String = g.code
        g.source = program(" A = 7" & vbCrLf & " B = A mod 3")
        Assert.True(g.compile(), g.errorMessage)
        ' Lowercase mod compiles to the same bytes as Mod.
        Assert.Equal(code, g.code)
        ' The comma ends the string, which leaves an empty string before 66.
        g.source = program(" Print ""a,"", 66")
        Assert.True(g.compile(), g.errorMessage)
        ' 61 2C is the text "a," and 42 is 66; the empty string adds no bytes between them.
        Assert.Contains("61 2C 42 ", g.code)
        g.source = program(" Foo bar baz")
        Assert.False(g.compile())
        ' The error message quotes the refused line.
        Assert.Contains("Foo bar baz", g.errorMessage)
    End Sub

    <Fact>
    Public Sub BitmapFontAndFrameBufferCommandsCarryAllTheirData()
        ' In BUF mode, commands are gathered rather than sent, and BufP and bmpFrombufP count
        ' their bytes.
        Dim g As New GU3000N With {.ifMode = "BUF"}
        Dim file = MonochromeBmp(100, 20)
        ' 100 columns of three 8-dot bands, then one module-sized image.
        Assert.True(g.printBmpFileFrombufXY(file, 0, 0))
        ' 20 rows make three 8-dot bands (20 / 8 rounded up), so 100 * 3 = 300 bytes.
        Assert.Equal(300, g.bmpFrombufP)
        Assert.True(g.printBmpFileFrombufXYfit(file, 0, 0))
        ' The fit version adds one module image: moduleDotX columns by moduleDotY \ 8 bands.
        Assert.Equal(300 + g.moduleDotX * (g.moduleDotY \ 8), g.bmpFrombufP)
        IO.File.Delete(file)
        ' Table 1 holds 6 * 128 bytes, whatever size the caller gave.
        Dim size As Integer = 0
        g.userFontDefine(1, size, New Byte(6 * 128 - 1) {})
        Assert.Equal(0, size)
        ' Five command bytes plus the 768-byte table.
        Assert.Equal(5 + 6 * 128, g.BufP)
        g.printBmpRam(70000, 1, New Byte() {&HAA})
        Dim sent(CInt(g.BufP) - 1) As Byte
        g.getBUF(sent)
        ' The address starts four bytes into printBmpRam's command. 70000 is &H011170, which
        ' little-endian is 112, 17, 1.
        Assert.Equal(New Byte() {112, 17, 1}, sent.Skip(5 + 6 * 128 + 4).Take(3))
    End Sub

    <Fact>
    Public Sub PageActionRowCommandsSkipRowsOutsideThePanel()
        App.Run(Sub()
                    ' With two lines, Row 8 and Pos 3,-1 fall outside the panel, so nothing
                    ' reaches the buffer; Row 1 does.
                    App.NewPanel(2)
                    GU.ifMode = "BUF"
                    GU.BufP = 0
                    Assert.True(pafDecode(New String() {"Row", "8", "1", "2", "3", ""}))
                    Assert.True(pafDecode(New String() {"Pos", "3,-1", "1", "2", "3", ""}))
                    Assert.Equal(0, GU.BufP)
                    Assert.True(pafDecode(New String() {"Row", "1", "1", "2", "3", ""}))
                    Assert.True(GU.BufP > 0)
                End Sub)
    End Sub

    <Fact>
    Public Sub StartDatHoldsEachLinesProgramAndImages()
        App.Run(Sub()
                    TwoLineDocument()
                    ' startDatMake also shows the compiled program as text in TextBox1.
                    Dim stream = startDatMake("")
                    Assert.Equal(GU.code, App.Form1.TextBox1.Text)
                    Assert.True(GU.codeLen > 0)
                    Dim code(GU.codeLen - 1) As Byte
                    GU.binaryCode(code)
                    ' The step line: its program at FROM 0, then its images from FROM 65536.
                    Dim head = New Byte() {&H1F, &H28, &H65, &H10, 0, 0, 0, GU.codeLen Mod 256, GU.codeLen \ 256, 0}
                    Dim p = FrameAt(stream, 1, head.Concat(code.Take(16)).ToArray())
                    Assert.True(p >= 0)
                    ' 65536 little-endian is 0, 0, 1, and this image frame comes after the program
                    ' frame.
                    Assert.True(FrameAt(stream, 1, New Byte() {&H1F, &H28, &H65, &H10, 0, 0, 1}) > p)
                    ' The page line: its page images from FROM 65536.
                    Assert.True(FrameAt(stream, 0, New Byte() {&H1F, &H28, &H65, &H10, 0, 0, 1}) >= 0)
                End Sub)
    End Sub

    <Fact>
    Public Sub OnAndOffDifferOnlyInThePowerCommand()
        App.Run(Sub()
                    Dim onData = onOffMake(True)
                    Dim offData = onOffMake(False)
                    Assert.Equal(onData.Length, offData.Length)
                    ' The power command in a frame to address 255; its last payload byte is the
                    ' on/off flag.
                    Dim p = FrameAt(onData, 255, New Byte() {&H1F, &H28, &H61, &H40, 1})
                    Assert.True(p >= 0)
                    ' The indexes where the two streams differ. The payload starts at p + 3, so
                    ' its fifth byte is at p + 7, and the check byte is two bytes later at p + 9.
                    Dim differ = Enumerable.Range(0, onData.Length).Where(Function(i) onData(i) <> offData(i)).ToArray()
                    ' the power byte and the frame's check byte
                    Assert.Equal(New Integer() {p + 7, p + 9}, differ)
                End Sub)
    End Sub
End Class
