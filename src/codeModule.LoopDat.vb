' Turns panel script rows and fixed settings into short byte commands and hands each one to
' GU.ifOut or to other GU calls. Most routines walk module indexes 0 to icfPanel.danNum - 1, skip
' any index whose icfPanel.linef entry is True, and set GU.moduleAdd before each call, so the
' address must be in place before every output. pafDecode takes one split script row: the command
' name is in cell(0), a target in cell(1), three levels in cells 2 to 4 and a millisecond wait in
' cell 5. loopDatMake builds a fixed 20-byte block and returns it without sending anything.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Module codeModule
    Function loopDatMake() As Byte()
        Dim output() As Byte
        ' The oversized buffer is filled up to index total and then trimmed by the ReDim Preserve
        ' below. Bytes go in at indexes 0 to 19, so the result is 20 bytes long.
        ReDim output(10000000)
        Dim total As Long
        Dim data As Byte
        Dim waitValue As Integer
        total = 0

        data = 0
        output(total) = data
        total = total + 1
        data = &HD
        output(total) = data
        total = total + 1
        output(total) = &H2
        total = total + 1
        output(total) = &HFF
        total = total + 1
        output(total) = &H8
        total = total + 1
        output(total) = &H0
        total = total + 1
        output(total) = &H0
        total = total + 1
        output(total) = &H0
        total = total + 1
        output(total) = &H1F
        total = total + 1
        output(total) = &H5E
        total = total + 1
        output(total) = &H81
        total = total + 1
        output(total) = &H0
        total = total + 1
        output(total) = &H0
        total = total + 1

        output(total) = &H3
        total = total + 1
        output(total) = &H36
        total = total + 1

        ' The wait is stored high byte first. For 100 that gives 0 and 100; a value of 300 would
        ' give 1 and 44.
        waitValue = 100

        data = 1
        output(total) = data
        total = total + 1

        data = (waitValue \ 256)
        output(total) = data
        total = total + 1
        data = (waitValue Mod 256)
        output(total) = data
        total = total + 1

        data = &H4
        output(total) = data
        total = total + 1

        ' total is not advanced after this last byte, so ReDim Preserve output(total) keeps it as
        ' the final element.
        data = &HF
        output(total) = data

        ReDim Preserve output(total)
        loopDatMake = output
    End Function

    Sub copyBmpOut(ByVal page As Integer)
        Dim cou As Integer
        For cou = 0 To icfPanel.danNum - 1
            If icfPanel.linef(cou) = False Then
                GU.moduleAdd = cou
                GU.cursorSet(GU.moduleDotX, 0)
                ' The source offset is &H10000 plus four times moduleDotX per page. For example,
                ' moduleDotX 128 and page 2 give 65536 + 1024 = 66560. CLng keeps the product in
                ' Long, but CInt throws if the sum goes past the Integer range.
                GU.displayBmpFrom(1, CInt(&H10000 + GU.moduleDotX * 4 * CLng(page)), GU.moduleDotX, &H20)
            End If
        Next
    End Sub

    Sub copyBmpOut2()
        Dim cou As Integer
        For cou = 0 To icfPanel.danNum - 1
            If icfPanel.linef(cou) = False Then
                GU.moduleAdd = cou
                ' Passes four times moduleDotX to GU.scroll for each module that is not flagged in
                ' linef.
                GU.scroll(GU.moduleDotX * 4, 1, 1)
            End If
        Next
    End Sub
    Sub bright0()
        Dim cou As Integer
        For cou = 0 To icfPanel.danNum - 1
            If icfPanel.linef(cou) = False Then
                GU.moduleAdd = cou
                GU.bright(&H10)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Always returns True, and an unknown command falls through Case Else with no output. Levels
    ''' in cells 2 to 4 are multiplied by 16 and stored as bytes, so they must be 0 to 15; for
    ''' example, 15 becomes 240, and 16 would overflow the byte and throw.
    ''' </summary>
    Function pafDecode(ByVal cell() As String) As Boolean
        Dim data() As Byte
        Dim cou As Integer
        Dim suffixD As Integer
        Dim command As String = cell(0)
        Dim waitUnits As Integer
        Dim block As Integer
        Dim colRow() As String

        ' A trailing "D" is stripped from the command and lowers the mode byte by one, so "PageD"
        ' sends &H80 instead of &H81 and "PosD" sends &H90 instead of &H91.
        If Right(command, 1) = "D" Then
            suffixD = 1
            command = Left(command, Len(command) - 1)
        Else
            suffixD = 0
        End If


        Select Case command
            Case "Page"
                For cou = 0 To icfPanel.danNum - 1
                    If icfPanel.linef(cou) = False Then
                        GU.moduleAdd = cou
                        ReDim data(5)
                        data(0) = &H1F
                        data(1) = &H4C
                        data(2) = CByte(&H81 - suffixD)
                        ' The levels go out in reverse cell order, cell(4) first and cell(2) last,
                        ' the same order PageColor uses for blue, green, red.
                        data(3) = Val(cell(4)) * &H10&
                        data(4) = Val(cell(3)) * &H10&
                        data(5) = Val(cell(2)) * &H10&
                        GU.ifOut(data)
                    End If
                Next
            Case "Row"
                ' GU.moduleAdd keeps this value even when the check below fails. AndAlso stops
                ' evaluation before linef is indexed with an out-of-range row.
                GU.moduleAdd = Val(cell(1))
                If GU.moduleAdd >= 0 AndAlso GU.moduleAdd <= icfPanel.danNum - 1 AndAlso icfPanel.linef(GU.moduleAdd) = False Then
                    ReDim data(5)
                    data(0) = &H1F
                    data(1) = &H4C
                    data(2) = CByte(&H81 - suffixD)
                    data(3) = Val(cell(4)) * &H10&
                    data(4) = Val(cell(3)) * &H10&
                    data(5) = Val(cell(2)) * &H10&
                    GU.ifOut(data)
                End If
            Case "Column"
                For cou = 0 To icfPanel.danNum - 1
                    If icfPanel.linef(cou) = False Then
                        GU.moduleAdd = cou
                        ' Holds a single group: the column taken from cell(1), followed by the
                        ' three level bytes.
                        ReDim data(7)
                        data(0) = &H1F
                        data(1) = &H4C
                        data(2) = CByte(&H91 - suffixD)
                        data(3) = 1
                        data(4) = Val(cell(1))  ' printCol
                        data(5) = Val(cell(4)) * &H10&
                        data(6) = Val(cell(3)) * &H10&
                        data(7) = Val(cell(2)) * &H10&
                        GU.ifOut(data)
                    End If
                Next
            Case "Pos"
                ' cell(1) holds "col,row", e.g. "12,3". Without a comma colRow(1) does not exist
                ' and the indexing throws.
                colRow = Split(cell(1), ",")

                ' The row part selects the module. An empty or non-numeric part gives Val 0, which
                ' addresses module 0.
                GU.moduleAdd = Val(colRow(1))
                If GU.moduleAdd >= 0 AndAlso GU.moduleAdd <= icfPanel.danNum - 1 AndAlso icfPanel.linef(GU.moduleAdd) = False Then


                    ReDim data(7)
                    data(0) = &H1F
                    data(1) = &H4C
                    data(2) = CByte(&H91 - suffixD)
                    data(3) = 1
                    data(4) = Val(colRow(0))  ' printCol
                    data(5) = Val(cell(4)) * &H10&
                    data(6) = Val(cell(3)) * &H10&
                    data(7) = Val(cell(2)) * &H10&
                    GU.ifOut(data)
                End If
            Case "BColumn"
                For cou = 0 To icfPanel.danNum - 1
                    If icfPanel.linef(cou) = False Then
                        GU.moduleAdd = cou
                        ' Holds five 4-byte groups, one for each of five adjacent columns starting
                        ' at cell(1) * 5. For example, cell(1) = 2 covers columns 10 to 14. Column
                        ' bytes overflow once cell(1) goes above 50.
                        ReDim data(23)
                        data(0) = &H1F
                        data(1) = &H4C
                        data(2) = CByte(&H91 - suffixD)
                        data(3) = 5
                        data(4) = Val(cell(1)) * 5  ' printCol
                        data(5) = Val(cell(4)) * &H10
                        data(6) = Val(cell(3)) * &H10
                        data(7) = Val(cell(2)) * &H10
                        data(8) = Val(cell(1)) * 5 + 1  ' printCol
                        data(9) = Val(cell(4)) * &H10
                        data(10) = Val(cell(3)) * &H10
                        data(11) = Val(cell(2)) * &H10
                        data(12) = Val(cell(1)) * 5 + 2  ' printCol
                        data(13) = Val(cell(4)) * &H10
                        data(14) = Val(cell(3)) * &H10
                        data(15) = Val(cell(2)) * &H10
                        data(16) = Val(cell(1)) * 5 + 3  ' printCol
                        data(17) = Val(cell(4)) * &H10
                        data(18) = Val(cell(3)) * &H10
                        data(19) = Val(cell(2)) * &H10
                        data(20) = Val(cell(1)) * 5 + 4  ' printCol
                        data(21) = Val(cell(4)) * &H10
                        data(22) = Val(cell(3)) * &H10
                        data(23) = Val(cell(2)) * &H10
                        GU.ifOut(data)
                    End If
                Next
            Case "BPos"
                ' Works like BColumn, but addresses a single module; like Pos, it needs a comma in
                ' cell(1).
                colRow = Split(cell(1), ",")

                GU.moduleAdd = Val(colRow(1))
                If GU.moduleAdd >= 0 AndAlso GU.moduleAdd <= icfPanel.danNum - 1 AndAlso icfPanel.linef(GU.moduleAdd) = False Then


                    ReDim data(23)
                    data(0) = &H1F
                    data(1) = &H4C
                    data(2) = CByte(&H91 - suffixD)
                    data(3) = 5
                    data(4) = Val(colRow(0)) * 5  ' printCol
                    data(5) = Val(cell(4)) * &H10
                    data(6) = Val(cell(3)) * &H10
                    data(7) = Val(cell(2)) * &H10
                    data(8) = Val(colRow(0)) * 5 + 1  ' printCol
                    data(9) = Val(cell(4)) * &H10
                    data(10) = Val(cell(3)) * &H10
                    data(11) = Val(cell(2)) * &H10
                    data(12) = Val(colRow(0)) * 5 + 2  ' printCol
                    data(13) = Val(cell(4)) * &H10
                    data(14) = Val(cell(3)) * &H10
                    data(15) = Val(cell(2)) * &H10
                    data(16) = Val(colRow(0)) * 5 + 3  ' printCol
                    data(17) = Val(cell(4)) * &H10
                    data(18) = Val(cell(3)) * &H10
                    data(19) = Val(cell(2)) * &H10
                    data(20) = Val(colRow(0)) * 5 + 4  ' printCol
                    data(21) = Val(cell(4)) * &H10
                    data(22) = Val(cell(3)) * &H10
                    data(23) = Val(cell(2)) * &H10
                    GU.ifOut(data)
                End If

            Case "PageBright"
                For cou = 0 To icfPanel.danNum - 1
                    If icfPanel.linef(cou) = False Then
                        GU.moduleAdd = cou
                        ReDim data(2)
                        data(0) = &H1F
                        data(1) = &H58
                        ' The byte is 16 plus the level in cell(2), so a level of 0 gives &H10.
                        ' Any level above 239 overflows the byte and throws.
                        data(2) = 16 + Val(cell(2))
                        GU.ifOut(data)
                    End If
                Next
            Case "RowBright"
                ' Uses the same range and linef check as Row, with the same short-circuit
                ' protection.
                GU.moduleAdd = Val(cell(1))
                If GU.moduleAdd >= 0 AndAlso GU.moduleAdd <= icfPanel.danNum - 1 AndAlso icfPanel.linef(GU.moduleAdd) = False Then
                    ReDim data(2)
                    data(0) = &H1F
                    data(1) = &H58
                    data(2) = 16 + Val(cell(2))

                    GU.ifOut(data)
                End If
            Case "MWait"  '1単位14mSのウエイト
                waitUnits = Val(cell(5))
                If waitUnits <> 0 Then
                    ' Milliseconds are integer-divided into 14 ms units, and full 255-unit blocks
                    ' are sent first, then the remainder. For example, 5000 ms gives 357 units,
                    ' which is one block of 255 and then 102. Exactly 510 units sends two blocks
                    ' followed by a 0, and any wait under 14 ms still sends one 0.
                    waitUnits = waitUnits \ 14
                    For cou = 0 To icfPanel.danNum - 1
                        ' Unlike the other cases, moduleAdd is set before the linef test, so it
                        ' ends at the last index even when that line is flagged.
                        GU.moduleAdd = cou
                        If icfPanel.linef(GU.moduleAdd) = False Then

                            For block = 1 To waitUnits \ 255
                                ReDim data(4)
                                data(0) = &H1F
                                data(1) = &H28
                                data(2) = &H61
                                data(3) = &H2
                                data(4) = 255
                                GU.ifOut(data)
                            Next
                            ReDim data(4)
                            data(0) = &H1F
                            data(1) = &H28
                            data(2) = &H61
                            data(3) = &H2
                            data(4) = waitUnits Mod 255
                            GU.ifOut(data)
                        End If


                    Next
                End If
            Case Else
        End Select
        pafDecode = True
    End Function

    Sub Stopped()
        Dim data() As Byte
        ' Lets pending window messages run before the shutdown sequence starts.
        Application.DoEvents()

        'NTTカードモードし
        GU.moduleAdd = "&HFF"
        ' This single 0 byte goes out while moduleAdd holds "&HFF", before any of the per-module
        ' calls below.
        ReDim data(0)
        data(0) = 0
        GU.ifOut(data)

        GU.cursorSet(0, 0)
        GU.clear()
        'ブライト設定
        GU.bright(&H18)
        '黒
        PageColor(0, 0, 0)
        ' After the black page color is sent, the wait runs before moduleAdd is switched to "&H00"
        ' and dummyRead is called.
        Call GU.wait(1)


        'NTTコマンド禁止
        GU.moduleAdd = "&H00"
        GU.dummyRead()
    End Sub

    ''' <summary>
    ''' Each component is rounded down to a multiple of 16; for example, 200 becomes 192. Inputs
    ''' must be 0 to 255, since 256 yields 256, which overflows the byte and throws. Calling this
    ''' from Stopped with 0, 0, 0 sends &amp;H1F &amp;H4C &amp;H80 followed by three zero bytes.
    ''' </summary>
    Sub PageColor(ByVal red As Integer, ByVal green As Integer, ByVal blue As Integer)
        Dim data() As Byte
        ReDim data(5)
        data(0) = &H1F
        data(1) = &H4C
        data(2) = &H80
        data(3) = (blue \ 16) * &H10&
        data(4) = (green \ 16) * &H10&
        data(5) = (red \ 16) * &H10&
        GU.ifOut(data)
    End Sub

End Module
