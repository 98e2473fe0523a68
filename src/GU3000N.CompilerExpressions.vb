' Compiles an infix expression into hex text for a small instruction set. torpolish converts the
' expression to postfix tokens in List2H, using List1H as an operator stack. code_siki then walks
' those tokens with List1H reused as a value stack. Operations on two literals are folded at
' compile time. Any operation involving a variable gets a temporary named "_sp" plus its stack
' depth and is emitted through code_cjmp, code_jmp and helpers such as code_enzan. The code_
' emitters append each byte as two hex digits and a space to mcode, and because both passes share
' List1H, List1P, List2H and List2P, code_siki always runs torpolish first.
Partial Friend Class GU3000N

    ''' <summary>
    ''' Returns one of four things: the name of the variable or temporary holding the result, a
    ''' folded number as text, "" for an empty expression, or "code_siki_error" when an operand is
    ''' neither a known variable nor numeric. Example: "a + b * c" becomes a b c * +; the * puts b*c
    ''' in _sp1, the + puts a+_sp1 in _sp0, and "_sp0" is returned.
    ''' </summary>
    Private Function code_siki(ByRef siki As String) As String
        Dim hensuuA As String
        Dim hensuuB As String
        Dim enzan As Short, Sdata As String
        Dim convA As String
        Dim convB As String
        torpolish(siki)
        List1P = 0
        For enzan = 0 To CShort(List2P) - 1
            If List2H(enzan) = "=" Or List2H(enzan) = ">=" Or List2H(enzan) = "<=" Or List2H(enzan) = "<>" Or List2H(enzan) = ">" Or List2H(enzan) = "<" Or List2H(enzan) = "*" Or List2H(enzan) = "/" Or List2H(enzan) = "Mod" Or List2H(enzan) = "+" Or List2H(enzan) = "-" Or List2H(enzan) = "And" Or List2H(enzan) = "Or" Or List2H(enzan) = "Xor" Then
                ' B is popped before A because postfix leaves the right operand on top; convA
                ' classifies hensuuB and convB classifies hensuuA.
                hensuuB = List1H(List1P - 1) : List1P = List1P - 1
                hensuuA = List1H(List1P - 1) : List1P = List1P - 1
                convA = toAZ(hensuuB)
                convB = toAZ(hensuuA)
                ' With two literals the result is computed now and pushed as a number, and
                ' comparisons push 1 or 0.
                If convA = "no" And convB = "no" Then
                    Select Case List2H(enzan)
                        Case "="
                            If Val(hensuuA) = Val(hensuuB) Then
                                List1H(List1P) = 1
                            Else
                                List1H(List1P) = 0
                            End If
                        Case "<>"
                            If Val(hensuuA) <> Val(hensuuB) Then
                                List1H(List1P) = 1
                            Else
                                List1H(List1P) = 0
                            End If
                        Case "<"
                            If Val(hensuuA) < Val(hensuuB) Then
                                List1H(List1P) = 1
                            Else
                                List1H(List1P) = 0
                            End If
                        Case ">"
                            If Val(hensuuA) > Val(hensuuB) Then
                                List1H(List1P) = 1
                            Else
                                List1H(List1P) = 0
                            End If
                        Case "<="
                            If Val(hensuuA) <= Val(hensuuB) Then
                                List1H(List1P) = 1
                            Else
                                List1H(List1P) = 0
                            End If
                        Case ">="
                            If Val(hensuuA) >= Val(hensuuB) Then
                                List1H(List1P) = 1
                            Else
                                List1H(List1P) = 0
                            End If
                        Case "+"
                            List1H(List1P) = Val(hensuuA) + Val(hensuuB)
                        Case "-"
                            List1H(List1P) = Val(hensuuA) - Val(hensuuB)
                        Case "*"
                            List1H(List1P) = Val(hensuuA) * Val(hensuuB)
                        Case "/"
                            List1H(List1P) = Val(hensuuA) / Val(hensuuB)
                        Case "Mod"
                            List1H(List1P) = Val(hensuuA) Mod Val(hensuuB)
                        Case "Or"
                            List1H(List1P) = CLng(Val(hensuuA)) Or CLng(Val(hensuuB))
                        Case "And"
                            List1H(List1P) = CLng(Val(hensuuA)) And CLng(Val(hensuuB))
                        Case "Xor"
                            List1H(List1P) = CLng(Val(hensuuA)) Xor CLng(Val(hensuuB))
                    End Select
                    List1P = List1P + 1
                End If
                ' This case has variable A and literal B. The temporary is named after the stack
                ' slot the result will occupy, so one left defined by an earlier subexpression at
                ' the same depth is destroyed first.
                If convA = "no" And convB <> "no" Then
                    If toAZ("_sp" & List1P) <> "no" Then destroy("_sp" & List1P)
                    def("_sp" & List1P)
                    If List2H(enzan) = "=" Or List2H(enzan) = ">=" Or List2H(enzan) = "<=" Or List2H(enzan) = "<>" Or List2H(enzan) = ">" Or List2H(enzan) = "<" Then
                        ' Comparisons build a 0/1 value from four steps: a conditional jump with
                        ' offset 10, a store of 0, a jump with offset 6, and a store of 1.
                        code_cjmp(hensuuA, Val(hensuuB), List2H(enzan), 10)
                        code_enzan("_sp" & List1P, 0, "=")
                        code_jmp(6)
                        code_enzan("_sp" & List1P, 1, "=")
                    Else
                        ' Arithmetic copies A into the temporary, then applies the operator with B
                        ' as an immediate, keeping the A op B order.
                        code_enzanh("_sp" & List1P, hensuuA, "=")
                        code_enzan("_sp" & List1P, Val(hensuuB), List2H(enzan))
                    End If
                    List1H(List1P) = "_sp" & List1P : List1P = List1P + 1
                End If
                ' A literal left operand is loaded into the temporary first, because code_cjmph
                ' encodes both of its sides as variable codes.
                If convA <> "no" And convB = "no" Then
                    If toAZ("_sp" & List1P) <> "no" Then destroy("_sp" & List1P)
                    def("_sp" & List1P)
                    code_enzan("_sp" & List1P, Val(hensuuA), "=")
                    If List2H(enzan) = "=" Or List2H(enzan) = ">=" Or List2H(enzan) = "<=" Or List2H(enzan) = "<>" Or List2H(enzan) = ">" Or List2H(enzan) = "<" Then
                        code_cjmph("_sp" & List1P, hensuuB, List2H(enzan), 10)
                        code_enzan("_sp" & List1P, 0, "=")
                        code_jmp(6)
                        code_enzan("_sp" & List1P, 1, "=")
                    Else
                        code_enzanh("_sp" & List1P, hensuuB, List2H(enzan))
                    End If
                    List1H(List1P) = "_sp" & List1P : List1P = List1P + 1
                End If
                If convA <> "no" And convB <> "no" Then
                    If toAZ("_sp" & List1P) <> "no" Then destroy("_sp" & List1P)
                    def("_sp" & List1P)
                    ' Two variables are compared directly, without copying A.
                    If List2H(enzan) = "=" Or List2H(enzan) = ">=" Or List2H(enzan) = "<=" Or List2H(enzan) = "<>" Or List2H(enzan) = ">" Or List2H(enzan) = "<" Then
                        code_cjmph(hensuuA, hensuuB, List2H(enzan), 10)
                        code_enzan("_sp" & List1P, 0, "=")
                        code_jmp(6)
                        code_enzan("_sp" & List1P, 1, "=")
                    Else
                        ' When A is already this slot's temporary, a result pushed at the same
                        ' depth, the copy is skipped.
                        If "_sp" & List1P <> hensuuA Then code_enzanh("_sp" & List1P, hensuuA, "=")
                        code_enzanh("_sp" & List1P, hensuuB, List2H(enzan))
                    End If
                    List1H(List1P) = "_sp" & List1P : List1P = List1P + 1
                    ' The temporary one slot higher held the right operand, which this operation
                    ' has consumed, so it is released.
                    If toAZ("_sp" & List1P) <> "no" Then destroy("_sp" & List1P)
                End If
            Else
                ' An operand that toAZ does not know and that is not numeric ends compilation with
                ' the "code_siki_error" marker.
                List1H(List1P) = List2H(enzan) : List1P = List1P + 1
                If toAZ(List2H(enzan)) = "no" And Not IsNumeric(List2H(enzan)) Then
                    code_siki = "code_siki_error"
                    Exit Function
                End If
            End If
        Next
        ' After a well-formed postfix list one value remains, at index 0; with no tokens this is
        ' the "" placed there by torpolish.
        code_siki = List1H(0)
    End Function


    ''' <summary>
    ''' Converts infix to postfix by shunting-yard, writing output tokens to List2H/List2P. Index 0
    ''' of the List1H stack holds "", whose priority 0 stops every pop loop at the bottom. Operands
    ''' (priority 5) are pushed too, and move to the output when the next operator, operand or
    ''' closing parenthesis arrives, or at the end.
    ''' </summary>
    Private Sub torpolish(ByRef sounyu As String)
        Dim sounyu2 As String = ""
        Dim supic As Integer
        Dim sp() As String, sprey As Integer
        Dim supiy As String
        Dim supisuu As Short
        List1P = 0 : List2P = 0
        List1H(List1P) = "" : List1P = List1P + 1
        ' Parentheses are padded with spaces so they split as separate tokens. All other tokens
        ' must already be space-separated: "(a+1)" splits into "(", "a+1" and ")".
        For supisuu = 1 To Len(sounyu)
            supiy = Mid(sounyu, supisuu, 1)
            Select Case supiy
                Case "(" : sounyu2 = sounyu2 & " ( "
                Case ")" : sounyu2 = sounyu2 & " ) "
                Case Else : sounyu2 = sounyu2 & supiy
            End Select
        Next
        sp = Split(Trim(sounyu2), " ")
        For sprey = 0 To UBound(sp)
            If sp(sprey) <> "" Then
                ' Word operators are ranked in any case and passed on as Mod, And, Or and Xor.
                If yusendo(sp(sprey)) < 5 Then sp(sprey) = StrConv(sp(sprey), VbStrConv.ProperCase)
                ' Pops while the incoming token's priority is not higher than the top's, so equal
                ' priorities evaluate left to right; an opening parenthesis is never popped here.
                While yusendo(sp(sprey)) <= yusendo(List1H(List1P - 1)) And (List1H(List1P - 1) <> "(")
                    List2H(List2P) = List1H(List1P - 1) : List2P = List2P + 1
                    List1P = List1P - 1
                End While
                ' A closing parenthesis has already popped down to its "(", and now discards it
                ' instead of being pushed.
                If sp(sprey) = ")" Then
                    List1P = List1P - 1
                Else
                    List1H(List1P) = sp(sprey) : List1P = List1P + 1
                End If
            End If
        Next
        ' Flushes the rest of the stack from the top down, stopping above the sentinel at index 0.
        For supic = List1P - 1 To 1 Step -1
            List2H(List2P) = List1H(supic) : List2P = List2P + 1
        Next
    End Sub
    ''' <summary>
    ''' Ranks tokens for torpolish, compared case-insensitively. Anything unlisted, such as
    ''' variables and numbers, ranks 5: above multiplication and below "(". The value is returned as
    ''' an untyped Object.
    ''' </summary>
    Private Function yusendo(ByRef enzansi As String)
        Select Case LCase(enzansi)
            Case "("
                Return 6
            Case "*", "/", "mod"
                Return 4
            Case "+", "-"
                Return 3
            Case "<>", "<", ">", "<=", ">=", "="
                Return 2
            Case "and", "or", "xor"
                Return 1
            Case "", ")"
                Return 0
            Case Else
                Return 5
        End Select
    End Function

    ''' <summary>
    ''' Appends the first datasuu bytes as two-digit uppercase hex, each followed by a space; for
    ''' example 10 becomes "0A ".
    ''' </summary>
    Private Sub code_(ByRef data() As Byte, ByRef datasuu As Short)
        Dim supisuu As Integer
        For supisuu = 0 To datasuu - 1
            mcode = mcode & Right("00" & UCase(Hex(data(supisuu))), 2) & " "
        Next
    End Sub
    ''' <summary>
    ''' Emits four bytes: two opcode bytes, the first character code of toAZ's result for the
    ''' address variable, and suuti Mod 256. For example, 300 is written as 44.
    ''' </summary>
    Private Sub code_vpoke(ByRef add_hensuu As String, ByRef suuti As Short)
        Dim puts(3) As Byte
        puts(0) = &H56
        puts(1) = &H23
        puts(2) = Asc(toAZ(add_hensuu))
        puts(3) = CByte(suuti Mod 256)
        code_(puts, 4)
    End Sub
    ''' <summary>
    ''' Register form of code_vpoke, where both the address and the value are variable codes.
    ''' </summary>
    Private Sub code_vpokeh(ByRef add_hensuu As String, ByRef hensuu As String)
        Dim puts(3) As Byte
        puts(0) = &H56
        puts(1) = &H52
        puts(2) = CByte(Asc(toAZ(add_hensuu)))
        puts(3) = CByte(Asc(toAZ(hensuu)))
        code_(puts, 4)
    End Sub
    ''' <summary>
    ''' Same layout as code_vpokeh with a different first byte; the destination variable comes
    ''' before the address variable.
    ''' </summary>
    Private Sub code_vpeekh(ByRef hensuu As String, ByRef add_hensuu As String)
        Dim puts(3) As Byte
        puts(0) = &H76
        puts(1) = &H52
        puts(2) = CByte(Asc(toAZ(hensuu)))
        puts(3) = CByte(Asc(toAZ(add_hensuu)))
        code_(puts, 4)
    End Sub
    ''' <summary>
    ''' Emits 8 bytes: two opcode bytes, a variable code, a comparison code, a 16-bit immediate and
    ''' a 16-bit offset, both written low byte first. =, &lt; and &gt; are encoded as their own
    ''' character codes and the two-character comparisons as single substitute bytes. Any other mode
    ''' leaves that byte 0.
    ''' </summary>
    Private Sub code_cjmp(ByRef hensuu As String, ByRef suuti As Short, ByRef mode As String, ByRef radd As Short)
        Dim puts(8) As Byte
        puts(0) = &H43
        puts(1) = &H23
        puts(2) = CByte(Asc(toAZ(hensuu)))
        Select Case mode
            Case "=", "<", ">" : puts(3) = Asc(mode)
            Case "<>" : puts(3) = &H21
            Case "<=" : puts(3) = &H28
            Case ">=" : puts(3) = &H29
        End Select
        ' Adding &H10000 gives negative values their 16-bit two's-complement bytes and leaves
        ' positive ones unchanged: -2 becomes 65534, written FE FF, and 300 becomes 65836, written
        ' 2C 01.
        puts(4) = (&H10000 + suuti) Mod 256
        puts(5) = (&H10000 + suuti) \ 256 Mod 256
        ' The offset uses the same encoding, so -6 becomes FA FF and 10 becomes 0A 00.
        If radd < 0 Then
            puts(6) = (&H10000 + radd) Mod 256
            puts(7) = (&H10000 + radd) \ 256
        Else
            puts(6) = radd Mod 256
            puts(7) = radd \ 256
        End If
        code_(puts, 8)
    End Sub
    ''' <summary>
    ''' Emits a seven-byte variable-to-variable comparison jump: two opcode bytes, the first
    ''' variable code, the comparison code, the second variable code, and a 16-bit offset written
    ''' low byte first.
    ''' </summary>
    Private Sub code_cjmph(ByRef hensuu1 As String, ByRef hensuu2 As String, ByRef mode As String, ByRef radd As Short)
        Dim puts(7) As Byte
        puts(0) = &H43
        puts(1) = &H52
        puts(2) = CByte(Asc(toAZ(hensuu1)))
        Select Case mode
            Case "=", "<", ">" : puts(3) = Asc(mode)
            Case "<>" : puts(3) = &H21
            Case "<=" : puts(3) = &H28
            Case ">=" : puts(3) = &H29
        End Select
        puts(4) = CByte(Asc(toAZ(hensuu2)))
        If radd < 0 Then
            puts(5) = (&H10000 + radd) Mod 256
            puts(6) = (&H10000 + radd) \ 256
        Else
            puts(5) = radd Mod 256
            puts(6) = radd \ 256
        End If
        code_(puts, 7)
    End Sub
    ''' <summary>
    ''' Emits an unconditional jump: two opcode bytes and a 16-bit offset encoded as in code_cjmp.
    ''' </summary>
    Private Sub code_jmp(ByRef radd As Short)
        Dim puts(4) As Byte
        puts(0) = &H4A
        puts(1) = &H50
        If radd < 0 Then
            puts(2) = (&H10000 + radd) Mod 256
            puts(3) = (&H10000 + radd) \ 256
        Else
            puts(2) = radd Mod 256
            puts(3) = radd \ 256
        End If
        code_(puts, 4)
    End Sub
    ''' <summary>
    ''' Same layout as code_jmp, except for the second opcode byte.
    ''' </summary>
    Private Sub code_call(ByRef radd As Short)
        Dim puts(4) As Byte
        puts(0) = &H4A
        puts(1) = &H53
        If radd < 0 Then
            puts(2) = (&H10000 + radd) Mod 256
            puts(3) = (&H10000 + radd) \ 256
        Else
            puts(2) = radd Mod 256
            puts(3) = radd \ 256
        End If
        code_(puts, 4)
    End Sub
End Class
