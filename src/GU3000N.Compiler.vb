' Compiles the program text in source into mcode, a string of two-digit hex bytes each followed by
' a space, and returns True on success; otherwise mErrorMessage holds the reason. A first pass
' strips comments and registers every Sub, its parameters and every "name:" label, so later lines
' can refer to them before they appear. A second pass emits a fixed header and then bytes for each
' statement, tracking open For, If and Select blocks with level counters and per-level serial
' numbers. Jump operands are written as placeholders and replaced with real addresses at the end.
Option Strict Off
Option Explicit On
Partial Class GU3000N

    ''' <summary>
    ''' Returns True only after every line is emitted, every referenced label has an address and no
    ''' For, If or Select block is left open. Several statement errors leave the function through
    ''' Exit Function without assigning compile, which still returns the Boolean default False. Any
    ''' runtime error goes to Err_code instead.
    ''' </summary>
    Function compile() As Boolean

        ' Byte code chosen by SetFont. It is set only when a known size matches, so an unknown
        ' size reuses whatever value v already holds, 0 on the first use.
        Dim v As Short
        ' Runtime errors raised while parsing a line jump to Err_code, which reports the index of
        ' the current line. One example is a Mid call given a negative length when a keyword such
        ' as To, Then or a comma is missing.
        On Error GoTo Err_code

        ListH_Initialize()

        ' groutine names the current scope; it stays "global" until a Sub line is seen and is
        ' reset to "global" at End Sub.
        groutine = "global"
        mcode = ""
        ' Preset to the success text so that a successful compile leaves this message in place;
        ' every failure path overwrites it.
        mErrorMessage = "コンパイルエラーはありません。"
        ' A level of -1 means no block is open. Each If, For or Select adds one, and the matching
        ' end statement subtracts one.
        iflevel = -1

        'ローカル変数宣言
        Dim i As Short
        Dim flag_d1 As Boolean
        Dim l As Integer
        Dim mosi_flag As Boolean
        Dim str1 As String
        Dim str2 As String
        Dim str3 As String
        Dim str4 As String
        Dim str5 As String
        Dim str7 As String
        Dim st3 As String
        Dim st6 As String
        Dim st10 As String
        Dim line2() As String
        Dim r As String
        Dim lineh() As String
        Dim lt2 As String
        Dim j As Short
        Dim i4 As Integer
        Dim j1 As Short
        Dim i5 As Integer
        Dim st_i3 As Integer
        Dim pout As String
        Dim pout2 As String
        Dim j2 As Integer
        Dim h1 As String
        Dim st_pos As Integer
        Dim st_pos2 As Integer
        Dim lineh2() As String
        Dim hikisu2 As Short
        Dim firstflag As Boolean
        Dim subserial As Short
        Dim labelserial As Short
        Dim hikisu() As String
        Dim h As Integer
        Dim h4 As String
        Dim h33 As String
        Dim en2 As String
        Dim hantei As Integer
        Dim neworecambui As Integer
        Dim tikan As Integer
        Dim res_enzan As String
        Dim res_enzan2 As String
        Dim res_siki As String
        Dim i11 As String
        Dim i12 As String
        Dim i13 As String
        Dim i6 As String
        Dim j7 As Integer
        Dim res_vpeek As String
        Dim st11 As String
        Dim st12 As String
        Dim st13 As String
        Dim st14 As String
        Dim st15 As String
        Dim st17 As String
        Dim st19 As String
        Dim st20 As String
        Dim st21 As String
        Dim j18 As Short
        Dim hikisu_value As String
        Dim hoge1 As String
        Dim hoge2 As String
        Dim binaryh() As Byte
        Dim binarycount As Short

        'forからの復帰処理初期化
        For i = 0 To UBound(ifserial)
            ' Serial counters start at -1 so the first block opened at a level gets serial 0 after
            ' its increment. For example, the first outer For makes labels _for0_0 and _next0_0,
            ' and a second outer For makes _for0_1 and _next0_1.
            ifserial(i) = -1
        Next
        forlevel = -1
        For i = 0 To UBound(ifserial)
            forserial(i) = -1
        Next
        selLevel = -1
        For i = 0 To UBound(selserial)
            selserial(i) = -1
            caseserial(i) = -1
        Next
        ' codegena and codegenk start at 0 and are passed to the optimize routines once every line
        ' is compiled.
        codegena = 0

        '-----------
        '[Gu-code]
        '-----------
        codegenk = 0
        flag_d1 = False
        ' mcode is also cleared before the first pass, so every address taken there is 0000. The
        ' second pass records the real address for each label.
        mcode = ""

        'データ用に格納
        h4 = source

        'タブが存在すればスペースに置換する
        Repl_Str(h4, vbTab, " ")

        '改行コードをCRに統一する
        Repl_Str(h4, vbCrLf, Chr(13))
        'CRをCRLFに戻す
        Repl_Str(h4, Chr(13), vbCrLf)

        '行で分割
        lineh = Split(h4, vbCrLf)

        '行頭と行末の空白を除く
        For l = 0 To UBound(lineh)
            ' Trimming leading blanks lets the keyword checks and the fixed Mid offsets in both
            ' passes start at the first real character of each line.
            lineh(l) = Trim(lineh(l))
        Next

        subserial = 0
        labelserial = 0
        ' Only the first Sub met in the source is checked against Start; after that the flag is
        ' off.
        firstflag = True

        '全てのサブルーチン名とラベル名をリストに登録
        For l = 0 To UBound(lineh)
            ' Tracks whether the scan is inside a string literal. Each double quote toggles the
            ' state, so an apostrophe between quotes is kept as text.
            mosi_flag = False
            For i4 = 1 To Len(lineh(l))
                If Mid(lineh(l), i4, 1) = """" Then
                    If Not mosi_flag Then
                        mosi_flag = True
                    Else
                        mosi_flag = False
                    End If
                End If

                'コメントを無視
                If Not mosi_flag And Mid(lineh(l), i4, 1) = "'" Then
                    ' Stops at the first apostrophe outside a string; everything from there on is
                    ' a comment.
                    Exit For
                End If
            Next
            ' Keeps the text before the stop point. For x = 1 ' note, the scan stops at position 7
            ' and keeps "x = 1 ". With no apostrophe the loop ends with i4 = Len + 1, so the whole
            ' line is kept. This stripped text is the text the second pass compiles.
            lineh(l) = Mid(lineh(l), 1, i4 - 1)

            lineh(l) = Trim(lineh(l))

            ' Blank and comment-only lines become empty here and are skipped in both passes.
            If lineh(l) <> "" Then

                ' Splits on single spaces, so lineh2(0) is the first word. Extra spaces give empty
                ' tokens but do not change the first word.
                lineh2 = Split(lineh(l), " ")

                'サブルーチン名とラベルの登録
                If LCase(lineh2(0)) = "sub" Then
                    'サブルーチン名

                    'ルーチン名取得
                    st10 = Mid(lineh(l), 5)
                    '必ず()が付いていることをチェックする
                    If InStr(1, st10, "(") < 2 Or InStr(1, st10, ")") < 3 Then
                        ' The text after "sub " must have "(" no earlier than its second character
                        ' and ")" no earlier than its third. Start() passes, while a bare "sub
                        ' Foo" or "sub ()" fails.
                        compile = False
                        mErrorMessage = "サブルーチン名に（）を付け忘れています。>> " & lineh(l)
                        Exit Function
                    End If

                    ' The routine name is the trimmed text before the first "("; it becomes the
                    ' scope prefix for the parameter names below.
                    groutine = Trim(Microsoft.VisualBasic.Left(st10, InStr(1, st10, "(") - 1))

                    If firstflag Then
                        ' The check uses LCase, so start() or START() both pass as the first
                        ' routine.
                        If LCase(groutine) <> "start" Then
                            compile = False
                            mErrorMessage = "最初のサブルーチンは、Start()でなければなりません。>> " & lineh(l)
                            Exit Function
                        End If
                        firstflag = False
                    End If

                    'ラベル登録
                    defLabel(groutine)

                    '引数のチェック
                    st10 = Mid(st10, InStr(1, st10, "(") + 1, InStr(1, st10, ")") - (InStr(1, st10, "(") + 1))
                    ' st10 now holds only the text between the first "(" and the first ")", which
                    ' is the parameter list.
                    If st10 <> "" Then
                        hikisu = Split(st10, ",")
                        h33 = ""
                        ' Rebuilds the list with every name trimmed. For "a , b" the loop adds
                        ' "a," and stops with hikisu2 at the last index, so the next line adds "b"
                        ' to give "a,b". With one parameter the loop body never runs and hikisu2
                        ' is left at 0.
                        For hikisu2 = 0 To UBound(hikisu) - 1
                            h33 = h33 & Trim(hikisu(hikisu2)) & ","
                        Next
                        h33 = h33 & Trim(hikisu(hikisu2))

                        '引数を変数として登録
                        For hikisu2 = 0 To UBound(hikisu)
                            'サブルーチン用の変数として定義
                            def(groutine & "::" & Trim(hikisu(hikisu2)))
                        Next
                    Else
                        ' A routine without parameters stores an empty list, and the call site
                        ' skips argument handling when no arguments are written.
                        h33 = ""
                    End If

                    'ルーチン登録
                    defRoutine(groutine)
                    ' The trimmed, comma-joined list is stored under the routine name. At a call
                    ' site, the list returned by toHiki for that name is split on commas, and each
                    ' argument is assigned to routine::parameter in that order.
                    routineHiki(groutine, h33)

                    'ルーチン数カウント
                    subserial = subserial + 1
                End If

                ' A first word ending in ":" is a label. Its name is the word without the colon.
                If Microsoft.VisualBasic.Right(lineh2(0), 1) = ":" Then

                    ' Names starting with "_" are left to the compiler, which uses them for its
                    ' own labels (_for, _next, _case, _else, _ifend, _selend) and temporaries
                    ' (_sleep, _cursor, _copybmp and others).
                    If Microsoft.VisualBasic.Left(lineh2(0), 1) = "_" Then
                        compile = False
                        mErrorMessage = "_ で始まるラベルは使用できません。>> " & lineh(l)
                        Exit Function
                    End If

                    'ラベル登録
                    defLabeladd(Mid(lineh2(0), 1, Len(lineh2(0)) - 1), Microsoft.VisualBasic.Right("0000" & Hex(Len(mcode) \ 3), 4))

                    'ラベル数カウント
                    labelserial = labelserial + 1
                End If
            End If
        Next

        '１回目の初期化
        mcode = mcode & "45 44 45 54 00 00 00 45 50 00 00 30 00 00 00 00 00 00 "

        ' The header appended just above is 18 bytes long, so the first statement starts at byte
        ' address 0x12, and every label address recorded from here on includes those header bytes.
        groutine = "global"

        ' Second pass: each line appends its bytes to mcode, and a label address is always the
        ' current byte count Len(mcode) \ 3.
        For l = 0 To UBound(lineh)

            ' A fresh buffer for each line, because the data and print string branches replace
            ' binaryh with an array of exactly the string's length.
            ReDim binaryh(262144)

            If lineh(l) <> "" Then

                line2 = Split(lineh(l), " ")
                ' lt2 keeps the first word with its original case; the assignment code uses it as
                ' the target variable name.
                lt2 = line2(0)

                '行先頭にラベルが存在するかチェックする
                If Microsoft.VisualBasic.Right(line2(0), 1) = ":" Then

                    ' The same underscore rule as the first pass. The defLabeladd that follows
                    ' overwrites the 0000 address with the real one, for example 0012 when the
                    ' label comes right after the header.
                    If Microsoft.VisualBasic.Left(line2(0), 1) = "_" Then
                        compile = False
                        mErrorMessage = "_ で始まるラベルは使用できません。>> " & lineh(l)
                        Exit Function
                    End If

                    'ラベル登録
                    defLabeladd(Mid(lt2, 1, Len(lt2) - 1), Microsoft.VisualBasic.Right("0000" & Hex(Len(mcode) \ 3), 4))

                Else

                    ' Only the keyword is lowercased, so keywords match in any case. Each branch
                    ' below strips the keyword with a fixed Mid offset equal to its length plus
                    ' one, so exactly one space must separate a keyword from its arguments.
                    Select Case LCase(line2(0))

                        Case "setfocuswin"
                            '----------------------------------------------------------------------
                            'NEC    1F 28 77 01  esi               setfocuswin  &a0
                            'NEC    1F 28 77 02  esi  -1,-1        setusrwin    &a0
                            'NEC    1F 28 77 02  ebx  esi  -1,-1   setusrwin    &a0=a1*a2
                            '----------------------------------------------------------------------
                            lineh(l) = Mid(lineh(l), 13)
                            ' Offset 13 skips "setfocuswin " (12 characters). The remaining text
                            ' is split into comma-separated arguments.
                            hikisu = Split(lineh(l), ",")

                            code_opecode("1F,28,77,01")
                            ' The code_* argument emitters return a fixed error string when they
                            ' fail; each is checked right away and routed to Err_code.
                            If code_hiki1(hikisu, 0) = "code_hiki1_error" Then GoTo Err_code

                        Case "setusrwin"

                            lineh(l) = Mid(lineh(l), 11)
                            hikisu = Split(lineh(l), ",")

                            code_opecode("1F,28,77,02")
                            If code_hiki1(hikisu, 0) = "code_hiki1_error" Then GoTo Err_code

                            ' For setusrwin, the literal byte 01 goes between the first argument
                            ' and the four remaining arguments, following the byte layout in the
                            ' comment above.
                            code_opecode("01")
                            If code_hiki2(hikisu, 1) = "code_hiki2_error" Then GoTo Err_code
                            If code_hiki2(hikisu, 2) = "code_hiki2_error" Then GoTo Err_code
                            If code_hiki2(hikisu, 3) = "code_hiki2_error" Then GoTo Err_code
                            If code_hiki2(hikisu, 4) = "code_hiki2_error" Then GoTo Err_code

                        Case "random"

                            '疑似変数ｘｘｘｘに乱数を0からｙｙｙｙまでの入れる
                            'NEC    1F 28 61 14 esi [ 4byte ]   random   $xxxx,y

                            lineh(l) = Mid(lineh(l), 8)
                            hikisu = Split(lineh(l), ",")

                            code_opecode("1F,28,61,14")
                            ' random emits its first argument through code_hiki1s and its limit
                            ' through code_hiki2, in source order.
                            If code_hiki1s(hikisu, 0, 1) = "code_hiki1s_error" Then GoTo Err_code
                            If code_hiki2(hikisu, 1) = "code_hiki2_error" Then GoTo Err_code

                        Case "spring"

                            'NEC    1F 28 61 13 esi [ 4byte ] esi [ 1byte ] esi [ 1byte ] esi [ 4byte ] spring     $xxxx,$yy,zz,a

                            lineh(l) = Mid(lineh(l), 8)
                            hikisu = Split(lineh(l), ",")

                            code_opecode("1F,28,61,13")
                            ' spring emits only three arguments, in the order the emitter calls
                            ' appear here.
                            If code_hiki1s(hikisu, 0, 2) = "code_hiki1s_error" Then GoTo Err_code
                            If code_hiki1s(hikisu, 1, 1) = "code_hiki1s_error" Then GoTo Err_code
                            If code_hiki2(hikisu, 2) = "code_hiki2_error" Then GoTo Err_code

                        Case "curtain"

                            lineh(l) = Mid(lineh(l), 9)
                            hikisu = Split(lineh(l), ",")

                            'NEC    1F 28 61 12  esi  0 , esi  255 _color2       curtain $12340,255,&Hff
                            'NEC    1F 28 61 12  esi  255 ,esi  255 , esi  0     curtain $12340,255,&Hff,0

                            code_opecode("1F,28,61,12")
                            ' For curtain, each argument goes through code_hiki1s with its own
                            ' final parameter value (3, 1 and &HFF).
                            If code_hiki1s(hikisu, 0, 3) = "code_hiki1s_error" Then GoTo Err_code
                            If code_hiki1s(hikisu, 1, 1) = "code_hiki1s_error" Then GoTo Err_code
                            If code_hiki1s(hikisu, 2, &HFF) = "code_hiki1s_error" Then GoTo Err_code

                        Case "blink"

                            'NEC    1F 28 61 11  esi              blink  $xxxx,yy,z
                            '                    esi              blink  $xxxx,yy,z,b

                            lineh(l) = Mid(lineh(l), 7)
                            hikisu = Split(lineh(l), ",")

                            code_opecode("1F,28,61,11")
                            ' blink writes arguments 1, 2 and 3 before argument 0, so the emitted
                            ' order follows the command's byte layout, not the source order.
                            If code_hiki1s(hikisu, 1, 1) = "code_hiki1s_error" Then GoTo Err_code
                            If code_hiki1s(hikisu, 2, 10) = "code_hiki1s_error" Then GoTo Err_code
                            If code_hiki1s(hikisu, 3, 10) = "code_hiki1s_error" Then GoTo Err_code
                            If code_hiki1s(hikisu, 0, 10) = "code_hiki1s_error" Then GoTo Err_code

                        Case "scroll"

                            'NEC    1F 28 61 10  esi  esi  esi               scroll       $xxxx,$yyyy,z

                            lineh(l) = Mid(lineh(l), 8)
                            hikisu = Split(lineh(l), ",")

                            code_opecode("1F,28,61,10")
                            ' scroll writes its two wide arguments before the third argument.
                            If code_hiki2(hikisu, 0) = "code_hiki2_error" Then GoTo Err_code
                            If code_hiki2(hikisu, 1) = "code_hiki2_error" Then GoTo Err_code
                            If code_hiki1s(hikisu, 2, 1) = "code_hiki1s_error" Then GoTo Err_code

                        Case "copybmp"

                            'NEC    1F 28 66 10  RAM/FROM/VRAM  &Hxxxxxx           copybmp  RAM,$xxxx,$yyyy,w,h
                            lineh(l) = Mid(lineh(l), 9)
                            hikisu = Split(lineh(l), ",")

                            ' The first argument picks the last opcode byte: ram gives 0, from
                            ' gives 1 and vram gives 2. Any other word falls into the empty Case
                            ' Else, and the statement emits nothing.
                            Select Case LCase(Trim(hikisu(0)))
                                Case "ram", "from", "vram"

                                    Select Case LCase(Trim(hikisu(0)))
                                        Case "ram"
                                            code_opecode("1F,28,66,10,0")
                                        Case "from"
                                            code_opecode("1F,28,66,10,1")
                                        Case "vram"
                                            code_opecode("1F,28,66,10,2")
                                    End Select
                                    ' The second argument is evaluated and stored in the temporary
                                    ' _copybmp. A numeric result is stored with code_enzan, and a
                                    ' variable result is copied with code_enzanh.
                                    res_siki = code_siki(Trim(hikisu(1)))
                                    If res_siki = "code_siki_error" Then GoTo Err_code
                                    def("_copybmp")
                                    en2 = "_copybmp"
                                    If toAZ(res_siki) = "no" Then
                                        code_enzan(en2, Val(res_siki), "=")
                                    Else
                                        code_enzanh(en2, res_siki, "=")
                                    End If
                                    res_siki = code_siki(Trim(hikisu(2)))
                                    If res_siki = "code_siki_error" Then GoTo Err_code

                                    If toAZ(en2) = "no" And toAZ(res_siki) = "no" Then

                                        'アドレスが数値定数の場合
                                        h = Val(en2) * &H100 + Val(res_siki)
                                        ' The combined value h is written as three bytes with the
                                        ' low byte first: h Mod 256, then (h \ 256) Mod 256, then
                                        ' h \ 65536.
                                        binaryh(0) = h Mod &H100
                                        binaryh(1) = h \ &H100 Mod &H100
                                        binaryh(2) = h \ &H100 \ &H100

                                        code_print(binaryh, 3)
                                    Else
                                        ' When a part is only known at run time, these temporaries
                                        ' hold the computed bytes. The register codes of those
                                        ' temporaries are written with code_printh instead of
                                        ' literal bytes.
                                        def("_copybmp0")
                                        def("_copybmp1")
                                        def("_copybmp2")
                                        If toAZ(en2) = "no" And toAZ(res_siki) <> "no" Then
                                            binaryh(0) = Asc(toAZ(res_siki))
                                            code_enzanh("_copybmp1", res_siki, "=")
                                            code_enzan("_copybmp1", &H100, "/")
                                            code_enzan("_copybmp1", Val(en2), "+")
                                        End If
                                        If toAZ(en2) <> "no" And toAZ(res_siki) = "no" Then
                                            '1バイト目
                                            code_enzan("_copybmp0", Val(res_siki) Mod &H100, "=")
                                            binaryh(0) = Asc(toAZ("_copybmp0"))
                                            '2バイト目
                                            code_enzan("_copybmp1", Val(res_siki) \ &H100, "=")
                                            code_enzanh("_copybmp1", en2, "+")
                                        End If
                                        If toAZ(en2) <> "no" And toAZ(res_siki) <> "no" Then
                                            '1バイト目
                                            binaryh(0) = Asc(toAZ(res_siki))
                                            '2バイト目
                                            code_enzanh("_copybmp1", res_siki, "=")
                                            code_enzan("_copybmp1", &H100, "/")
                                            code_enzanh("_copybmp1", en2, "+")
                                        End If
                                        ' The middle byte's register holds (low part / 256) plus
                                        ' the high part. The third byte is that same sum divided
                                        ' by 256 again, worked out at run time in _copybmp2.
                                        binaryh(1) = Asc(toAZ("_copybmp1"))
                                        '3バイト目
                                        code_enzanh("_copybmp2", "_copybmp1", "=")
                                        code_enzan("_copybmp2", &H100, "/")
                                        binaryh(2) = Asc(toAZ("_copybmp2"))
                                        code_printh(binaryh, 3)

                                        ' The three temporaries are released once their bytes are
                                        ' emitted, so the names can be defined again by the next
                                        ' copybmp.
                                        destroy("_copybmp0")
                                        destroy("_copybmp1")
                                        destroy("_copybmp2")
                                    End If

                                    ' After the address, copybmp emits argument 5 (code_hiki2s,
                                    ' given the value of argument 4), then arguments 3 and 4, and
                                    ' a closing literal 1.
                                    If code_hiki2s(hikisu, 5, Val(Trim(hikisu(4)))) = "code_hiki2s_error" Then GoTo Err_code
                                    If code_hiki2(hikisu, 3) = "code_hiki2_error" Then GoTo Err_code
                                    If code_hiki2(hikisu, 4) = "code_hiki2_error" Then GoTo Err_code
                                    code_opecode("1")
                                Case Else
                            End Select

                        Case "line"
                            lineh(l) = Mid(lineh(l), 6)
                            hikisu = Split(lineh(l), ",")

                            ' line emits its mode byte first, then argument 4, then the four
                            ' coordinates 0 to 3.
                            code_opecode("1F,28,64,11")

                            ' With fewer than six arguments the mode is 0. "b" gives 1 and "bf"
                            ' gives 2, in any case, and anything else is evaluated as an
                            ' expression.
                            If UBound(hikisu) < 5 Then
                                binaryh(0) = 0
                                code_print(binaryh, 1)
                            Else
                                Select Case LCase(Trim(hikisu(5)))
                                    Case "b"
                                        binaryh(0) = 1
                                        code_print(binaryh, 1)
                                    Case "bf"
                                        binaryh(0) = 2
                                        code_print(binaryh, 1)
                                    Case Else
                                        res_siki = code_siki(Trim(hikisu(5)))
                                        If res_siki = "code_siki_error" Then GoTo Err_code

                                        If toAZ(res_siki) = "no" Then
                                            ' A numeric mode keeps only its low byte, so 258
                                            ' becomes 2.
                                            binaryh(0) = Val(res_siki) Mod &H100
                                            code_print(binaryh, 1)
                                        Else
                                            ' A variable mode is written as its one-byte register
                                            ' code, taken from the first character of toAZ, and
                                            ' emitted through code_printh.
                                            binaryh(0) = Asc(toAZ(res_siki))
                                            code_printh(binaryh, 1)
                                        End If
                                End Select
                            End If

                            ' Argument 4 uses the same code_hiki1s form as the other one-byte
                            ' arguments; the coordinates use code_hiki2.
                            If code_hiki1s(hikisu, 4, 1) = "code_hiki1s_error" Then GoTo Err_code
                            If code_hiki2(hikisu, 0) = "code_hiki2_error" Then GoTo Err_code
                            If code_hiki2(hikisu, 1) = "code_hiki2_error" Then GoTo Err_code
                            If code_hiki2(hikisu, 2) = "code_hiki2_error" Then GoTo Err_code
                            If code_hiki2(hikisu, 3) = "code_hiki2_error" Then GoTo Err_code

                        Case "pset"

                            lineh(l) = Mid(lineh(l), 6)
                            hikisu = Split(lineh(l), ",")

                            code_opecode("1F,28,64,10")
                            ' pset writes its third argument first, then the first two.
                            If code_hiki1s(hikisu, 2, 1) = "code_hiki1s_error" Then GoTo Err_code
                            If code_hiki2(hikisu, 0) = "code_hiki2_error" Then GoTo Err_code
                            If code_hiki2(hikisu, 1) = "code_hiki2_error" Then GoTo Err_code

                        Case "portdirection"

                            '文字列または数値でポートの入出力方向を指定
                            binaryh(0) = &H1F   '$1F
                            binaryh(1) = &H28   '$28
                            binaryh(2) = &H70   '$70
                            binaryh(3) = &H1    '$01
                            ' These five fixed bytes begin every portdirection statement. Byte 5,
                            ' the direction mask, is added by one of the branches below.
                            binaryh(4) = &H0    '$00

                            ' Offset 15 skips "portdirection " (14 characters).
                            str1 = Trim(Mid(lineh(l), 15))
                            If Microsoft.VisualBasic.Left(str1, 1) = """" And Microsoft.VisualBasic.Right(str1, 1) = """" Then
                                '文字列で指定の場合
                                If Len(str1) <> 10 Then
                                    compile = False
                                    mErrorMessage = "指定の文字列長が8文字以外です。>> " & lineh(l)
                                    Exit Function
                                End If
                                st6 = LCase(Mid(str1, 2, 8))
                                binaryh(5) = 0
                                For j = 1 To 8
                                    If Mid(st6, j, 1) = "o" Then
                                        ' Each "o" sets one bit, and the first letter is the
                                        ' highest bit. For example, "ooooiiii" gives 128 + 64 + 32
                                        ' + 16 = 240 (F0). Any "i" leaves its bit clear.
                                        binaryh(5) = binaryh(5) + 2 ^ (8 - j)
                                    End If
                                    ' Any letter other than o or i stops compilation. The check
                                    ' runs after the bit test, but the function exits before
                                    ' anything for this line is printed.
                                    If Mid(st6, j, 1) <> "o" And Mid(st6, j, 1) <> "i" Then
                                        compile = False
                                        mErrorMessage = "文字列では o と i 以外は使用できません。>> " & lineh(l)
                                        Exit Function
                                    End If
                                Next

                                code_print(binaryh, 6)
                            Else
                                '数値で指定の場合
                                res_siki = code_siki(str1)
                                If res_siki = "code_siki_error" Then GoTo Err_code

                                If toAZ(res_siki) = "no" Then
                                    ' A numeric direction is stored as the sixth byte and emitted
                                    ' together with the five fixed bytes.
                                    binaryh(5) = Val(res_siki)
                                    code_print(binaryh, 6)
                                Else
                                    ' For a variable, the five fixed bytes are emitted as literals
                                    ' and the variable's register code follows through
                                    ' code_printh.
                                    code_print(binaryh, 5)
                                    binaryh(0) = Asc(toAZ(res_siki))
                                    code_printh(binaryh, 1)
                                End If
                            End If

                        Case "vpoke"

                            ' The address is the text between "vpoke " and the first comma.
                            ' Without a comma InStr returns 0, Mid gets a negative length and the
                            ' error handler reports the line.
                            hoge1 = Trim(Mid(lineh(l), 7, InStr(7, lineh(l), ",") - 7))
                            hoge1 = code_siki(hoge1)
                            If hoge1 = "code_siki_error" Then GoTo Err_code
                            def("_vpoke1")
                            ' The address is kept in _vpoke1, whether it is a constant or a
                            ' variable. This gives code_vpoke and code_vpokeh a variable to read
                            ' it from.
                            If toAZ(hoge1) <> "no" Then
                                code_enzanh("_vpoke1", hoge1, "=")
                            Else
                                code_enzan("_vpoke1", Val(hoge1), "=")
                            End If

                            hoge2 = Trim(Mid(lineh(l), InStr(7, lineh(l), ",") + 1))
                            hoge2 = code_siki(hoge2)
                            If hoge2 = "code_siki_error" Then GoTo Err_code
                            If toAZ(hoge2) <> "no" Then
                                ' A variable value is written with code_vpokeh, and a numeric
                                ' value is passed with Val to code_vpoke.
                                code_vpokeh("_vpoke1", hoge2)
                            Else
                                code_vpoke("_vpoke1", Val(hoge2))
                            End If

                        Case "push"

                            ' The whole line is lowercased before the variable name is looked up,
                            ' so push and pop operands are resolved in lowercase.
                            lineh(l) = LCase(lineh(l))

                            r = Trim(Mid(lineh(l), 6))
                            If toAZ(r) <> "no" Then
                                ' Emits the two fixed bytes followed by the register code, written
                                ' as two uppercase hex digits of the first character returned by
                                ' toAZ.
                                mcode = mcode & "50 53 " & Microsoft.VisualBasic.Right("00" & UCase(Hex(Asc(toAZ(r)))), 2) & " "
                            Else
                                mErrorMessage = "変数の表記に誤りがあります。>> " & lineh(l)
                                Exit Function
                            End If

                        Case "pop"

                            lineh(l) = LCase(lineh(l))

                            r = Trim(Mid(lineh(l), 5))
                            If toAZ(r) <> "no" Then
                                mcode = mcode & "50 4C " & Microsoft.VisualBasic.Right("00" & UCase(Hex(Asc(toAZ(r)))), 2) & " "
                            Else
                                mErrorMessage = "変数の表記に誤りがあります。>> " & lineh(l)
                                ' Exit Function leaves compile at its default False; mErrorMessage
                                ' already names the line.
                                Exit Function
                            End If

                        Case "eventportset"

                            ' The expected form is "eventportset enable, port0 * mask = value"
                            ' ("<>" may replace "="). Offset 14 is the first character after the
                            ' keyword and its space.
                            lineh(l) = LCase(lineh(l))
                            'EP 00  30  00 00 00
                            '     enable  port1=1  port=0 比較  マ  比較値 ク   *コード値  番地

                            mcode = mcode & "45 50 "

                            '------------------
                            'データ2
                            '------------------

                            str4 = Trim(Mid(lineh(l), 14, InStr(14, lineh(l), ",") - 14))
                            If LCase(str4) = "enable" Then
                                ' Only the word enable turns the event on; any other word before
                                ' the comma writes 00.
                                mcode = mcode & "01 "
                            Else
                                mcode = mcode & "00 "
                            End If

                            '------------------
                            'データ3　= か <> を探す
                            '------------------

                            If InStr(14, lineh(l), "=") = 0 Then
                                ' With no "=" in the text, the comparison is taken to be "<>" and
                                ' flagged 01; "=" is flagged 00.
                                str5 = "<>"
                                mcode = mcode & "01 "
                            Else
                                str5 = "="
                                mcode = mcode & "00 "
                            End If

                            '------------------
                            'ポート
                            '------------------

                            str2 = Trim(Mid(lineh(l), InStr(14, lineh(l), ",") + 1, InStr(14, lineh(l), "*") - InStr(14, lineh(l), ",") - 1))
                            ' Only port0 gives 30; every other port word gives 31.
                            If LCase(str2) = "port0" Then
                                mcode = mcode & "30 "
                            Else
                                mcode = mcode & "31 "
                            End If

                            '------------------
                            '比較値
                            '------------------

                            str3 = Trim(Mid(lineh(l), InStr(14, lineh(l), str5) + Len(str5)))
                            ' The comparison value is the text after the operator. It must reduce
                            ' to a constant, which is written as its low byte plus a 00 byte, so
                            ' 0x1F5 becomes "F5 00".
                            str3 = code_siki(str3)
                            If str3 = "code_siki_error" Then
                                mErrorMessage = "比較値の式に誤りがあります。>> " & lineh(l)
                                Exit Function
                            End If
                            If toAZ(str3) = "no" Then
                                mcode = mcode & Microsoft.VisualBasic.Right("00" & Hex(Val(str3)), 2) & " 00 "
                            Else
                                compile = False
                                mErrorMessage = "比較値に変数は使用できません。>> " & lineh(l)
                                Exit Function
                            End If

                            '------------------
                            'マスク
                            '------------------

                            str1 = Trim(Mid(lineh(l), InStr(14, lineh(l), "*") + 1, InStr(14, lineh(l), str5) - InStr(14, lineh(l), "*") - 1))
                            ' The mask is the text between "*" and the comparison operator. Like
                            ' the value, it must be constant and is written as one byte plus 00.
                            str1 = code_siki(str1)
                            If str1 = "code_siki_error" Then
                                mErrorMessage = "maskの式に誤りがあります。>> " & lineh(l)
                                Exit Function
                            End If
                            If toAZ(str1) = "no" Then
                                mcode = mcode & Microsoft.VisualBasic.Right("00" & Hex(Val(str1)), 2) & " 00 "
                            Else
                                compile = False
                                mErrorMessage = "mask値に変数は使用できません。>> " & lineh(l)
                                Exit Function
                            End If

                            ' The last operand is a placeholder for the Port_Event label, resolved
                            ' at the end like any jump.
                            mcode = mcode & toLabel("Port_Event") & " "

                        Case "eventtimerset"

                            lineh(l) = LCase(lineh(l))

                            '------------------
                            'インターバル
                            '------------------

                            str1 = Mid(lineh(l), InStr(15, lineh(l), ",") + 1)
                            ' The interval is everything after the first comma. It is stored in
                            ' global::timerInterval as a constant or as a variable copy.
                            str1 = code_siki(str1)
                            If str1 = "code_siki_error" Then GoTo Err_code
                            If toAZ(str1) = "no" Then
                                'インターバルが数値の場合
                                code_enzan("global::timerInterval", Val(str1), "=")
                            Else
                                'インターバルに変数が入ってる場合
                                code_enzanh("global::timerInterval", str1, "=")
                            End If

                            str2 = Trim(Mid(lineh(l), 15, InStr(15, lineh(l), ",") - 15))
                            ' The line was lowercased, so this matches enable in any case. When no
                            ' Timer_Event label exists, an enable emits nothing here; only the
                            ' interval assignment above remains.
                            If str2 = "enable" Then
                                If toLabel("Timer_Event") <> "no" Then
                                    mcode = mcode & "45 54 01 " & toLabel("Timer_Event") & " "
                                End If
                            Else
                                ' Disabling writes the same two command bytes with a 00 flag and a
                                ' zero operand.
                                mcode = mcode & "45 54 00 00 00 "
                            End If

                        Case "eventenable"

                            ' eventenable and eventdisable each emit one fixed pair of bytes.
                            mcode = mcode & "45 45 "

                        Case "eventdisable"

                            mcode = mcode & "45 44 "

                        Case "sub"

                            ' Offset 5 skips "sub ". Setting groutine here makes later End Sub and
                            ' Exit Sub pick the return form that fits this routine, and it marks
                            ' the routine's entry address.
                            lineh(l) = Mid(lineh(l), 5)
                            groutine = Trim(Microsoft.VisualBasic.Left(lineh(l), InStr(1, lineh(l), "(") - 1))

                            'ラベル登録
                            defLabeladd(groutine, Microsoft.VisualBasic.Right("0000" & Hex(Len(mcode) \ 3), 4))

                        Case "sleep"

                            ' _sleep is a temporary counter defined for this statement and
                            ' released at its end.
                            def("_sleep")
                            str7 = Trim(Mid(lineh(l), 7))
                            res_siki = code_siki(str7)
                            If res_siki = "code_siki_error" Then GoTo Err_code

                            If toAZ(res_siki) = "no" Then
                                code_enzan("_sleep", Val(res_siki), "=")
                            Else
                                code_enzanh("_sleep", res_siki, "=")
                            End If
                            ' The bytes emitted here start the wait loop that the backward jump
                            ' below returns to.
                            mcode = mcode & "57 54 "

                            'カウンタが0になるまで待つ
                            code_enzan("_sleep", 1, "-")
                            ' While _sleep is not 0, jump back by the fixed displacement -16. The
                            ' displacement is relative to the end of the jump operand, so it
                            ' depends on the byte lengths of "57 54", the decrement and this
                            ' conditional jump.
                            code_cjmp("_sleep", 0, "<>", -16)
                            destroy("_sleep")

                        Case "for"

                            ' Opening a For raises the level and gives it a new serial, so nested
                            ' and sibling loops get distinct label names.
                            forlevel = forlevel + 1
                            forserial(forlevel) = forserial(forlevel) + 1

                            ' Both labels are created before any code is emitted, so Continue,
                            ' Exit For and Next inside the loop can refer to them by name.
                            defLabel("_for" & forlevel & "_" & forserial(forlevel))
                            defLabel("_next" & forlevel & "_" & forserial(forlevel))

                            lineh(l) = Trim(Mid(lineh(l), 5))
                            ' InStr compares with case here, so To and Step must be written with
                            ' exactly that capitalization.
                            st_pos = InStr(1, lineh(l), "To")
                            If st_pos = 0 Then
                                MsgBox("Toが見つかりません。", MsgBoxStyle.OkOnly)
                                mErrorMessage = "Toが見つかりません。>> " & lineh(l)
                                compile = False
                                Exit Function
                            End If
                            i13 = Trim(Microsoft.VisualBasic.Left(lineh(l), st_pos - 1))
                            st_pos2 = InStr(st_pos, lineh(l), "Step")
                            ' Without Step, the step is 1. For "i = 1 To 10 Step 2", st_pos is 7
                            ' and st_pos2 is 13, which gives st20 = "10" and st21 = "2".
                            If st_pos2 = 0 Then
                                st20 = Trim(Mid(lineh(l), st_pos + 3))
                                st21 = "1"
                            Else
                                st20 = Trim(Mid(lineh(l), st_pos + 3, st_pos2 - 1 - (st_pos + 3)))
                                st21 = Trim(Mid(lineh(l), st_pos2 + 5))
                            End If
                            'st20=To, st21=Step
                            i12 = Trim(Microsoft.VisualBasic.Left(i13, InStr(1, i13, "=") - 1))
                            ' The text before "=" is the loop variable, here "i", and the text
                            ' after it is the start expression, here "1".
                            i13 = Trim(Mid(i13, InStr(1, i13, "=") + 1))
                            res_enzan = code_siki(i13)
                            If res_enzan = "code_siki_error" Then GoTo Err_code
                            If toAZ(i12) = "no" Then
                                ' A loop variable not yet known is defined before its first
                                ' assignment.
                                def(i12)
                            End If
                            If toAZ(res_enzan) = "no" Then
                                code_enzan(i12, Val(res_enzan), "=")
                            Else
                                code_enzanh(i12, res_enzan, "=")
                                destroy(res_enzan)
                            End If

                            'if判定へjump
                            hantei = Len(mcode) + 6
                            code_jmp(0)

                            ' _for marks the step code; Next and Continue jump here, so every
                            ' repeat steps and then re-tests.
                            defLabeladd("_for" & forlevel & "_" & forserial(forlevel), Microsoft.VisualBasic.Right("0000" & Hex(Len(mcode) \ 3), 4))

                            res_enzan = code_siki(st21) ' ここでstep命令実行
                            If res_enzan = "code_siki_error" Then GoTo Err_code

                            If toAZ(res_enzan) = "no" Then
                                code_enzan(i12, Val(res_enzan), "+")  '単にstepの加算
                            Else
                                code_enzanh(i12, res_enzan, "+")
                            End If

                            '------------------------------------
                            'if判定
                            '------------------------------------
                            neworecambui = (hantei + 6) \ 3
                            ' Patches the forward jump. With Len(mcode) = 60 before code_jmp,
                            ' hantei is 66 and the operand occupies bytes 22 and 23, so
                            ' neworecambui is 24. If the step code ends at 90 characters, tikan is
                            ' 30 and the patched operand becomes "06 00", low byte first.
                            tikan = Len(mcode) \ 3
                            res_enzan2 = Microsoft.VisualBasic.Right("0000" & Hex(tikan - neworecambui), 4)
                            mcode = Microsoft.VisualBasic.Left(mcode, hantei) & Mid(res_enzan2, 3, 2) & " " & Mid(res_enzan2, 1, 2) & Mid(mcode, hantei + 6)

                            res_enzan = code_siki(st20) 'TOに入れるコード
                            If res_enzan = "code_siki_error" Then GoTo Err_code

                            If toAZ(res_enzan) = "no" Then
                                ' The loop exits to _next when the variable is greater than the To
                                ' value, so the body runs while variable <= To.
                                code_cjmpl(i12, Val(res_enzan), ">", "_next" & forlevel & "_" & forserial(forlevel))
                            Else
                                code_cjmphl(i12, res_enzan, ">", "_next" & forlevel & "_" & forserial(forlevel))
                            End If

                        Case "exit"

                            Select Case line2(1)

                                ' Exit For and Sub are matched with case. Exit For always jumps to
                                ' the _next label of the innermost open For.
                                Case "For"
                                    'Exit For はループの出口へジャンプ
                                    mcode = mcode & "4A 50 " & toLabel("_next" & forlevel & "_" & forserial(forlevel)) & " "

                                Case "Sub"
                                    Select Case groutine
                                        ' Exit Sub emits the same ending that End Sub would: Start
                                        ' gets its end sequence, Timer_Event and Port_Event get
                                        ' the event return, and any other routine gets the plain
                                        ' return. The name comparison is case-sensitive.
                                        Case "Start"
                                            mcode = mcode & "45 44 42 4B " '   終了処理
                                        Case "Timer_Event", "Port_Event"
                                            'イベントルーチンならイベントからの返り
                                            mcode = mcode & "52 45 "  'eventからの返り
                                        Case Else
                                            mcode = mcode & "52 54 " ' subroutine からの返り
                                    End Select
                            End Select

                        Case "continue"

                            'ループの先頭へジャンプ
                            mcode = mcode & "4A 50 " & toLabel("_for" & forlevel & "_" & forserial(forlevel)) & " "

                        Case "next"

                            ' Next jumps back to the step code. _next is then placed right after
                            ' that jump, so the exit test's target lands on the first byte after
                            ' the loop.
                            mcode = mcode & "4A 50 " & toLabel("_for" & forlevel & "_" & forserial(forlevel)) & " "

                            defLabeladd("_next" & forlevel & "_" & forserial(forlevel), Microsoft.VisualBasic.Right("0000" & Hex(Len(mcode) \ 3), 4))
                            forlevel = forlevel - 1

                        Case "select"

                            ' Like For, a Select gets a level and a serial, and _selend for this
                            ' level and serial is created first for the jumps that end each Case
                            ' body.
                            selLevel = selLevel + 1
                            selserial(selLevel) = selserial(selLevel) + 1

                            defLabel("_selend" & selLevel & "_" & selserial(selLevel))

                            ' Offset 13 skips "select case " (12 characters).
                            lineh(l) = Mid(lineh(l), 13)

                            '------------------------------------
                            'select判定
                            '------------------------------------
                            st11 = Trim(lineh(l))
                            res_enzan = code_siki(st11) 'SELECTに入れるコード
                            If res_enzan = "code_siki_error" Then GoTo Err_code

                            ' henserial keeps what the Case lines compare against. A constant
                            ' keeps its number as text for compile-time comparison, and a named
                            ' variable keeps its name.
                            If toAZ(res_enzan) = "no" Then
                                'SELECTが数値の場合
                                j18 = Val(res_enzan)
                                henserial(selLevel) = res_enzan
                            Else
                                'SELECTが変数の場合
                                If res_enzan <> "_sp0" Then
                                    henserial(selLevel) = res_enzan
                                Else
                                    'SELECTに式で条件生成している場合
                                    h1 = "_sel" & selLevel
                                    ' A result held in _sp0 is copied into _sel plus the level.
                                    ' This gives the Case comparisons a variable of their own
                                    ' rather than _sp0.
                                    def(h1)
                                    code_enzanh(h1, res_enzan, "=")
                                    henserial(selLevel) = h1
                                End If
                            End If

                        Case "case"

                            ' A bare Case with no following word is ignored. caseserial counts the
                            ' Case lines of the current Select from 0.
                            If UBound(line2) >= 1 Then
                                caseserial(selLevel) = caseserial(selLevel) + 1

                                ' Every Case after the first one first ends the previous body with
                                ' a jump to _selend, so only one body runs.
                                If caseserial(selLevel) <> 0 Then
                                    mcode = mcode & "4A 50 " & toLabel("_selend" & selLevel & "_" & selserial(selLevel)) & " "
                                End If

                                ' This Case's label is the address where the last comparison's
                                ' mismatch jump lands. Else must be written with exactly this
                                ' case.
                                defLabeladd("_case" & selLevel & "_" & selserial(selLevel) & "_" & caseserial(selLevel), Microsoft.VisualBasic.Right("0000" & Hex(Len(mcode) \ 3), 4))

                                If line2(1) <> "Else" Then

                                    ' The next Case label is created now, so this Case's mismatch
                                    ' jump can refer to it before its address is known.
                                    defLabel("_case" & selLevel & "_" & selserial(selLevel) & "_" & caseserial(selLevel) + 1)

                                    ' Offset 6 skips "case " (5 characters) to leave the value
                                    ' expression.
                                    lineh(l) = Mid(lineh(l), 6)

                                    i11 = Trim(lineh(l))
                                    res_enzan = code_siki(i11)
                                    If res_enzan = "code_siki_error" Then GoTo Err_code

                                    ' Jumps to the next Case when the values differ. Two constants
                                    ' are compared at compile time: equal values emit nothing and
                                    ' unequal ones emit an unconditional jump. When one or both
                                    ' sides are variables, a conditional "<>" jump is emitted with
                                    ' the constant as the immediate operand.
                                    If toAZ(res_enzan) = "no" Then
                                        'CASEが数値の場合
                                        If toAZ(henserial(selLevel)) = "no" Then
                                            'selectの内容も数値の場合
                                            If henserial(selLevel) <> Val(res_enzan) Then
                                                'case内容とselectが一致していない
                                                code_jmpl("_case" & selLevel & "_" & selserial(selLevel) & "_" & caseserial(selLevel) + 1)
                                            End If
                                        Else
                                            'selectの内容は変数の場合
                                            code_cjmpl(henserial(selLevel), Val(res_enzan), "<>", "_case" & selLevel & "_" & selserial(selLevel) & "_" & caseserial(selLevel) + 1)
                                        End If
                                    Else
                                        'CASEが変数の場合
                                        If toAZ(henserial(selLevel)) = "no" Then
                                            'selectの内容が数値の場合
                                            code_cjmpl(res_enzan, Val(henserial(selLevel)), "<>", "_case" & selLevel & "_" & selserial(selLevel) & "_" & caseserial(selLevel) + 1)
                                        Else
                                            'caseの内容もselectの内容も変数の場合
                                            code_cjmphl(henserial(selLevel), res_enzan, "<>", "_case" & selLevel & "_" & selserial(selLevel) & "_" & caseserial(selLevel) + 1)
                                        End If
                                    End If
                                End If

                            End If

                        Case "if"

                            ' An If gets a level and serial. _else and _ifend for it are created
                            ' now so the jumps below can name them.
                            iflevel = iflevel + 1
                            ifserial(iflevel) = ifserial(iflevel) + 1

                            defLabel("_else" & iflevel & "_" & ifserial(iflevel))
                            defLabel("_ifend" & iflevel & "_" & ifserial(iflevel))

                            lineh(l) = Mid(lineh(l), 4)
                            ' The condition is the text between "if " and the first "Then", which
                            ' must be written with that case. A missing Then makes Left fail and
                            ' the error handler reports the line.
                            st19 = Trim(Microsoft.VisualBasic.Left(lineh(l), InStr(1, lineh(l), "Then") - 1))

                            'if判定
                            res_enzan = code_siki(st19)
                            If res_enzan = "code_siki_error" Then GoTo Err_code

                            If toAZ(res_enzan) = "no" Then
                                ' A constant condition is decided now: any nonzero value jumps
                                ' over the following 4-byte jump into the Then part, and 0 jumps
                                ' to _else.
                                If Val(res_enzan) <> 0 Then
                                    '常に成立
                                    mcode = mcode & "4A 50 04 00 "
                                Else
                                    'if条件が０ならelse部へ
                                    mcode = mcode & "4A 50 " & toLabel("_else" & iflevel & "_" & ifserial(iflevel)) & " "
                                End If
                            Else
                                ' At run time, only a result equal to 1 skips the next 4 bytes,
                                ' which are exactly the unconditional jump to _else emitted below.
                                ' Any other value falls into that jump.
                                code_cjmp(res_enzan, 1, "=", 4)
                            End If

                            ' Jump to _else when the condition did not hold.
                            mcode = mcode & "4A 50 " & toLabel("_else" & iflevel & "_" & ifserial(iflevel)) & " "

                        Case "else"

                            ' Else ends the Then part with a jump over the Else part, then places
                            ' _else here so the failed condition lands at the Else code.
                            mcode = mcode & "4A 50 " & toLabel("_ifend" & iflevel & "_" & ifserial(iflevel)) & " "
                            defLabeladd("_else" & iflevel & "_" & ifserial(iflevel), Microsoft.VisualBasic.Right("0000" & Hex(Len(mcode) \ 3), 4))

                        Case "end"
                            ' A bare End (one word) emits the same end sequence as the end of
                            ' Start.
                            If UBound(line2) >= 1 Then
                                'end select
                                If line2(1) = "Select" Then
                                    ' When the last comparison's mismatch label has no address
                                    ' yet, it is placed at the end of the Select so a value
                                    ' matching no Case goes there.
                                    If toLabelAdd("_case" & selLevel & "_" & selserial(selLevel) & "_" & caseserial(selLevel) + 1) = "" Then
                                        defLabeladd("_case" & selLevel & "_" & selserial(selLevel) & "_" & caseserial(selLevel) + 1, Microsoft.VisualBasic.Right("0000" & Hex(Len(mcode) \ 3), 4))
                                    End If
                                    defLabeladd("_selend" & selLevel & "_" & selserial(selLevel), Microsoft.VisualBasic.Right("0000" & Hex(Len(mcode) \ 3), 4))
                                    ' The Case counter for this level goes back to -1 so the next
                                    ' Select at the same level again starts at Case 0.
                                    caseserial(selLevel) = -1
                                    If selLevel < 0 Then
                                        MsgBox("End Select に対応する Select Case が見つかりません。", MsgBoxStyle.OkOnly)
                                        mErrorMessage = "End Select に対応する Select Case が見つかりません。>> " & lineh(l)
                                        compile = False
                                        Exit Function
                                    Else
                                        selLevel = selLevel - 1
                                    End If

                                End If
                                'end if
                                If line2(1) = "If" Then
                                    ' An If without Else never placed _else, so it is placed at
                                    ' End If; the failed condition then jumps past the Then part.
                                    If toLabelAdd("_else" & iflevel & "_" & ifserial(iflevel)) = "" Then
                                        defLabeladd("_else" & iflevel & "_" & ifserial(iflevel), Microsoft.VisualBasic.Right("0000" & Hex(Len(mcode) \ 3), 4))
                                    End If
                                    defLabeladd("_ifend" & iflevel & "_" & ifserial(iflevel), Microsoft.VisualBasic.Right("0000" & Hex(Len(mcode) \ 3), 4))

                                    If iflevel < 0 Then
                                        MsgBox("End If に対応する If が見つかりません。", MsgBoxStyle.OkOnly)
                                        mErrorMessage = "End If に対応する If が見つかりません。>> " & lineh(l)
                                        compile = False
                                        Exit Function
                                    Else
                                        iflevel = iflevel - 1
                                    End If
                                End If

                                ' End Sub emits the same three endings as Exit Sub. destroyw is
                                ' then called with the routine's name, and the scope goes back to
                                ' global for the lines that follow.
                                If line2(1) = "Sub" Then
                                    Select Case groutine
                                        Case "Start"
                                            mcode = mcode & "45 44 42 4B " '   終了処理
                                        Case "Timer_Event", "Port_Event"
                                            'イベントルーチンならイベントからの返り
                                            mcode = mcode & "52 45 "  'eventからの返り
                                        Case Else
                                            mcode = mcode & "52 54 " ' subroutine からの返り
                                    End Select
                                    destroyw(groutine)
                                    groutine = "global"
                                End If
                            Else
                                mcode = mcode & "45 44 42 4B "
                            End If

                        Case "goto"

                            ' A Goto to a label not yet known creates it, so the jump gets a
                            ' placeholder. A name that never gets an address is reported during
                            ' resolution.
                            If toLabel(Trim(line2(1))) = "no" Then defLabel(Trim(line2(1)))
                            mcode = mcode & "4A 50 " & toLabel(Trim(line2(1))) & " "

                        Case "data"
                            ' Data bytes are appended with code_, not code_print. String items
                            ' become their encoded bytes, and only items that evaluate to numbers
                            ' add one byte each.
                            binarycount = 0
                            'DATA文の処理
                            lineh(l) = Mid(lineh(l), 6)
                            pout = ""
                            ' The same quote toggle as in comment stripping, so commas inside
                            ' strings can be told apart from separators.
                            mosi_flag = False
                            For j1 = 1 To Len(lineh(l))

                                If Mid(lineh(l), j1, 1) = """" Then

                                    If mosi_flag = False Then
                                        mosi_flag = True
                                    Else
                                        mosi_flag = False
                                    End If
                                    pout = pout & Mid(lineh(l), j1, 1)
                                Else
                                    ' A comma inside a string closes the string, adds a separate
                                    ' &h2C item and reopens it. For "a,b" the items become "a",
                                    ' &h2C and "b", which give the bytes 61, 2C and 62.
                                    If mosi_flag = True And Mid(lineh(l), j1, 1) = "," Then
                                        'データ文で文字列中の「,」は HEX「2C」に置き換え
                                        pout = pout & """,&h2C,"""
                                    Else
                                        pout = pout & Mid(lineh(l), j1, 1)
                                    End If
                                End If

                            Next
                            If pout <> "" Then

                                ' Each item is trimmed, and a leading quote marks it as a string.
                                hikisu = Split(pout, ",")

                                For j1 = 0 To UBound(hikisu)
                                    hikisu(j1) = Trim(hikisu(j1))
                                    If Microsoft.VisualBasic.Left(hikisu(j1), 1) = """" Then
                                        'ダブルコーテーションが先頭にある場合、文字列
                                        binaryh = System.Text.Encoding.Default.GetBytes(Mid(hikisu(j1), 2, hikisu(j1).Length - 2))
                                        binarycount = binaryh.Length
                                        code_(binaryh, binarycount)
                                    Else
                                        'それ以外は計算値（単数）
                                        pout2 = hikisu(j1)
                                        res_siki = code_siki(Trim(pout2))
                                        If res_siki = "code_siki_error" Then GoTo Err_code

                                        ' A numeric value keeps only the low byte when stored into
                                        ' a Byte element.
                                        If toAZ(res_siki) = "no" Then
                                            '値が数値の場合
                                            binaryh(0) = Val(res_siki)
                                            code_(binaryh, 1)
                                        End If
                                    End If
                                Next

                            End If

                        Case "print"
                            ' print uses the same comma protection as data, but sends its bytes
                            ' through code_print and code_printh.
                            binarycount = 0
                            lineh(l) = Mid(lineh(l), 7)
                            pout = ""
                            mosi_flag = False
                            For j1 = 1 To Len(lineh(l))

                                If Mid(lineh(l), j1, 1) = """" Then

                                    If mosi_flag = False Then
                                        mosi_flag = True
                                    Else
                                        mosi_flag = False
                                    End If
                                    pout = pout & Mid(lineh(l), j1, 1)
                                Else
                                    If mosi_flag = True And Mid(lineh(l), j1, 1) = "," Then
                                        '文字列中の「,」は HEX「2C」に置き換え
                                        pout = pout & """,&h2C,"""
                                    Else
                                        pout = pout & Mid(lineh(l), j1, 1)
                                    End If
                                End If

                            Next

                            ' Each item becomes either encoded string bytes or one value byte.
                            hikisu = Split(pout, ",")

                            For j1 = 0 To UBound(hikisu)
                                hikisu(j1) = Trim(hikisu(j1))
                                If Microsoft.VisualBasic.Left(hikisu(j1), 1) = """" Then
                                    'ダブルコーテーションが先頭にある場合、文字列
                                    binaryh = System.Text.Encoding.Default.GetBytes(Mid(hikisu(j1), 2, hikisu(j1).Length - 2))
                                    ' For an empty string literal such as "", binaryh ends up with
                                    ' no elements, which is the case the ReDim below handles.
                                    binarycount = binaryh.Length
                                    code_print(binaryh, binarycount)
                                Else

                                    'それ以外は計算値（単数）
                                    ' An empty string item before this one left binaryh empty.
                                    ReDim binaryh(0)
                                    pout2 = hikisu(j1)
                                    res_siki = code_siki(Trim(pout2))
                                    If res_siki = "code_siki_error" Then GoTo Err_code

                                    If toAZ(res_siki) = "no" Then
                                        'print値が数値の場合
                                        binaryh(0) = Val(res_siki)
                                        code_print(binaryh, 1)
                                    Else
                                        ' A variable item is written as its register code through
                                        ' code_printh.
                                        binaryh(0) = Asc(toAZ(res_siki))
                                        code_printh(binaryh, 1)
                                    End If
                                End If
                            Next

                        Case "cls"
                            ' cls, kanjion and kanjioff emit fixed byte sequences.
                            mcode = mcode & "50 23 01 00 0C "

                        Case "cursor"

                            lineh(l) = Mid(lineh(l), 8)
                            ' Offset 8 skips "cursor " (7 characters), leaving the two position
                            ' expressions.
                            hikisu = Split(lineh(l), ",")

                            binaryh(0) = &H1F   '$1F
                            binaryh(1) = &H24   '$24
                            ' Two fixed prefix bytes come first, followed by each coordinate as
                            ' two bytes.
                            code_print(binaryh, 2)

                            i6 = code_siki(Trim(hikisu(0)))
                            If i6 = "code_siki_error" Then GoTo Err_code

                            If toAZ(i6) = "no" Then
                                'print位置が数値の場合
                                binaryh(0) = Val(i6) Mod &H100
                                ' A constant coordinate is written as two bytes, low byte first.
                                ' For example, 300 gives 2C 01.
                                binaryh(1) = Val(i6) \ &H100
                                code_print(binaryh, 2)
                            Else
                                ' For a variable, _cursor receives value / 256 at run time. The
                                ' low byte is sent from the variable's own register and the high
                                ' byte from _cursor's register, and _cursor is released
                                ' afterwards.
                                def("_cursor")
                                code_enzanh("_cursor", i6, "=")
                                code_enzan("_cursor", &H100, "/")
                                binaryh(0) = Asc(toAZ(i6))
                                binaryh(1) = Asc(toAZ("_cursor"))
                                code_printh(binaryh, 2)
                                destroy("_cursor")
                            End If

                            i6 = code_siki(Trim(hikisu(1)))
                            If i6 = "code_siki_error" Then GoTo Err_code

                            If toAZ(i6) = "no" Then
                                'print位置が数値の場合
                                binaryh(0) = Val(i6) Mod &H100
                                binaryh(1) = Val(i6) \ &H100
                                code_print(binaryh, 2)
                            Else
                                def("_cursor")
                                code_enzanh("_cursor", i6, "=")
                                code_enzan("_cursor", &H100, "/")
                                binaryh(0) = Asc(toAZ(i6))
                                binaryh(1) = Asc(toAZ("_cursor"))
                                code_printh(binaryh, 2)
                                destroy("_cursor")
                            End If

                        Case "kanjion"
                            mcode = mcode & "50 23 05 00 1F 28 67 02 01 "

                        Case "kanjioff"
                            mcode = mcode & "50 23 05 00 1F 28 67 02 00 "

                        Case "setfont"
                            h4 = ""
                            ' All words after setfont are joined without spaces and lowercased, so
                            ' "6 x 8" and "6x8" both match.
                            For j1 = 1 To UBound(line2)
                                h4 = h4 & line2(j1)
                            Next
                            h4 = LCase(h4)
                            Select Case h4
                                Case "6x8"
                                    v = &H1
                                Case "8x16"
                                    v = &H2
                                Case "16x32"
                                    v = &H4
                            End Select
                            ' The font code is written as two uppercase hex digits after the fixed
                            ' prefix.
                            mcode = mcode & "50 23 05 00 1F 28 67 01 " & Microsoft.VisualBasic.Right("00" & UCase(Hex(v)), 2) & " "

                        Case Else

                            'ユーザー定義関数の場合
                            If isRoutine(Trim(line2(0))) <> "no" Then

                                '引数のチェック
                                st10 = Trim(Mid(lineh(l), Len(line2(0)) + 2))
                                If st10 <> "" Then
                                    hikisu = Split(st10, ",")

                                    '引数を変数として登録
                                    lineh2 = Split(toHiki(Trim(line2(0))), ",")
                                    ' Argument i goes to parameter i. If a call has fewer
                                    ' arguments than parameters, indexing hikisu fails and the
                                    ' error handler reports the line.
                                    For hikisu2 = 0 To UBound(lineh2)
                                        'サブルーチン用の変数として定義
                                        def(Trim(line2(0)) & "::" & lineh2(hikisu2))
                                        hikisu_value = Trim(hikisu(hikisu2))

                                        res_siki = code_siki(hikisu_value)
                                        If res_siki = "code_siki_error" Then GoTo Err_code
                                        If toAZ(res_siki) <> "no" Then
                                            'サブルーチン用の変数として代入
                                            code_enzanh(Trim(line2(0)) & "::" & lineh2(hikisu2), res_siki, "=")
                                        Else
                                            'サブルーチン用の変数として代入
                                            code_enzan(Trim(line2(0)) & "::" & lineh2(hikisu2), Val(res_siki), "=")
                                        End If

                                    Next
                                End If

                                ' The call is emitted with the routine name as its target label.
                                code_calll(Trim(line2(0)))

                            Else

                                ' Anything that is not a call needs at least three words, such as
                                ' "x = 1"; shorter lines are reported as syntax errors.
                                If UBound(line2) <= 1 Then
                                    MsgBox("文法エラー 　行：", MsgBoxStyle.OkOnly)
                                    mErrorMessage = "文法エラー >> " & lineh(l)
                                    compile = False
                                    Exit Function
                                End If

                                If toAZ(lt2) = "no" Then
                                    ' An unknown target name is defined as a variable before the
                                    ' assignment.
                                    def(lt2)
                                End If
                                ' The "=" must be a word of its own, so "x=1" without spaces is a
                                ' syntax error.
                                If line2(1) = "=" Then

                                    ' The right-hand side is everything after the first "=".
                                    st17 = Mid(lineh(l), InStr(lineh(l), "=") + 1)
                                    If UBound(line2) = 4 Then
                                        st12 = line2(1)
                                        st13 = line2(2)
                                        st14 = line2(3)
                                        st15 = line2(4)
                                    End If
                                    ' For "x = x + 5", when the target is also the left operand
                                    ' and the right operand is a constant, a single in-place
                                    ' operation is emitted instead of a full expression. This
                                    ' happens only when the line has exactly five words.
                                    If UBound(line2) = 4 And lt2 = st13 And toAZ(st15) = "no" Then
                                        '同じレジスタで2項演算なら
                                        mcode = mcode & "4C 23 " & Microsoft.VisualBasic.Right("00" & UCase(Hex(Asc(toAZ(lt2)))), 2) & " "
                                        Select Case st14
                                            Case "+", "-", "*", "/"
                                                ' The four arithmetic operators are written as their
                                                ' own character codes; for example, "+" is 43, so
                                                ' 2B. Mod, Or, And and Xor map to fixed bytes, and
                                                ' their names are matched with case.
                                                mcode = mcode & Microsoft.VisualBasic.Right("00" & UCase(Hex(Asc(st14))), 2) & " "
                                            Case "Mod"
                                                mcode = mcode & "25 "
                                            Case "Or"
                                                mcode = mcode & "7C "
                                            Case "And"
                                                mcode = mcode & "26 "
                                            Case "Xor"
                                                mcode = mcode & "5E "
                                        End Select
                                        ' The constant is written in two bytes, low byte first;
                                        ' for x = x + 300 that is 2C 01.
                                        mcode = mcode & Microsoft.VisualBasic.Right("00" & UCase(Hex(Val(st15) Mod &H100)), 2) & " "
                                        mcode = mcode & Microsoft.VisualBasic.Right("00" & UCase(Hex(Val(st15) \ &H100)), 2) & " "

                                    ElseIf toLabel(Trim(st17)) <> "no" Then
                                        'ラベルの番地を代入
                                        mcode = mcode & "4C 23 " & Microsoft.VisualBasic.Right("00" & UCase(Hex(Asc(toAZ(lt2)))), 2) & " 3D " & toLabel(Trim(st17)) & "a"

                                    ElseIf Microsoft.VisualBasic.Left(Trim(st17), 5) = "Peek(" Then
                                        '番地読み出し４ケタ
                                        res_vpeek = Mid(Trim(st17), 6, Len(Trim(st17)) - 6)
                                        ' The address is the text inside Peek( and the final ")":
                                        ' for Peek(a), Mid starts at 6 with length 7 - 6 = 1,
                                        ' which gives "a". The assignment to target variable lt2
                                        ' uses code_enzanhs.
                                        res_vpeek = code_siki(res_vpeek)
                                        If res_vpeek = "code_siki_error" Then GoTo Err_code

                                        If toAZ(res_vpeek) <> "no" Then
                                            '番地読み出し値が変数の場合
                                            code_enzanhs(lt2, res_vpeek, "=")
                                        Else
                                            '番地読み出し値が数値の場合
                                            def("_sansyou")
                                            ' A constant address is first placed in _sansyou so
                                            ' code_enzanhs can always read the address from a
                                            ' variable.
                                            code_enzan("_sansyou", Val(res_vpeek), "=")
                                            code_enzanhs(lt2, "_sansyou", "=")
                                        End If

                                    ElseIf Microsoft.VisualBasic.Left(Trim(st17), 6) = "VPeek(" Then

                                        '番地読み出し２ケタ
                                        res_vpeek = Mid(Trim(st17), 7, Len(Trim(st17)) - 7)
                                        ' VPeek uses offset 7 for its longer prefix. A constant
                                        ' address goes through _vpeek in the same way.
                                        res_vpeek = code_siki(res_vpeek)
                                        If res_vpeek = "code_siki_error" Then GoTo Err_code

                                        If toAZ(res_vpeek) <> "no" Then
                                            '番地読み出し値が変数の場合
                                            code_vpeekh(lt2, res_vpeek)
                                        Else
                                            '番地読み出し値が数値の場合
                                            def("_vpeek")
                                            code_enzan("_vpeek", Val(res_vpeek), "=")
                                            code_vpeekh(lt2, "_vpeek")
                                        End If

                                    Else

                                        ' Any other right-hand side is compiled as a general
                                        ' expression. A numeric result is assigned with code_enzan
                                        ' and a variable result with code_enzanh.
                                        res_enzan = code_siki(st17)
                                        If res_enzan = "code_siki_error" Then GoTo Err_code

                                        If toAZ(lt2) = "no" Then
                                            def(lt2)
                                        End If
                                        If toAZ(res_enzan) = "no" Then
                                            '数値の演算結果を入れる場合
                                            code_enzan(lt2, Val(res_enzan), "=")
                                        Else
                                            '変数の演算結果を入れる場合
                                            code_enzanh(lt2, res_enzan, "=")
                                        End If
                                    End If

                                Else
                                    ' Neither a Sub call nor an assignment.
                                    compile = False
                                    mErrorMessage = "文法エラー >> " & lineh(l)
                                    Exit Function
                                End If

                            End If
                    End Select

                End If

            End If

        Next

        ' The optimize routines run on mcode while jump operands are still placeholders, before
        ' resolution.
        optimize_print(codegena, codegenk)
        optimize_print2(codegena, codegenk)
        optimize_if(codegena, codegenk)

        '----------------------------------------------------
        '  ブランチ命令の行き先計算
        '----------------------------------------------------
        For j7 = 0 To 4095
            ' Each placeholder is "L" plus four hex digits, the label's index, followed by one
            ' flag character. That is six characters, the same width as two bytes of "XX ". Every
            ' occurrence of a label's placeholder is rewritten before the next label index is
            ' searched.
            st_i3 = InStr(st_i3 + 1, mcode, "L" & Microsoft.VisualBasic.Right("0000" & Hex(j7), 4))
            Do While st_i3 <> 0

                ' st_i3 is 1-based, so a placeholder at byte k starts at character 3k + 1, and
                ' st_i3 \ 3 + 2 is k + 2. This is the byte just after the two-byte operand, which
                ' relative jumps count from.
                i5 = st_i3 \ 3 + 2
                ' A label that was referenced but never given an address stops compilation, and
                ' ListLabelH supplies its name for the message.
                If ListLabelA(j7) = "" Then
                    compile = False
                    mErrorMessage = "ラベルが見つかりません。>> " & ListLabelH(j7)
                    Exit Function
                End If
                j2 = Val("&h" & ListLabelA(j7))
                'フラグがaなら相対値ではなく番地をそのまま入れる
                If Mid(mcode, st_i3 + 5, 1) = "a" Then i5 = 0
                ' The distance is target minus the next byte's address. Going backward, Hex gives
                ' eight digits for a negative Integer, so Right keeps the 16-bit form: -6 becomes
                ' FFFA and is written "FA FF ".
                st3 = Microsoft.VisualBasic.Right("0000" & Hex(j2 - i5), 4)
                ' Overwrites the placeholder and its flag with the low byte, the high byte and a
                ' trailing space, so the width of mcode never changes.
                Mid(mcode, st_i3, 6) = Mid(st3, 3, 2) & " " & Mid(st3, 1, 2) & " "
                st_i3 = InStr(st_i3 + 1, mcode, "L" & Microsoft.VisualBasic.Right("0000" & Hex(j7), 4))
            Loop
        Next

        ' The levels start at -1, so 0 means one block is still open. l is past the last line.
        If iflevel >= 0 Then
            compile = False
            mErrorMessage = "If に対応する End If が見つかりません。"
            Exit Function
        End If
        If selLevel >= 0 Then
            compile = False
            mErrorMessage = "SelectCase に対応する End Select が見つかりません。"
            Exit Function
        End If
        If forlevel >= 0 Then
            compile = False
            mErrorMessage = "For に対応する Next が見つかりません。"
            Exit Function
        End If

        If flag_d1 Then
            codegenk = Len(mcode)
            flag_d1 = False
        End If
        ' Reached only after all lines are compiled, every placeholder has an address and every
        ' block is closed.
        compile = True

        Exit Function
Err_code:

        ' Any runtime error while compiling returns False.
        compile = False
        ' Resume Next keeps a second error raised while building the message from leaving the
        ' handler.
        On Error Resume Next
        ' l is the 0-based index into lineh. After the main loop it is one past the last line, so
        ' only the index is reported then.
        If l <= UBound(lineh) Then
            mErrorMessage = CStr(l) & "行目で予期せぬエラーが発生しました。ソースコードをご確認ください。" & vbCrLf & lineh(l)
        Else
            mErrorMessage = CStr(l) & "行目で予期せぬエラーが発生しました。ソースコードをご確認ください。"
        End If

    End Function

End Class
