' Converts monochrome Windows BMP files (1 bit per pixel) into a packed byte layout and builds
' byte commands that store and show bitmaps. Each reader opens the file and rejects any
' bits-per-pixel value other than 1. It then unpacks the bottom-up, 4-byte-padded pixel rows into
' one value per pixel and repacks them column by column into the shared bmph array, eight
' vertically stacked pixels per byte with the top pixel in bit 7. The printBmpFile* wrappers call
' a reader and then either pass bmph to printBmp or copy it into the shared bmpFrombuf at
' bmpFrombufP, which moves forward as bytes are appended. printBmpFrom and the displayBmpFrom*
' routines fill a fixed header plus little-endian fields and hand the array to ifOut, so a reader
' must finish before its bytes are copied or sent.
Option Strict Off
Option Explicit On
Partial Friend Class GU3000N

    'ビットマップデータの書き込み
    Public Sub printBmpFrom(ByRef address As Integer, ByRef dataLength As Integer, ByRef BmpData() As Byte)
        ' An upper bound of 9+dataLength gives 10 header bytes plus exactly dataLength payload
        ' bytes, e.g. 1024 bytes of bitmap makes a 1034-byte array.
        Dim outData(9 + dataLength) As Byte
        Dim i As Integer
        outData(0) = &H1F
        outData(1) = &H28
        outData(2) = &H65
        outData(3) = 16
        ' The address is split into three little-endian bytes, e.g. 70000 gives 112, 17, 1
        ' (1*65536 + 17*256 + 112). Assigning a value above 255 to a Byte raises an overflow here
        ' with no handler, so address and dataLength must stay below 16,777,216.
        outData(4) = (address Mod 256)
        outData(5) = (address Mod 65536) \ 256
        outData(6) = address \ 65536
        ' Same three-byte encoding for the length, e.g. 1024 gives 0, 4, 0.
        outData(7) = (dataLength Mod 256)
        outData(8) = (dataLength Mod 65536) \ 256
        outData(9) = dataLength \ 65536

        ' Copies the first dataLength bytes of BmpData; a shorter array raises an index error
        ' straight to the caller, since this Sub has no error handler.
        For i = 0 To dataLength - 1
            outData(10 + i) = BmpData(i)
        Next i
        ifOut(outData)
    End Sub

    'ビットマップデータの(座標指定無し)表示
    Public Sub displayBmpFrom(ByRef Memory As Integer, ByRef address As Integer, ByRef bmpWidth As Integer, ByRef bmpHeight As Integer)
        Dim outData(14) As Byte
        outData(0) = &H1F
        outData(1) = &H28
        outData(2) = &H66
        outData(3) = 16
        ' Memory is stored as a single byte, so it must be 0 to 255.
        outData(4) = Memory
        outData(5) = (address Mod 256)
        outData(6) = (address Mod 65536) \ 256
        outData(7) = address \ 65536
        ' With no source Y given, the 16-bit field at bytes 8-9 carries moduleDotY \ 8 with a zero
        ' high byte, e.g. moduleDotY 64 sends 8; displayBmpFromEx puts SourceY here instead.
        outData(8) = moduleDotY \ 8
        outData(9) = 0
        ' Width goes out as a 16-bit little-endian value, so bmpWidth must be below 65536.
        outData(10) = bmpWidth Mod 256
        outData(11) = bmpWidth \ 256
        ' Height is sent in 8-dot bands and is truncated, e.g. bmpHeight 64 sends 8 but 60 sends
        ' 7, so a partial last band is not counted.
        outData(12) = (bmpHeight \ 8) Mod 256
        outData(13) = (bmpHeight \ 8) \ 256
        outData(14) = &H1
        ifOut(outData)
    End Sub

    'ビットマップデータの表示(拡張)
    Public Sub displayBmpFromEx(ByRef Memory As Integer, ByRef address As Integer, ByRef SourceY As Integer, ByRef bmpWidth As Integer, ByRef bmpHeight As Integer)
        Dim outData(14) As Byte
        outData(0) = &H1F
        outData(1) = &H28
        outData(2) = &H66
        outData(3) = 16
        outData(4) = Memory
        outData(5) = (address Mod 256)
        outData(6) = (address Mod 65536) \ 256
        outData(7) = address \ 65536
        ' SourceY is sent as given, not divided by 8, as a 16-bit little-endian value.
        outData(8) = SourceY Mod 256
        outData(9) = SourceY \ 256
        outData(10) = bmpWidth Mod 256
        outData(11) = bmpWidth \ 256
        outData(12) = (bmpHeight \ 8) Mod 256
        outData(13) = (bmpHeight \ 8) \ 256
        outData(14) = &H1
        ifOut(outData)
    End Sub

    'ビットマップデータの(座標指定無し)表示(スクロール無し)
    Public Sub displayBmpFromS(ByRef Memory As Integer, ByRef address As Integer, ByRef bmpWidth As Integer, ByRef bmpHeight As Integer, ByRef speed As Integer)
        Dim outData(15) As Byte
        outData(0) = &H1F
        outData(1) = &H28
        outData(2) = &H66
        ' This routine differs from displayBmpFrom only in this fourth header byte and the extra
        ' speed byte at index 15, which is why the array has 16 entries.
        outData(3) = &H90S
        outData(4) = Memory
        outData(5) = (address Mod 256)
        outData(6) = (address Mod 65536) \ 256
        outData(7) = address \ 65536
        outData(8) = moduleDotY \ 8
        outData(9) = 0
        outData(10) = bmpWidth Mod 256
        outData(11) = bmpWidth \ 256
        outData(12) = (bmpHeight \ 8) Mod 256
        outData(13) = (bmpHeight \ 8) \ 256
        outData(14) = &H1
        ' Speed is a single byte and must be 0 to 255.
        outData(15) = speed
        ifOut(outData)
    End Sub

    'ビットマップデータの表示(拡張)(スクロール無し)
    Public Sub displayBmpFromExS(ByRef Memory As Integer, ByRef address As Integer, ByRef SourceY As Integer, ByRef bmpWidth As Integer, ByRef bmpHeight As Integer, ByRef speed As Integer)
        Dim outData(15) As Byte
        outData(0) = &H1F
        outData(1) = &H28
        outData(2) = &H66
        ' Same relation to displayBmpFromEx as displayBmpFromS has to displayBmpFrom: this header
        ' byte and one trailing speed byte.
        outData(3) = &H90S
        outData(4) = Memory
        outData(5) = (address Mod 256)
        outData(6) = (address Mod 65536) \ 256
        outData(7) = address \ 65536
        outData(8) = SourceY Mod 256
        outData(9) = SourceY \ 256
        outData(10) = bmpWidth Mod 256
        outData(11) = bmpWidth \ 256
        outData(12) = (bmpHeight \ 8) Mod 256
        outData(13) = (bmpHeight \ 8) \ 256
        outData(14) = &H1
        outData(15) = speed
        ifOut(outData)
    End Sub


    'ファイルデータをバッファ配列に読込み
    Public Function readBmpFile(ByRef Bmpfile As String) As Boolean
        Dim bmp2D() As Byte
        Dim x, y As Integer
        Dim x1, y1 As Integer
        Dim F As Integer

        Dim resX, resY As Integer
        Dim b8byte(200000) As Byte

        Dim BImageAdr As Integer
        Dim WinBmpBit As Byte
        Dim F2 As Integer
        Dim LOOP_Y As Integer

        Dim Address As Integer

        Dim bmpPolar As Byte
        Dim DataType As Integer

        ' bmph is cleared before any check, so a failed read leaves it either all zero or partly
        ' filled from this file.
        Array.Clear(bmph, 0, bmph.Length) 'バッファクリア
        ' bmp2D holds one 0/1 value per pixel at index y*resX + x; an image whose indexes run past
        ' this array or b8byte raises an error that the handler below turns into False.
        ReDim bmp2D(1600000)


        ' From here any runtime error, such as a missing file, a short file or an index out of
        ' range, jumps to ReadError and the function returns False.
        On Error GoTo ReadError
        bmpPolar = 0
        Dim UseReverseBmp As Byte = 1

        ' Bmpfile is ByRef, so the caller's variable comes back lower-cased too.
        Bmpfile = LCase(Bmpfile)

        ' InStr accepts ".bmp" anywhere in the path, e.g. "a.bmp.txt" passes, whereas checkBmpFile
        ' and the XY readers require it at the end.
        If InStr(Bmpfile, ".bmp") = 0 Then
            MsgBox("Not BMP File!")
            GoTo ReadError
        End If

        Dim imgfile As New System.IO.FileStream(Bmpfile, IO.FileMode.Open, IO.FileAccess.Read)
        Dim FileLen As Integer = imgfile.Length                '読み込むファイルの長さパラメータ設定
        Dim data As Byte() = New Byte(FileLen - 1) {} 'バイトデータ作成

        imgfile.Read(data, 0, imgfile.Length)  '読み込み
        imgfile.Close()

        ' BMP stores width and height little-endian; only the two low bytes are combined, so sizes
        ' above 65535 are not read correctly.
        resX = data(19) * 256 + data(X_DOT_OFFSET)      'X(横)ドット数
        resY = data(23) * 256 + data(Y_DOT_OFFSET)      'Y(縦)ドット数

        ' Bytes 28-29 hold the BMP bits-per-pixel field; anything but 1 returns False here without
        ' a message.
        DataType = data(29) * 256 + data(28) 'DataTypeは１以外選択不可

        If DataType <> 1 Then
            GoTo ReadError
        End If

        ' x1 and y1 equal the full image size, so the stepping loops further down run once and the
        ' whole image is packed as one block.
        x1 = resX : y1 = resY

        If (resX <> 0) And (resY <> 0) Then
            For y = 0 To resY - 1
                ' Each source byte carries eight pixels with the leftmost in bit 7; F walks the
                ' mask from &H80 down to 1 to split them.
                For x = 0 To (resX / 8) - 1
                    ' Rows are padded to 4 bytes and stored bottom-up, so display row y comes from
                    ' file row resY-1-y; Int(x/4)*4 + (x Mod 4) equals x. Example: resX 100 gives
                    ' a stride of Int(131/32)*4 = 16, and with resY 60, y = 0 reads row 59 at
                    ' 59*16 + x + PAT_OFFSET.
                    b8byte(y * (resX / 8) + x) = data((resY - 1 - y) * Int((resX + 31) / 32) * 4 + Int(x / 4) * 4 + (x Mod 4) + PAT_OFFSET)
                    '資料によればbmpは下から上に書く、また横方向は4バイトのワードになっている問題がある
                    F = &H80
                    For F2 = 0 To 7
                        If (b8byte(y * (resX / 8) + x) And F) = 0 Then
                            bmp2D(y * resX + x * 8 + F2) = 0
                        Else
                            bmp2D(y * resX + x * 8 + F2) = 1
                        End If
                        F = F \ 2
                    Next
                Next x
            Next y
            Address = 0

            ' With the step equal to the full size, y and x are 0 exactly once; F2 then walks the
            ' columns and LOOP_Y walks 8-row bands.
            For y = 0 To (resY - 1) Step y1
                For x = 0 To (resX - 1) Step x1
                    For F2 = 0 To x1 - 1
                        For LOOP_Y = 0 To (y1 - 1) Step 8
                            ' BImageAdr is the top pixel of the band in column F2; adding x1*k (x1
                            ' = resX, one row) steps k rows down.
                            BImageAdr = (y + LOOP_Y) * resX + x + F2
                            WinBmpBit = 0
                            ' With bmpPolar 0 the top pixel of the band goes to bit 7 and the
                            ' bottom one to bit 0; the other branch reverses that order.
                            If bmpPolar = 0 Then
                                If bmp2D((BImageAdr)) = 0 Then
                                    WinBmpBit += 0
                                Else
                                    WinBmpBit += 128
                                End If
                                If bmp2D((BImageAdr + x1)) = 0 Then
                                    WinBmpBit += 0
                                Else
                                    WinBmpBit += 64
                                End If
                                If bmp2D((BImageAdr + x1 * 2)) = 0 Then
                                    WinBmpBit += 0
                                Else
                                    WinBmpBit += 32
                                End If
                                If bmp2D((BImageAdr + x1 * 3)) = 0 Then
                                    WinBmpBit += 0
                                Else
                                    WinBmpBit += 16
                                End If
                                If bmp2D((BImageAdr + x1 * 4)) = 0 Then
                                    WinBmpBit += 0
                                Else
                                    WinBmpBit += 8
                                End If
                                If bmp2D((BImageAdr + x1 * 5)) = 0 Then
                                    WinBmpBit += 0
                                Else
                                    WinBmpBit += 4
                                End If
                                If bmp2D((BImageAdr + x1 * 6)) = 0 Then
                                    WinBmpBit += 0
                                Else
                                    WinBmpBit += 2
                                End If
                                If bmp2D((BImageAdr + x1 * 7)) = 0 Then
                                    WinBmpBit += 0
                                Else
                                    WinBmpBit += 1
                                End If
                            Else
                                If bmp2D((BImageAdr)) = 0 Then
                                    WinBmpBit += 0
                                Else
                                    WinBmpBit += 1
                                End If
                                If bmp2D((BImageAdr + x1)) = 0 Then
                                    WinBmpBit += 0
                                Else
                                    WinBmpBit += 2
                                End If
                                If bmp2D((BImageAdr + x1 * 2)) = 0 Then
                                    WinBmpBit += 0
                                Else
                                    WinBmpBit += 4
                                End If
                                If bmp2D((BImageAdr + x1 * 3)) = 0 Then
                                    WinBmpBit += 0
                                Else
                                    WinBmpBit += 8
                                End If
                                If bmp2D((BImageAdr + x1 * 4)) = 0 Then
                                    WinBmpBit += 0
                                Else
                                    WinBmpBit += 16
                                End If
                                If bmp2D((BImageAdr + x1 * 5)) = 0 Then
                                    WinBmpBit += 0
                                Else
                                    WinBmpBit += 32
                                End If
                                If bmp2D((BImageAdr + x1 * 6)) = 0 Then
                                    WinBmpBit += 0
                                Else
                                    WinBmpBit += 64
                                End If
                                If bmp2D((BImageAdr + x1 * 7)) = 0 Then
                                    WinBmpBit += 0
                                Else
                                    WinBmpBit += 128
                                End If
                            End If

                            ' UseReverseBmp is set to 1 above, so bytes are kept as read; 0 would
                            ' invert every bit.
                            If UseReverseBmp = 0 Then
                                WinBmpBit = (WinBmpBit Xor &HFF)
                            End If
                            ' Bytes come out column by column, each column's bands top to bottom,
                            ' resX * ceil(resY/8) in all, e.g. 128x64 fills bmph(0) to bmph(1023).
                            bmph(Address) = WinBmpBit Mod 256
                            Address = Address + 1
                        Next
                    Next
                Next
            Next
        Else
            ' A zero width or height shows a message and returns False.
            MsgBox("File size 0 error!")
            GoTo ReadError
        End If

        readBmpFile = True
        Exit Function

ReadError:
        readBmpFile = False
    End Function

    'ファイルデータをチェック
    Public Function checkBmpFile(ByRef Bmpfile As String, ByRef xsize As Integer, ByRef ysize As Integer) As Boolean
        ' Validates a file without converting it: suffix, pixel count and bits per pixel,
        ' reporting the size through xsize and ysize.
        Dim DataType As Integer
        On Error GoTo ReadError
        ' Lower-casing here also changes the caller's ByRef string and lets ".BMP" pass the suffix
        ' test.
        Bmpfile = LCase(Bmpfile)

        '拡張子チェック
        If Not (Strings.Right(Bmpfile, 4) = ".bmp") Then
            ' Only a trailing ".bmp" is accepted; a wrong suffix shows a message and returns False
            ' before the file is opened.
            MsgBox("拡張子.bmpのファイルを指定してください。")
            Return False
        End If

        Dim imgfile As New System.IO.FileStream(Bmpfile, IO.FileMode.Open, IO.FileAccess.Read)
        Dim FileLen As Integer = imgfile.Length                '読み込むファイルの長さパラメータ設定
        Dim data As Byte() = New Byte(FileLen - 1) {} 'バイトデータ作成

        imgfile.Read(data, 0, imgfile.Length)  '読み込み
        imgfile.Close()


        ' xsize and ysize are written before the size and type checks, so the caller sees the
        ' dimensions even when False is returned.
        xsize = data(19) * 256 + data(X_DOT_OFFSET)      'X(横)ドット数
        ysize = data(23) * 256 + data(Y_DOT_OFFSET)      'Y(縦)ドット数
        ' 262144 is 512*512 pixels, e.g. 600x500 = 300000 is rejected. Two values up to 65535 can
        ' multiply past the Integer range; that overflow goes to ReadError and returns False
        ' without a message.
        If (CInt(xsize) * CInt(ysize)) > 262144 Then     'ビットマップデータ格納可能エリア
            MsgBox("画像サイズを&H40000バイトで納まる大きさに指定してください。")
            Return False
        End If

        ' The type is checked after the size, so an oversized file gets the size message even when
        ' it is not monochrome.
        DataType = data(29) * 256 + data(28) 'DataTypeは１以外選択不可
        If DataType <> 1 Then
            MsgBox("モノクロのWindowsビットマップ形式のファイルを指定してください。")
            Return False
        End If

        Return True
' ReadError is reached only through a runtime error, because the success path leaves with Return.
ReadError:

        checkBmpFile = False
    End Function


    'ヘッダのドット数に見合う画素データがファイルに含まれているか
    Private Function bmpDataFits(ByRef data() As Byte, ByVal resX As Integer, ByVal resY As Integer) As Boolean
        ' Negative sizes fail outright.
        If resX < 0 Or resY < 0 Then Return False
        ' The check uses Long arithmetic, so large sizes cannot overflow Integer. Example: 128x64
        ' has a stride of ((128+31)\32)*4 = 16, so the file needs at least 62 + 64*16 = 1086
        ' bytes.
        Return CLng(data.Length) >= 62L + CLng(resY) * (((CLng(resX) + 31L) \ 32L) * 4L)
    End Function

    'ファイルデータをバッファ配列に読込み(拡張)
    Public Function readBmpFileXY(ByRef Bmpfile As String, ByRef xsize As Integer, ByRef ysize As Integer) As Boolean
        ' Converts like readBmpFile but into a two-dimensional buffer padded to whole bytes, so
        ' widths and heights that are not multiples of 8 pack cleanly, and the size is returned
        ' through xsize and ysize.
        Dim F As Byte
        Dim bmpPolar As Byte
        Dim b8byte(10000, 10000) As Byte
        Dim bmpByte As Byte
        Dim WinBmpBit As Byte
        Dim x, y As Integer
        Dim F2 As Integer
        Dim LOOP_Y As Integer
        Dim resX, resY As Integer

        Dim Address As Integer
        Dim DataType As Integer

        On Error GoTo ReadError
        bmpPolar = 0
        Dim UseReverseBmp As Byte = 1

        DataType = 0

        Bmpfile = LCase(Bmpfile)
        ' A name without a trailing ".bmp" returns False with no message.
        If (Strings.Right(Bmpfile, 4) = ".bmp") Then

            Dim imgfile As New System.IO.FileStream(Bmpfile, IO.FileMode.Open, IO.FileAccess.Read)
            Dim FileLen As Integer = imgfile.Length                '読み込むファイルの長さパラメータ設定
            Dim data As Byte() = New Byte(FileLen - 1) {} 'バイトデータ作成

            imgfile.Read(data, 0, imgfile.Length)  '読み込み
            imgfile.Close()

            resX = data(19) * 256 + data(X_DOT_OFFSET)      'X(横)ドット数
            resY = data(23) * 256 + data(Y_DOT_OFFSET)      'Y(縦)ドット数

            DataType = data(29) * 256 + data(28) 'DataTypeは１以外選択不可

            If DataType <> 1 Then
                GoTo ReadError
            End If

            ' Confirms the pixel rows exist before any of them are indexed, so a truncated file
            ' returns False; header bytes up to 29 are read before this, and a file shorter than
            ' that reaches ReadError.
            If Not bmpDataFits(data, resX, resY) Then
                GoTo ReadError
            End If

            ' The size is reported only after the type and length checks pass.
            xsize = resX
            ysize = resY

            ' bmph is cleared only once the file passes its checks, so an earlier failure leaves
            ' the previous contents in place.
            Array.Clear(bmph, 0, bmph.Length)

            ' b8byte is indexed (column, row) with both bounds rounded up to a multiple of 8, e.g.
            ' 100x60 gives bounds 103 and 63. ReDim without Preserve zeroes it, so padding pixels
            ' pack as 0.
            ReDim b8byte((((resX - 1) \ 8) + 1) * 8 - 1, (((resY - 1) \ 8) + 1) * 8 - 1)

            If (resX <> 0) And (resY <> 0) Then
                For y = 0 To resY - 1
                    ' Each row has ceil(resX/8) source bytes, e.g. 13 for resX 100; the spare bits
                    ' of the last byte fall into padded columns 100 to 103.
                    For x = 0 To (((resX - 1) \ 8) + 1) - 1
                        bmpByte = data((resY - 1 - y) * Int((resX + 31) / 32) * 4 + Int(x / 4) * 4 + (x Mod 4) + PAT_OFFSET)
                        '資料によればbmpは下から上に書く、また横方向は4バイトのワードになっている問題がある
                        F = &H80
                        For F2 = 0 To 7
                            If (bmpByte And F) = 0 Then
                                b8byte(x * 8 + F2, y) = 0
                            Else
                                b8byte(x * 8 + F2, y) = 1
                            End If
                            F = F / 2
                        Next
                    Next x
                Next y

                Address = 0

                ' Packs column by column as in readBmpFile; LOOP_Y+F2 can reach the zeroed padding
                ' rows when resY is not a multiple of 8.
                For x = 0 To (resX - 1)
                    For LOOP_Y = 0 To (resY - 1) Step 8
                        F = &H80
                        WinBmpBit = 0
                        If bmpPolar = 0 Then
                            For F2 = 0 To 7
                                ' Each cell is 0 or 1, so adding it times F sets exactly that bit
                                ' and the sum never exceeds 255.
                                WinBmpBit += b8byte(x, LOOP_Y + F2) * F
                                F = F / 2
                            Next
                        Else
                            For F2 = 7 To 0 Step -1
                                WinBmpBit += b8byte(x, LOOP_Y + F2) * F
                                F = F / 2
                            Next
                        End If

                        If UseReverseBmp = 0 Then
                            WinBmpBit = (WinBmpBit Xor &HFF)
                        End If
                        ' The byte count is xsize * ((ysize-1)\8 + 1), e.g. 100x60 gives 100*8 =
                        ' 800, the same count printBmpFileFrombufP and printBmpFileFrombufXY copy.
                        bmph(Address) = WinBmpBit Mod 256
                        Address = Address + 1
                    Next
                Next
            Else
                ' A zero width or height shows a message and leaves bmph cleared.
                MsgBox("File size 0 error!")
            End If
        Else
            readBmpFileXY = False
            Exit Function
        End If
        readBmpFileXY = True
        Exit Function

ReadError:
        readBmpFileXY = False
    End Function


    '二次元配列から縦横 8dot 毎にビットマップデータを作成
    'ファイルデータをバッファ配列に読込み(拡張)
    Public Function readBmpFileXYfit(ByRef Bmpfile As String, ByRef xsize As Integer, ByRef ysize As Integer) As Boolean
        ' Like readBmpFileXY, but the packed result always has the module's size, moduleDotX by
        ' moduleDotY: the image is anchored top-left and cropped or zero-filled at the right and
        ' bottom.
        Dim F As Byte
        Dim bmpPolar As Byte
        Dim b8byte(10000, 10000) As Byte
        Dim b512byte(512, 512) As Byte
        Dim bmpByte As Byte
        Dim WinBmpBit As Byte
        Dim DataType As Integer
        Dim i, j As Integer
        Dim x, y As Integer
        Dim F2 As Integer
        Dim LOOP_Y As Integer
        Dim Address As Integer
        Dim resX, resY As Integer

        On Error GoTo ReadError
        bmpPolar = 0
        Dim UseReverseBmp As Byte = 1

        DataType = 0

        Bmpfile = Strings.LCase(Bmpfile)
        If Strings.Right(Bmpfile, 4) = ".bmp" Then

            Dim imgfile As New System.IO.FileStream(Bmpfile, IO.FileMode.Open, IO.FileAccess.Read)
            Dim FileLen As Integer = imgfile.Length                '読み込むファイルの長さパラメータ設定
            Dim data As Byte() = New Byte(FileLen - 1) {} 'バイトデータ作成

            imgfile.Read(data, 0, imgfile.Length)  '読み込み
            imgfile.Close()

            resX = data(19) * 256 + data(X_DOT_OFFSET)      'X(横)ドット数
            resY = data(23) * 256 + data(Y_DOT_OFFSET)      'Y(縦)ドット数

            DataType = data(29) * 256 + data(28) 'DataTypeは１以外選択不可

            ' Failures here leave through Exit Function with False and no message, the same result
            ' as going to ReadError.
            If DataType <> 1 Then
                readBmpFileXYfit = False
                Exit Function
            End If

            If Not bmpDataFits(data, resX, resY) Then
                readBmpFileXYfit = False
                Exit Function
            End If

            ' xsize and ysize report the file's own size, not the module size the output is fitted
            ' to.
            xsize = resX
            ysize = resY

            '配列を初期化
            Array.Clear(bmph, 0, bmph.Length)

            If (resX <> 0) And (resY <> 0) Then
                ' Only the width is padded to a multiple of 8 here; the height is exactly resY
                ' rows.
                ReDim b8byte((((resX - 1) \ 8) + 1) * 8 - 1, (resY - 1))
                For y = 0 To resY - 1
                    For x = 0 To (((resX - 1) \ 8) + 1) - 1
                        bmpByte = data((resY - 1 - y) * Int((resX + 31) / 32) * 4 + Int(x / 4) * 4 + (x Mod 4) + PAT_OFFSET)
                        F = &H80
                        For F2 = 0 To 7
                            If (bmpByte And F) = 0 Then
                                b8byte(x * 8 + F2, y) = 0
                            Else
                                b8byte(x * 8 + F2, y) = 1
                            End If
                            F = F / 2
                        Next
                    Next x
                Next y

                'size check
                ReDim Preserve b8byte((((resX - 1) \ 8) + 1) * 8 - 1, moduleDotY - 1)
                ' The ReDim Preserve above changes only the row dimension, the only one Preserve
                ' may resize: rows past resY become 0 and rows past moduleDotY are dropped.
                ' b512byte is then re-created zeroed at module size.
                ReDim b512byte(moduleDotX - 1, moduleDotY - 1)

                ' Copies min(resX, moduleDotX) columns, e.g. resX 100 with moduleDotX 128 leaves
                ' columns 100 to 127 at 0, while a wider file keeps only its left moduleDotX
                ' columns.
                If resX <= moduleDotX Then
                    For i = 0 To resX - 1
                        For j = 0 To moduleDotY - 1
                            b512byte(i, j) = b8byte(i, j)
                        Next
                    Next
                Else
                    For i = 0 To moduleDotX - 1
                        For j = 0 To moduleDotY - 1
                            b512byte(i, j) = b8byte(i, j)
                        Next
                    Next
                End If

                ' From here packing uses the module size, so bmph gets moduleDotX * (moduleDotY/8)
                ' bytes whatever the file's size.
                resX = moduleDotX
                resY = moduleDotY

                Address = 0

                For x = 0 To (resX - 1)        'X方向
                    ' LOOP_Y+F2 stays inside b512byte only when moduleDotY is a multiple of 8.
                    For LOOP_Y = 0 To (resY - 1) Step 8  'Y方向
                        F = &H80
                        WinBmpBit = 0
                        If bmpPolar = 0 Then
                            For F2 = 0 To 7
                                WinBmpBit += b512byte(x, LOOP_Y + F2) * F
                                F = F / 2
                            Next
                        Else
                            For F2 = 7 To 0 Step -1
                                WinBmpBit += b512byte(x, LOOP_Y + F2) * F
                                F = F / 2
                            Next
                        End If
                        'ポジ表示か、ネガ表示か
                        If UseReverseBmp = 0 Then
                            WinBmpBit = (WinBmpBit Xor &HFF)
                        End If
                        'ビットマップデータに格納
                        bmph(Address) = WinBmpBit Mod 256
                        Address = Address + 1
                    Next
                Next
            Else
                MsgBox("File size 0 error!")
            End If
        Else
            readBmpFileXYfit = False
            Exit Function
        End If
        readBmpFileXYfit = True
        Exit Function

ReadError:
        readBmpFileXYfit = False
    End Function

    'ファイルデータをバッファ配列に読込み(拡張)
    Public Function readBmpFileEx(ByRef Bmpfile As String, ByRef width As Integer, ByRef height As Integer) As Boolean
        ' Same conversion as readBmpFile, also returning the file's width and height; unlike
        ' readBmpFile it never clears bmph, so bytes past the written count keep earlier contents.
        Dim bmp2D() As Byte
        Dim x, y As Integer
        Dim x1, y1 As Integer
        Dim F As Integer

        Dim resX, resY As Integer
        Dim b8byte(200000) As Byte

        Dim BImageAdr As Integer
        Dim WinBmpBit As Byte
        Dim F2 As Integer
        Dim LOOP_Y As Integer

        Dim Address As Integer

        Dim bmpPolar As Byte
        Dim DataType As Integer
        ReDim bmp2D(1600000)
        On Error GoTo ReadError
        bmpPolar = 0
        Dim UseReverseBmp As Byte = 1

        DataType = 0

        Bmpfile = LCase(Bmpfile)
        ' As in readBmpFile, InStr accepts ".bmp" anywhere in the lower-cased path.
        If InStr(Bmpfile, ".bmp") <> 0 Then

            Dim imgfile As New System.IO.FileStream(Bmpfile, IO.FileMode.Open, IO.FileAccess.Read)
            Dim FileLen As Integer = imgfile.Length                '読み込むファイルの長さパラメータ設定
            Dim data As Byte() = New Byte(FileLen - 1) {} 'バイトデータ作成

            imgfile.Read(data, 0, imgfile.Length)  '読み込み
            imgfile.Close()

            resX = data(19) * 256 + data(X_DOT_OFFSET)      'X(横)ドット数
            resY = data(23) * 256 + data(Y_DOT_OFFSET)      'Y(縦)ドット数

            DataType = data(29) * 256 + data(28) 'DataTypeは１以外選択不可

            If DataType <> 1 Then
                GoTo ReadError
            End If

            x1 = resX
            y1 = resY

            ' width and height are written before the zero check, so the caller receives the
            ' file's values even when False is returned.
            width = resX
            height = resY

            If (resX <> 0) And (resY <> 0) Then
                For y = 0 To resY - 1
                    For x = 0 To (resX / 8) - 1
                        b8byte(y * (resX / 8) + x) = data((resY - 1 - y) * Int((resX + 31) / 32) * 4 + Int(x / 4) * 4 + (x Mod 4) + PAT_OFFSET)
                        '資料によればbmpは下から上に書く、また横方向は4バイトのワードになっている問題がある
                        F = &H80
                        For F2 = 0 To 7
                            If (b8byte(y * (resX / 8) + x) And F) = 0 Then
                                bmp2D(y * resX + x * 8 + F2) = 0
                            Else
                                bmp2D(y * resX + x * 8 + F2) = 1
                            End If
                            F = F \ 2
                        Next
                    Next x
                Next y

                Address = 0

                ' As in readBmpFile, these steps equal the full size, so the whole image is packed
                ' column by column in a single pass.
                For y = 0 To (resY - 1) Step y1
                    For x = 0 To (resX - 1) Step x1
                        For F2 = 0 To x1 - 1
                            For LOOP_Y = 0 To (y1 - 1) Step 8
                                BImageAdr = (y + LOOP_Y) * resX + x + F2
                                WinBmpBit = 0
                                If bmpPolar = 0 Then
                                    If bmp2D((BImageAdr)) = 0 Then
                                        WinBmpBit += 0
                                    Else
                                        WinBmpBit += 128
                                    End If
                                    If bmp2D((BImageAdr + x1)) = 0 Then
                                        WinBmpBit += 0
                                    Else
                                        WinBmpBit += 64
                                    End If
                                    If bmp2D((BImageAdr + x1 * 2)) = 0 Then
                                        WinBmpBit += 0
                                    Else
                                        WinBmpBit += 32
                                    End If
                                    If bmp2D((BImageAdr + x1 * 3)) = 0 Then
                                        WinBmpBit += 0
                                    Else
                                        WinBmpBit += 16
                                    End If
                                    If bmp2D((BImageAdr + x1 * 4)) = 0 Then
                                        WinBmpBit += 0
                                    Else
                                        WinBmpBit += 8
                                    End If
                                    If bmp2D((BImageAdr + x1 * 5)) = 0 Then
                                        WinBmpBit += 0
                                    Else
                                        WinBmpBit += 4
                                    End If
                                    If bmp2D((BImageAdr + x1 * 6)) = 0 Then
                                        WinBmpBit += 0
                                    Else
                                        WinBmpBit += 2
                                    End If
                                    If bmp2D((BImageAdr + x1 * 7)) = 0 Then
                                        WinBmpBit += 0
                                    Else
                                        WinBmpBit += 1
                                    End If
                                Else
                                    If bmp2D((BImageAdr)) = 0 Then
                                        WinBmpBit += 0
                                    Else
                                        WinBmpBit += 1
                                    End If
                                    If bmp2D((BImageAdr + x1)) = 0 Then
                                        WinBmpBit += 0
                                    Else
                                        WinBmpBit += 2
                                    End If
                                    If bmp2D((BImageAdr + x1 * 2)) = 0 Then
                                        WinBmpBit += 0
                                    Else
                                        WinBmpBit += 4
                                    End If
                                    If bmp2D((BImageAdr + x1 * 3)) = 0 Then
                                        WinBmpBit += 0
                                    Else
                                        WinBmpBit += 8
                                    End If
                                    If bmp2D((BImageAdr + x1 * 4)) = 0 Then
                                        WinBmpBit += 0
                                    Else
                                        WinBmpBit += 16
                                    End If
                                    If bmp2D((BImageAdr + x1 * 5)) = 0 Then
                                        WinBmpBit += 0
                                    Else
                                        WinBmpBit += 32
                                    End If
                                    If bmp2D((BImageAdr + x1 * 6)) = 0 Then
                                        WinBmpBit += 0
                                    Else
                                        WinBmpBit += 64
                                    End If
                                    If bmp2D((BImageAdr + x1 * 7)) = 0 Then
                                        WinBmpBit += 0
                                    Else
                                        WinBmpBit += 128
                                    End If
                                End If

                                If UseReverseBmp = 0 Then
                                    WinBmpBit = (WinBmpBit Xor &HFF)
                                End If
                                bmph(Address) = WinBmpBit Mod 256
                                Address = Address + 1
                            Next
                        Next
                    Next
                Next
            Else
                MsgBox("File size 0 error!")
                GoTo ReadError
            End If
        Else
            ' A path without ".bmp" shows a message and returns False.
            MsgBox("Not BMP File!")
            GoTo ReadError
        End If

        readBmpFileEx = True
        Exit Function

ReadError:
        readBmpFileEx = False
    End Function


    Public Sub addBmpFrombuf(ByRef h() As Byte)
        ' Appends all UBound(h)+1 bytes at bmpFrombufP and leaves the pointer just past them;
        ' writing beyond bmpFrombuf's end raises an index error to the caller.
        Dim I As Integer
        For I = 0 To UBound(h)
            bmpFrombuf(bmpFrombufP) = h(I)
            bmpFrombufP = bmpFrombufP + 1
        Next I
    End Sub

    Public Sub getBmpFrombuf(ByRef h() As Byte, ByRef startP As Integer)
        ' Fills the caller's pre-sized array from bmpFrombuf starting at startP; bmpFrombufP is
        ' not changed.
        Dim I As Integer
        For I = 0 To UBound(h)
            h(I) = bmpFrombuf(startP + I)
        Next I
    End Sub

    Public Sub getBmph(ByRef h() As Byte)
        ' Copies the first UBound(h)+1 bytes of bmph, so the caller sizes h to the count the
        ' reader produced.
        Dim I As Integer
        For I = 0 To UBound(h)
            h(I) = bmph(I)
        Next I
    End Sub

    Public Sub clearBmph()
        ' Zeroes bmph, the same effect as the Array.Clear the readers use.
        Dim I As Integer
        For I = 0 To UBound(bmph)
            bmph(I) = 0
        Next I
    End Sub

    Public Function printBmpFile(ByRef FileName As String) As Boolean
        ' readBmpFile packs at the file's own size while printBmp is given the module size; any
        ' read failure shows the module-size message and returns False.
        If Not readBmpFile(FileName) Then
            MsgBox("(" & CStr(moduleDotX) & "," & CStr(moduleDotY) & ")dot monochrome File only!")
            printBmpFile = False
            Exit Function
        Else

            '指定座標にビットマップファイルを表示
            printBmp(moduleDotX, moduleDotY, bmph)

            '描画終了
            printBmpFile = True
        End If
    End Function


    Public Sub printBmpFrombuf(ByRef dataLength As Integer, ByRef BmpData() As Byte)
        ' Appends the first dataLength bytes at the current pointer and leaves bmpFrombufP just
        ' past them, so successive calls lay data end to end.
        Dim i As Integer
        For i = 0 To dataLength - 1
            bmpFrombuf(bmpFrombufP) = BmpData(i)
            bmpFrombufP = bmpFrombufP + 1
        Next i
    End Sub

    Public Sub printBmpFrombufP(ByRef startP As Integer, ByRef dataLength As Integer, ByRef BmpData() As Byte)
        Dim i As Integer
        ' The pointer is set to startP first; afterwards it equals startP + dataLength, so a
        ' following printBmpFrombuf continues right after this block.
        bmpFrombufP = startP
        For i = 0 To dataLength - 1
            bmpFrombuf(bmpFrombufP) = BmpData(i)
            bmpFrombufP = bmpFrombufP + 1
        Next i
    End Sub

    Public Function printBmpFileFrombuf(ByRef FileName As String)
        ' With no As clause this returns an Object holding a Boolean.
        If Not readBmpFile(FileName) Then
            MsgBox("(" & CStr(moduleDotX) & "," & CStr(moduleDotY) & ")dot monochrome File only!")
            printBmpFileFrombuf = False
            Exit Function
        Else
            ' Copies the module's worth of packed bytes, e.g. moduleDotX 128 and moduleDotY 64
            ' give 128*8 = 1024, which matches readBmpFile's output only when the file has the
            ' module's size.
            printBmpFrombuf(moduleDotX * (moduleDotY \ 8), bmph)
            printBmpFileFrombuf = True
        End If
    End Function


    Public Function printBmpFileFrombufP(ByRef startP As Integer, ByRef FileName As String, ByRef xsize As Integer, ByRef ysize As Integer)
        ' On success the data lands at startP, e.g. a 100x60 file copies 100*8 = 800 bytes and
        ' leaves bmpFrombufP at startP + 800.
        If Not readBmpFileXY(FileName, xsize, ysize) Then
            MsgBox("File read error!" & vbCrLf & " not monochrome File?")
            printBmpFileFrombufP = False
        Else
            printBmpFrombufP(startP, xsize * ((ysize - 1) \ 8 + 1), bmph)
            printBmpFileFrombufP = True
        End If
    End Function


    Public Function printBmpFileFrombufXY(ByRef FileName As String, ByRef xsize As Integer, ByRef ysize As Integer)
        ' Unlike printBmpFileFrombufP, this appends at the current bmpFrombufP instead of a given
        ' start.
        If Not readBmpFileXY(FileName, xsize, ysize) Then
            MsgBox("monochrome File only!")
            printBmpFileFrombufXY = False
            Exit Function
        Else
            ' The count matches readBmpFileXY's output, as in printBmpFileFrombufP.
            printBmpFrombuf(xsize * ((ysize - 1) \ 8 + 1), bmph)

            '描画終了
            printBmpFileFrombufXY = True
        End If
    End Function

    Public Function printBmpFileFrombufXYfit(ByRef FileName As String, ByRef xsize As Integer, ByRef ysize As Integer)
        ' xsize and ysize return the file's own size, which can differ from the module-sized byte
        ' count appended below.
        If Not readBmpFileXYfit(FileName, xsize, ysize) Then
            MsgBox("monochrome File only!")
            printBmpFileFrombufXYfit = False
            Exit Function
        Else
            ' bmph holds moduleDotX * (moduleDotY \ 8) packed bytes, whatever the file's size.
            printBmpFrombuf(moduleDotX * (moduleDotY \ 8), bmph)
            printBmpFileFrombufXYfit = True
        End If
    End Function
End Class
