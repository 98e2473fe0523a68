' Builds target machine code as text in mcode and then rewrites that text with peephole passes. In
' mcode each byte is two hex digits and a space, as code_print writes them. The code_ routines
' fill a byte array with an opcode pair, operand letters from toAZ, an operator byte and, for
' constants, a little-endian 16-bit value, then pass it to code_. The jump and call routines then
' append toLabel text after those bytes. The optimize routines search mcode for fixed byte
' sequences and splice in shorter ones, then move the caller's codegena and codegenk character
' positions and the ListLabelA byte addresses that lie past the edit, comparing a character
' position ix with byte addresses through ix \ 3.
Option Explicit On
Partial Friend Class GU3000N

    'ラベル情報 
    '処理モジュール (1)CJMP終端にLAxxxxのラベルをつける場合　(2)END,DEFの手前
    'CALL命令ではラベルは現れないので,ジャンプ先ラベルはすべてLAxxxxになる
    'マシンコードの生成
    'ジャンプ命令
    Private Sub code_cjmpl(ByRef hensuu As String, ByRef suuti As Short, ByRef mode As String, ByRef label As String)
        ' Conditional jump comparing a variable with a constant: 43 23, the variable byte, an
        ' operator byte, the constant's low then high byte, then the label text. The two-character
        ' operators get one-byte codes: <> as 21, <= as 28, >= as 29. A mode outside these six
        ' leaves data(3) at zero.
        Dim i As Short
        Dim data(6) As Byte
        data(0) = &H43
        data(1) = &H23
        data(2) = Asc(toAZ(hensuu))
        Select Case mode
            Case "=", "<", ">"
                data(3) = Asc(mode)
            Case "<>"
                data(3) = &H21
            Case "<="
                data(3) = &H28
            Case ">="
                data(3) = &H29
        End Select
        ' Adding 65536 turns a negative Short into its 16-bit two's complement. For example, -1
        ' gives 65535, so FF FF, and 300 gives 65836, so 2C then 01.
        data(4) = (65536 + suuti) Mod &H100
        data(5) = (65536 + suuti) \ &H100 Mod &H100
        ' i is the byte count passed to code_, six here although the array has seven elements.
        i = 6
        Call code_(data, i)
        ' The target stays symbolic: toLabel text follows the opcode bytes in mcode, not an
        ' address.
        mcode = mcode & toLabel(label) & " "
    End Sub
    Private Sub code_cjmphl(ByRef hensuu1 As String, ByRef hensuu2 As String, ByRef mode As String, ByRef label As String)
        ' Like code_cjmpl with a second variable in place of the constant, so opcode 43 52 and
        ' five bytes. The codes from the characters ! ( ) equal the 21, 28 and 29 used above.
        Dim i As Short
        Dim data(5) As Byte
        data(0) = &H43
        data(1) = &H52
        data(2) = Asc(toAZ(hensuu1))
        Select Case mode
            Case "=", "<", ">"
                data(3) = Asc(mode)
            Case "<>"
                data(3) = AscW("!")
            Case "<="
                data(3) = AscW("(")
            Case ">="
                data(3) = AscW(")")
        End Select
        data(4) = Asc(toAZ(hensuu2))
        i = 5
        Call code_(data, i)
        mcode = mcode & toLabel(label) & " "
    End Sub
    Private Sub code_jmpl(ByRef label As String)
        ' Unconditional jump 4A 50 followed by label text. code_calll differs only in the second
        ' byte, 53.
        Dim i As Short
        Dim data(2) As Byte
        data(0) = &H4A
        data(1) = &H50
        i = 2
        Call code_(data, i)
        mcode = mcode & toLabel(label) & " "
    End Sub
    Private Sub code_calll(ByRef label As String)
        Dim i As Short
        Dim data(2) As Byte
        data(0) = &H4A
        data(1) = &H53
        i = 2
        Call code_(data, i)
        mcode = mcode & toLabel(label) & " "
    End Sub
    '演算命令
    Private Sub code_enzan(ByRef hensuu As String, ByRef suuti As Short, ByRef mode As String)
        ' Applies a constant to a variable: 4C 23, variable, operator, then the 16-bit
        ' little-endian constant. Mod, Or, And and Xor map to % | & ^, the same table as
        ' enzansiFromVB.
        Dim i As Short
        Dim data(6) As Byte
        data(0) = &H4C
        data(1) = &H23
        data(2) = Asc(toAZ(hensuu))
        '+-/*と等号は直接一致
        Select Case mode
            Case "=", "+", "-", "*", "/"
                data(3) = Asc(mode)
            Case "Mod"
                data(3) = &H25
            Case "Or"
                data(3) = &H7C
            Case "And"
                data(3) = &H26
            Case "Xor"
                data(3) = &H5E
        End Select
        data(4) = (65536 + suuti) Mod &H100
        data(5) = (65536 + suuti) \ &H100 Mod &H100
        i = 6
        Call code_(data, i)
    End Sub
    '変数間演算
    Private Sub code_enzanh(ByRef hensuu1 As String, ByRef hensuu2 As String, ByRef mode As String)  ' bita2data
        ' Variable-to-variable form: opcode 4C 52 and five bytes.
        Dim i As Short
        Dim data(6) As Byte
        data(0) = &H4C
        data(1) = &H52
        data(2) = Asc(toAZ(hensuu1))
        '+-/*と等号は直接一致
        Select Case mode
            Case "=", "+", "-", "*", "/"
                data(3) = Asc(mode)
            Case "Mod"
                data(3) = &H25
            Case "Or"
                data(3) = &H7C
            Case "And"
                data(3) = &H26
            Case "Xor"
                data(3) = &H5E
        End Select
        data(4) = Asc(toAZ(hensuu2))
        i = 5
        ' When both operand bytes are the same letter A to Z and the mode is "=", the assignment
        ' changes nothing, so no code is emitted.
        If mode = "=" And data(2) = data(4) And (AscW("A") <= data(2) And data(2) <= AscW("Z")) Then
            Exit Sub
        End If
        Call code_(data, i)
    End Sub
    Private Sub code_enzanhs(ByRef hensuu1 As String, ByRef hensuu2 As String, ByRef mode As String)  'data2bita
        Dim i As Short
        Dim data(6) As Byte
        data(0) = &H4C
        data(1) = &H52
        data(2) = Asc(toAZ(hensuu1))
        '+-/*と等号は直接一致
        Select Case mode
            Case "=", "+", "-", "*", "/"
                data(3) = Asc(mode)
            Case "Mod"
                data(3) = &H25
            Case "Or"
                data(3) = &H7C
            Case "And"
                data(3) = &H26
            Case "Xor"
                data(3) = &H5E
        End Select
        ' The second operand is written as the lowercase letter, unlike the uppercase byte in
        ' code_enzanh. No self-assignment skip is made here.
        data(4) = Asc(LCase(toAZ(hensuu2)))
        i = 5
        Call code_(data, i)
    End Sub

    Private Sub code_print(ByRef data() As Byte, ByRef datasuu As Short)
        ' Writes straight into mcode instead of through code_: 50 23, the count's low then high
        ' byte, then each data byte. For example, datasuu 300 gives 2C 01. Only the first datasuu
        ' entries of data are read.
        Dim ix As Integer
        mcode = mcode & "50 23 "
        mcode = mcode & Right("00" & UCase(Hex(datasuu Mod &H100)), 2) & " "
        mcode = mcode & Right("00" & UCase(Hex(datasuu \ &H100)), 2) & " "
        For ix = 0 To datasuu - 1
            mcode = mcode & Right("00" & UCase(Hex(data(ix))), 2) & " "
        Next
    End Sub
    Private Sub code_printh(ByRef data() As Byte, ByRef datasuu As Short)
        ' Same layout as code_print, with opcode 50 52.
        Dim ix As Integer
        mcode = mcode & "50 52 "
        mcode = mcode & Right("00" & UCase(Hex(datasuu Mod &H100)), 2) & " "
        mcode = mcode & Right("00" & UCase(Hex(datasuu \ &H100)), 2) & " "
        For ix = 0 To datasuu - 1
            mcode = mcode & Right("00" & UCase(Hex(data(ix))), 2) & " "
        Next
    End Sub
    Private Function enzansiFromVB(ByRef vb As String) As String
        ' Maps a VB operator spelling to the one-character code used in the byte stream.
        ' enzansiToVB is its inverse, and both return Nothing for any other input.
        Select Case vb
            Case "=", "+", "-", "*", "/", "<", ">"
                enzansiFromVB = vb
            Case "Mod"
                enzansiFromVB = "%"
            Case "Or"
                enzansiFromVB = "|"
            Case "And"
                enzansiFromVB = "&"
            Case "Xor"
                enzansiFromVB = "^"
            Case "<>"
                enzansiFromVB = "!"
            Case "<="
                enzansiFromVB = "("
            Case ">="
                enzansiFromVB = ")"
        End Select
    End Function
    Private Function enzansiToVB(ByRef naibu As String) As String
        Select Case naibu
            Case "=", "+", "-", "*", "/", "<", ">"
                enzansiToVB = naibu
            Case "%"
                enzansiToVB = "Mod"
            Case "|"
                enzansiToVB = "Or"
            Case "&"
                enzansiToVB = "And"
            Case "^"
                enzansiToVB = "Xor"
            Case "!"
                enzansiToVB = "<>"
            Case "("
                enzansiToVB = "<="
            Case ")"
                enzansiToVB = ">="
        End Select
    End Function
    'If  2A 00
    '  3D 00 00 4A ??  xxxxxxx　unm_start/num_end
    '  06 00 LA codegenl(l)
    '
    'If  2A 00
    '  3D ab ?? 43 23
    '  &aabb 4A ??  xxxxxxx unm_start/num_end
    'Else
    '  04 00 4A LAcode...
    'and
    '  3D ab 00 53 fg LAcode...  CR ab 00 10 fa LAcode...
    '  04 00 4A LAcode...
    'LAcode...:
    Private Sub optimize_if(ByRef codegena As Integer, ByRef codegenk As Integer)
        ' Three separate passes over mcode. The first collapses a 28-byte run into 04 00 4A 50.
        ' The second and third negate the operator of a conditional jump (43 52 or 43 23) that is
        ' followed by 04 00 4A 50, and drop those four bytes.
        Dim ix As Integer
        Dim iy As Short
        Dim codewhat As String
        Dim part24, part12, part04, part27, part15, part21, part04x As String
        Dim l As Short
        ix = 1
        Do
            ' The search starts at ix + 1, so each loop moves past the previous match; a match is
            ' rebuilt before the next search.
            ix = InStr(ix + 1, mcode, "0A 00 4C 23 ") 'LIST 10 2B...
            If ix <= 0 Then Exit Do
            ' Offsets count characters, three per byte. The single bytes at ix+12, ix+42 and ix+60
            ' are left unchecked between the fixed pieces, and the pattern ends at ix+84, 28 bytes
            ' in all.
            part27 = Mid(mcode, ix + 15, 27)
            part15 = Mid(mcode, ix + 45, 15)
            part21 = Mid(mcode, ix + 63, 21)
            '  05 00 LAxxxx ... 3D xx 00 53 fg LAxxxx上書きのためmcodeはover
            ' sample  0A 00 4C 23 3D 1F 00 05 00 4C 23 3D 00 00 43 23 04 00 4A 50
            If part27 = "3D 00 00 4A 50 06 00 4C 23 " And part15 = "3D 01 00 43 23 " And part21 = "3D 01 00 04 00 4A 50 " Then
                ' Replacing 28 bytes with 4 removes 72 characters, or 24 bytes. Positions and
                ' labels beyond ix are pulled back by those amounts; a label exactly at ix \ 3
                ' stays where it is.
                mcode = Left(mcode, ix - 1) & "04 00 4A 50 " & Mid(mcode, ix + 84)
                If codegena > ix - 1 Then codegena = codegena - 72
                If codegenk > ix - 1 Then codegenk = codegenk - 72
                ' ListLabelH marks a slot in use, and ListLabelA holds its byte address as hex
                ' digits, rewritten after subtracting 24.
                For l = 0 To 4095
                    If ListLabelH(l) <> "" Then
                        iy = Val("&h" & ListLabelA(l))
                        If iy > ix \ 3 Then
                            ListLabelA(l) = Right("0000" & Hex(iy - 24), 4)
                        End If
                    End If
                Next
            End If
        Loop
        '  CALL xxxx     CJMP移動...4A ??の手前のオペランドを1BYTEずつすべてチェック
        ix = 1
        Do
            ix = InStr(ix + 1, mcode, "43 52 ") '  ADD          (0)　１番目はCJMP直前の計算式
            If ix <= 0 Then Exit Do
            ' Layout at ix: 43 52, first variable at ix+6, operator at ix+9, second variable at
            ' ix+12, and the bytes 04 00 4A 50 at ix+15.
            part12 = Mid(mcode, ix + 9, 3)
            If (part12 = "3D " Or part12 = "21 " Or part12 = "3C " Or part12 = "3E " Or part12 = "28 " Or part12 = "29 ") And Mid(mcode, ix + 15, 12) = "04 00 4A 50 " Then
                part24 = Mid(mcode, ix + 6, 3)
                part04 = Mid(mcode, ix + 12, 3)
                '  02 00 43 23  07 00 05 00 4C 23  CJMP CALL ADD
                Select Case part12
                    ' Each operator becomes its logical opposite: = and <> swap, < becomes >=, >
                    ' becomes <=, <= becomes >, and >= becomes <.
                    Case "3D "
                        codewhat = "21 "
                    Case "21 "
                        codewhat = "3D "
                    Case "3C "
                        codewhat = "29 "
                    Case "3E "
                        codewhat = "28 "
                    Case "28 "
                        codewhat = "3E "
                    Case "29 "
                        codewhat = "3C "
                End Select
                ' Keeps the opcode, rewrites the three operand bytes and resumes at ix+27. This
                ' cuts the 12 characters of 04 00 4A 50, hence the shifts of 12 characters and 4
                ' bytes below.
                mcode = Left(mcode, ix + 5) & part24 & codewhat & part04 & Mid(mcode, ix + 27)
                If codegena > ix - 1 Then codegena = codegena - 12
                If codegenk > ix - 1 Then codegenk = codegenk - 12
                For l = 0 To 4095
                    If ListLabelH(l) <> "" Then
                        iy = Val("&h" & ListLabelA(l))
                        If iy > ix \ 3 Then
                            ListLabelA(l) = Right("0000" & Hex(iy - 4), 4)
                        End If
                    End If
                Next
            End If
        Loop
        '  CALL xxxx     CJMP移動...4A ??の手前のオペランドを1BYTEずつすべてチェック
        ix = 1
        Do
            ix = InStr(ix + 1, mcode, "43 23 ") '  ADD          (0)　２番目は退避後の方
            If ix <= 0 Then Exit Do
            part12 = Mid(mcode, ix + 9, 3)
            ' This is the same fold for a variable-to-constant compare. The two-byte constant
            ' pushes the target field to character offset 18.
            If (part12 = "3D " Or part12 = "21 " Or part12 = "3C " Or part12 = "3E " Or part12 = "28 " Or part12 = "29 ") And Mid(mcode, ix + 18, 12) = "04 00 4A 50 " Then
                part24 = Mid(mcode, ix + 6, 3)
                ' The constant is two bytes, so six characters are carried over instead of three.
                part04x = Mid(mcode, ix + 12, 6)
                '  02 00 43 23  07 00 05 00 4C 23  CJMP CALL ADD
                Select Case part12
                    Case "3D "
                        codewhat = "21 "
                    Case "21 "
                        codewhat = "3D "
                    Case "3C "
                        codewhat = "29 "
                    Case "3E "
                        codewhat = "28 "
                    Case "28 "
                        codewhat = "3E "
                    Case "29 "
                        codewhat = "3C "
                End Select
                ' Resumes at ix+30, again removing exactly the four bytes 04 00 4A 50.
                mcode = Left(mcode, ix + 5) & part24 & codewhat & part04x & Mid(mcode, ix + 30)
                If codegena > ix - 1 Then codegena = codegena - 12
                If codegenk > ix - 1 Then codegenk = codegenk - 12
                For l = 0 To 4095
                    If ListLabelH(l) <> "" Then
                        iy = Val("&h" & ListLabelA(l))
                        If iy > ix \ 3 Then
                            ListLabelA(l) = Right("0000" & Hex(iy - 4), 4)
                        End If
                    End If
                Next
            End If
        Loop

    End Sub
    ''' <summary>
    ''' Joins a Print of constants (50 23, a 2-byte little-endian count, the bytes) that directly
    ''' follows another into one, unless a label sits on the second, where a jump lands.
    ''' </summary>
    Private Sub optimize_print(ByRef codegena As Integer, ByRef codegenk As Integer)
        optimize_join("50 23 ", codegena, codegenk)
    End Sub
    ''' <summary>
    ''' The same join for Print of variables (50 52).
    ''' </summary>
    Private Sub optimize_print2(ByRef codegena As Integer, ByRef codegenk As Integer)
        optimize_join("50 52 ", codegena, codegenk)
    End Sub
    Private Sub optimize_join(ByVal opcode As String, ByRef codegena As Integer, ByRef codegenk As Integer)
        ' Walks mcode Print by Print for the given opcode and merges each Print into the one
        ' before it when they are adjacent.
        Dim ix As Integer
        Dim nx As Integer
        Dim n1, n2 As Integer
        Dim l As Short
        Dim onLabel As Boolean
        ix = 1
        Do
            ix = InStr(ix, mcode, opcode)
            If ix <= 0 Then Exit Do
            ' Only a match at the start of a byte token is an instruction.
            If (ix - 1) Mod 3 <> 0 Then
                ix = ix + 1
                Continue Do
            End If
            ' The count is little-endian, so the high byte at ix+9 is read first. For example, 50
            ' 23 2C 01 gives &h012C, which is 300.
            n1 = Val("&h" & Mid(mcode, ix + 9, 2) & Mid(mcode, ix + 6, 2))
            ' nx is the character position just past this Print's data.
            nx = ix + 12 + n1 * 3
            ' The next instruction must start exactly at nx with the same opcode.
            If Mid(mcode, nx, 6) = opcode Then
                n2 = Val("&h" & Mid(mcode, nx + 9, 2) & Mid(mcode, nx + 6, 2))
                onLabel = False
                For l = 0 To 4095
                    ' A label whose byte address equals the second Print's start blocks the join,
                    ' because a jump there must find that header.
                    If ListLabelH(l) <> "" AndAlso ListLabelA(l) <> "" AndAlso Val("&h" & ListLabelA(l)) = (nx - 1) \ 3 Then onLabel = True
                Next
                ' The merged count stays at most &H7FFF. For example, counts 2 and 3 join into one
                ' Print of 5 with header 05 00.
                If Not onLabel And n1 + n2 <= &H7FFF Then
                    ' The second header (4 bytes, 12 characters) goes and the first count grows.
                    mcode = Left(mcode, ix + 5) & Right("00" & Hex((n1 + n2) Mod &H100), 2) & " " & Right("00" & Hex((n1 + n2) \ &H100), 2) & " " & Mid(mcode, ix + 12, n1 * 3) & Mid(mcode, nx + 12)
                    ' Only positions past the removed header move back; the first Print's bytes
                    ' keep their places.
                    If codegena > nx - 1 Then codegena = codegena - 12
                    If codegenk > nx - 1 Then codegenk = codegenk - 12
                    For l = 0 To 4095
                        If ListLabelH(l) <> "" AndAlso ListLabelA(l) <> "" Then
                            If Val("&h" & ListLabelA(l)) > (nx - 1) \ 3 Then
                                ListLabelA(l) = Right("0000" & Hex(Val("&h" & ListLabelA(l)) - 4), 4)
                            End If
                        End If
                    Next
                    ' The joined Print may take the next one too.
                    Continue Do
                End If
            End If
            ' With no join, the search skips past this Print's data, so data bytes that look like
            ' the opcode are not read as an instruction.
            ix = nx
        Loop
    End Sub
    Private Sub qoptimize_if(ByRef codegena As Integer, ByRef codegenk As Integer)
        ' Runs only the first pass of optimize_if, the 28-byte collapse, with the same offsets and
        ' the same 72-character and 24-byte shifts.
        Dim ix As Integer
        Dim iy, l As Short
        Dim part27, part15, part21 As String
        ix = 1
        Do
            ix = InStr(ix + 1, mcode, "0A 00 4C 23 ") 'LIST 10 2B...
            If ix <= 0 Then Exit Do
            part27 = Mid(mcode, ix + 15, 27)
            part15 = Mid(mcode, ix + 45, 15)
            part21 = Mid(mcode, ix + 63, 21)
            '  05 00 LAxxxx ... 3D xx 00 53 fg LAxxxx上書きのためmcodeはover
            ' sample  0A 00 4C 23 3D 1F 00 05 00 4C 23 3D 00 00 43 23 04 00 4A 50
            If part27 = "3D 00 00 4A 50 06 00 4C 23 " And part15 = "3D 01 00 43 23 " And part21 = "3D 01 00 04 00 4A 50 " Then
                mcode = Left(mcode, ix - 1) & "04 00 4A 50 " & Mid(mcode, ix + 84)
                If codegena > ix - 1 Then codegena = codegena - 72
                If codegenk > ix - 1 Then codegenk = codegenk - 72
                For l = 0 To 4095
                    If ListLabelH(l) <> "" Then
                        iy = Val("&h" & ListLabelA(l))
                        If iy > ix \ 3 Then
                            ListLabelA(l) = Right("0000" & Hex(iy - 24), 4)
                        End If
                    End If
                Next
            End If
        Loop
    End Sub
End Class
