' Maps source names onto the fixed symbols a code generator emits: variables onto one-character
' slots, labels onto generated label names with addresses, and routines onto their parameter
' lists. Each pool is a pair of parallel arrays, one holding the target symbol and the other the
' source name, where an empty string marks a free slot, so ListH_Initialize must run before any
' lookup. Variable names are qualified as "routine::name" from groutine, so def, toAZ and destroy
' depend on groutine naming the routine being compiled. The code_hiki helpers run an operand
' through code_siki and pass it on as constant bytes to code_print or as slot characters to
' code_printh.
Partial Friend Class GU3000N
    Private Sub ListH_Initialize()
        Dim i As Short
        For i = 0 To UBound(ListHensuu)
            ' Standard slots are lettered from "A" by index, so slot 2 is "C"; interrupt slots
            ' below start at "V" instead.
            ListHensuu(i) = Chr(Asc("A") + i)
        Next
        For i = 0 To UBound(ListHensuuH)
            ListHensuuH(i) = ""
        Next
        For i = 0 To UBound(ListHensuuI)
            ListHensuuI(i) = Chr(Asc("V") + i)
        Next
        For i = 0 To UBound(ListHensuuIH)
            ListHensuuIH(i) = ""
        Next
        ' Constant symbols pair by index with the fixed "global::" names on the next line, which
        ' toAZ reaches through its global fallback, so "Port0" resolves to "0" from any routine.
        ListHensuuC(0) = "0" : ListHensuuC(1) = "1" : ListHensuuC(2) = "@" : ListHensuuC(3) = "%" : ListHensuuC(4) = "?" : ListHensuuC(5) = "2" : ListHensuuC(6) = "9"
        ListHensuuCH(0) = "global::Port0" : ListHensuuCH(1) = "global::Port1" : ListHensuuCH(2) = "global::Com" : ListHensuuCH(3) = "global::RecCount" : ListHensuuCH(4) = "global::TimerInterval" : ListHensuuCH(5) = "global::DipSw" : ListHensuuCH(6) = "global::Port9"
        For i = 0 To UBound(ListLabel)
            ' Right keeps the last four hex digits, so index 26 becomes "L001A".
            ListLabel(i) = "L" + Right("0000" + Hex(i), 4)
        Next
        For i = 0 To UBound(ListLabelH)
            ListLabelH(i) = ""
        Next
        For i = 0 To UBound(ListLabelA)
            ListLabelA(i) = ""
        Next
        ' Routine
        For i = 0 To UBound(ListRoutine)
            ListRoutine(i) = ""
        Next
        For i = 0 To UBound(ListRoutineH)
            ListRoutineH(i) = ""
        Next
    End Sub
    'Label用
    Private Function Repl_Str(ByRef sSrcStr As String, ByRef sFndStr As String, ByRef sRepStr As String) As Integer
        ' 名前      : Repl_Str
        ' 機能      : 文字列を置き換える
        ' 返り値    : 置換数
        ' 解説      : 置き換えた文字数を取得できる
        ' 引数      : + sSrcStr  - 置換元文字列
        '             + sFndStr  - 検索文字列
        '             + sRepStr  - 置換後文字列
        Dim nIdx As Integer     ' ｲﾝﾃﾞｯｸｽ
        Dim nCnt As Integer     ' 置換回数
        Dim sRef As String
        Dim sSaki As String

        ' --------------------------------------------------------------
        ' 置換開始

        nCnt = 0
        ' The search resumes just past the inserted replacement, so text that the replacement
        ' itself contains is never matched again: "aXa" with "a" replaced by "aa" becomes "aaXaa"
        ' with a count of 2. sSrcStr is ByRef, so the caller's string is rewritten in place.
        nIdx = 1
        nIdx = InStr(nIdx, sSrcStr, sFndStr)
        Do While nIdx
            sRef = Left(sSrcStr, nIdx - 1)
            sSaki = Right(sSrcStr, Len(sSrcStr) - (nIdx + Len(sFndStr) - 1))
            sSrcStr = sRef & sRepStr & sSaki

            nIdx = Len(sRef) + Len(sRepStr) + 1
            nCnt = nCnt + 1
            nIdx = InStr(nIdx, sSrcStr, sFndStr)
        Loop

        Repl_Str = nCnt
    End Function
    ''' <summary>
    ''' Linear scan that returns the first index whose entry equals str, ignoring case, or -1;
    ''' passing "" finds the first free slot.
    ''' </summary>
    Private Function searchStr(ByRef hairetu() As String, ByRef str As String) As Short
        Dim i As Short
        For i = 0 To UBound(hairetu)
            If LCase(hairetu(i)) = LCase(str) Then
                searchStr = i : Exit Function
            End If
        Next
        searchStr = -1
    End Function
    ''' <summary>
    ''' Allocates a slot only when the name does not already resolve through toAZ, so a repeated,
    ''' global or constant name keeps its existing mapping and no error is raised.
    ''' </summary>
    Private Sub def(ByRef newhensuu As String)
        Dim index As Short
        ' Variables declared inside the Timer_Event and Port_Event routines go to the separate
        ' interrupt pool instead of the standard one.
        If groutine = "Timer_Event" Or groutine = "Port_Event" Then
            If toAZ(newhensuu) = "no" Then
                index = searchStr(ListHensuuIH, "")
                If index = -1 Then MsgBox("interrupt variable over!") : Exit Sub
                If InStr(newhensuu, "::") = 0 Then
                    ListHensuuIH(index) = groutine + "::" + newhensuu
                Else
                    ListHensuuIH(index) = newhensuu
                End If
            End If
        Else
            If toAZ(newhensuu) = "no" Then
                index = searchStr(ListHensuuH, "")
                If index = -1 Then MsgBox("standard variable over!") : Exit Sub
                If InStr(newhensuu, "::") = 0 Then
                    ListHensuuH(index) = groutine + "::" + newhensuu
                Else
                    ListHensuuH(index) = newhensuu
                End If
            End If
        End If
    End Sub
    'hensuu->A..Z,C0..C9
    Private Function toAZ(ByRef hensuu As String) As String
        Dim index As Short
        Dim HnewH As String
        If InStr(hensuu, "::") = 0 Then
            HnewH = groutine + "::" + hensuu
        Else
            HnewH = hensuu
        End If
        index = searchStr(ListHensuuH, HnewH)
        If index <> -1 Then toAZ = ListHensuu(index) : Exit Function
        index = searchStr(ListHensuuIH, HnewH)
        If index <> -1 Then toAZ = ListHensuuI(index) : Exit Function
        index = searchStr(ListHensuuCH, HnewH)
        If index <> -1 Then toAZ = ListHensuuC(index) : Exit Function
        HnewH = "global::" + hensuu
        index = searchStr(ListHensuuH, HnewH)
        If index <> -1 Then toAZ = ListHensuu(index) : Exit Function
        index = searchStr(ListHensuuIH, HnewH)
        If index <> -1 Then toAZ = ListHensuuI(index) : Exit Function
        index = searchStr(ListHensuuCH, HnewH)
        If index <> -1 Then toAZ = ListHensuuC(index) : Exit Function
        toAZ = "no"
    End Function
    ''' <summary>
    ''' Frees the slot by blanking its name; only the qualified form is searched, so an unqualified
    ''' global name is not found from another routine. Blanking a constant entry removes that
    ''' mapping until ListH_Initialize runs again.
    ''' </summary>
    Private Sub destroy(ByRef hensuu As String)
        Dim index As Short
        Dim HnewH As String
        If InStr(hensuu, "::") = 0 Then
            HnewH = groutine + "::" + hensuu
        Else
            HnewH = hensuu
        End If
        index = searchStr(ListHensuuH, HnewH)
        If index <> -1 Then ListHensuuH(index) = "" : Exit Sub
        index = searchStr(ListHensuuIH, HnewH)
        If index <> -1 Then ListHensuuIH(index) = "" : Exit Sub
        index = searchStr(ListHensuuCH, HnewH)
        If index <> -1 Then ListHensuuCH(index) = "" : Exit Sub
        MsgBox("destroy error,no variable")
    End Sub
    Private Sub destroyw(ByRef routine As String)
        Dim i As Short
        ' This loop bounds by ListHensuu but indexes ListHensuuH, so the two arrays must have the
        ' same size.
        For i = 0 To UBound(ListHensuu)
            ' Clears every slot whose name part starts with "_", such as the "_hiki" temporary:
            ' for "main::_t" InStr gives 5 and the character at 7 is "_". An empty slot gives
            ' InStr 0 and Mid at 2 returns "", so it stays free.
            If Mid(ListHensuuH(i), InStr(1, ListHensuuH(i), "::") + 2, 1) = "_" Then ListHensuuH(i) = ""
        Next
        For i = 0 To UBound(ListHensuuI)
            If Mid(ListHensuuIH(i), InStr(1, ListHensuuIH(i), "::") + 2, 1) = "_" Then ListHensuuIH(i) = ""
        Next
    End Sub
    Private Sub defLabel(ByRef newlabel As String)
        Dim index As Short
        ' Defining a label that already exists is a silent no-op and leaves its address alone.
        If searchStr(ListLabelH, newlabel) <> -1 Then Exit Sub
        index = searchStr(ListLabelH, "")
        If index = -1 Then MsgBox("label over!") : Exit Sub
        ListLabelH(index) = newlabel
    End Sub
    ''' <summary>
    ''' Creates the label if it is new, otherwise only overwrites its address.
    ''' </summary>
    Private Sub defLabeladd(ByRef newlabel As String, ByRef newadd As String)
        Dim index As Short
        index = searchStr(ListLabelH, newlabel)
        If index = -1 Then
            index = searchStr(ListLabelH, "")
            If index = -1 Then MsgBox("label over!") : Exit Sub
            ListLabelH(index) = newlabel
            ListLabelA(index) = newadd
        Else
            ListLabelA(index) = newadd
        End If
    End Sub
    Private Function toLabel(ByRef label As String) As String
        Dim index As Short
        index = searchStr(ListLabelH, label)
        If index = -1 Then toLabel = "no" : Exit Function
        toLabel = ListLabel(index)
    End Function
    ''' <summary>
    ''' A label defined through defLabel without an address returns "" here, not "no".
    ''' </summary>
    Private Function toLabelAdd(ByRef label As String) As String
        Dim index As Short
        index = searchStr(ListLabelH, label)
        If index = -1 Then toLabelAdd = "no" : Exit Function
        toLabelAdd = ListLabelA(index)
    End Function
    ''' <summary>
    ''' Reverse lookup giving the source label placed at an address, compared as text.
    ''' </summary>
    Private Function isAdd(ByRef add As String) As String
        Dim index As Short
        index = searchStr(ListLabelA, add)
        If index = -1 Then isAdd = "no" : Exit Function
        isAdd = ListLabelH(index)
    End Function
    Private Sub destroyLabel(ByRef label As String)
        Dim index As Short
        index = searchStr(ListLabelH, label)
        If index = -1 Then MsgBox("destroy error,no label!") : Exit Sub
        ListLabelH(index) = ""
        ListLabelA(index) = ""
    End Sub
    Private Sub defRoutine(ByRef newRoutine As String)
        Dim index As Short
        If searchStr(ListRoutine, newRoutine) <> -1 Then MsgBox("routine exist!") : Exit Sub
        index = searchStr(ListRoutine, "")
        If index = -1 Then MsgBox("routine over!") : Exit Sub
        ListRoutine(index) = newRoutine
    End Sub
    ''' <summary>
    ''' Inserts the routine if needed, otherwise replaces its comma-separated parameter list.
    ''' </summary>
    Private Function routineHiki(ByRef routine As String, ByRef hikisuu As String) As String
        Dim index As Short
        index = searchStr(ListRoutine, routine)
        If index = -1 Then
            index = searchStr(ListRoutine, "")
            If index = -1 Then MsgBox("routine over!") : Exit Function
            ListRoutine(index) = routine
            ListRoutineH(index) = hikisuu
        Else : ListRoutineH(index) = hikisuu
        End If
    End Function
    Private Function toHiki(ByRef routine As String) As String
        Dim index As Short
        index = searchStr(ListRoutine, routine)
        If index = -1 Then toHiki = "no" : Exit Function
        toHiki = ListRoutineH(index)
    End Function
    ''' <summary>
    ''' Comparison here is exact and case-sensitive, unlike searchStr. An unknown routine makes
    ''' toHiki return "no", which splits to the single entry "no".
    ''' </summary>
    Private Function isHiki(ByRef hikisuu As String, ByRef routine As String) As Boolean
        If toHiki(routine) <> "" Then
            Dim index As Short
            Dim HS() As String
            HS = Split(toHiki(routine), ",")
            For index = 0 To UBound(HS)
                If hikisuu = HS(index) Then isHiki = True : Exit Function
            Next
            isHiki = False
        Else
            isHiki = False
        End If
    End Function
    ''' <summary>
    ''' Returns the stored spelling, which may differ in case from the argument.
    ''' </summary>
    Private Function isRoutine(ByRef routine As String) As String
        Dim index As Short
        index = searchStr(ListRoutine, routine)
        If index = -1 Then isRoutine = "no" : Exit Function
        isRoutine = ListRoutine(index)
    End Function
    Private Sub code_opecode(ByRef code As String)
        ' Takes up to 17 comma-separated hex bytes: "3E, 0A" yields &H3E and &H0A with a count of
        ' 2.
        Dim seisuu() As Byte = New Byte(16) {}
        Dim hassei As Short
        Dim j As Short
        Dim HS() As String : HS = Split(code, ",")
        For j = 0 To UBound(HS)
            seisuu(j) = Val("&h" & Trim(HS(j)))
        Next
        hassei = UBound(HS) + 1
        code_print(seisuu, hassei)
    End Sub
    'address計算
    Private Function code_hiki2(ByRef hs() As String, ByRef index As Short) As String
        Dim code(1) As Byte
        Dim exc As String
        Dim datai As Short
        exc = code_siki(Trim(hs(index)))
        If exc = "code_siki_error" Then code_hiki2 = "code_hiki2_error" : Exit Function
        If toAZ(exc) = "no" Then
            ' A constant such as 300 gives 44 then 1.
            code(0) = Val(exc) Mod 256
            code(1) = Val(exc) \ 256
            datai = 2 : code_print(code, datai)
        Else
            ' For a variable, the high byte is computed at run time into the temporary "_hiki"
            ' (value then divided by 256), and the operand becomes the slot characters of the
            ' variable and of "_hiki". def must come before toAZ("_hiki") resolves it, and destroy
            ' frees the slot afterwards.
            def("_hiki") : code_enzanh("_hiki", exc, "=")
            code_enzan("_hiki", 256, "/")
            code(0) = Asc(toAZ(exc))
            code(1) = Asc(toAZ("_hiki"))
            datai = 2 : code_printh(code, datai)
            destroy("_hiki")
        End If
        code_hiki2 = "OK"
    End Function
    'hiki 1 8bits
    Private Function code_hiki1(ByRef hs() As String, ByRef index As Short) As String
        Dim code() As Byte = New Byte(0) {}
        Dim exc As String
        Dim datai As Short
        exc = code_siki(Trim(hs(index)))
        If exc = "code_siki_error" Then code_hiki1 = "code_hiki1_error" : Exit Function
        If toAZ(exc) = "no" Then
            ' Only the low byte of a constant survives, so 300 is emitted as 44.
            code(0) = Val(exc) Mod 256
            datai = 1 : code_print(code, datai)
        Else
            ' A variable is emitted as the character code of its slot, such as 65 for "A".
            code(0) = Asc(toAZ(exc))
            datai = 1 : code_printh(code, datai)
        End If
        code_hiki1 = "OK"
    End Function
    'no default ti
    Private Function code_hiki1s(ByRef hs() As String, ByRef index As Short, ByRef defaultti As Short) As String
        Dim code() As Byte = New Byte(0) {}
        Dim datai As Short
        ' A missing or blank operand at this position is replaced by defaultti, so optional
        ' trailing operands may be left out.
        If UBound(hs) < index Then
            code(0) = defaultti : datai = 1 : code_print(code, datai)
        ElseIf Trim(hs(index)) = "" Then
            code(0) = defaultti : datai = 1 : code_print(code, datai)
        ElseIf code_hiki1(hs, index) = "code_hiki1_error" Then
            code_hiki1s = "code_hiki1s_error" : Exit Function
        End If
        code_hiki1s = "OK"
    End Function
    'lh no default ti
    Private Function code_hiki2s(ByRef hs() As String, ByRef index As Short, ByRef defaultti As Short) As String
        Dim code(1) As Byte
        Dim datai As Short
        If UBound(hs) < index Then
            ' The default is split low byte first, so 1000 is emitted as 232 then 3.
            code(0) = defaultti Mod 256
            code(1) = defaultti \ 256
            datai = 2 : code_print(code, datai)
        ElseIf Trim(hs(index)) = "" Then
            code(0) = defaultti Mod 256
            code(1) = defaultti \ 256
            datai = 2 : code_print(code, datai)
        ElseIf code_hiki2(hs, index) = "code_hiki2_error" Then
            code_hiki2s = "code_hiki2s_error" : Exit Function
        End If
        code_hiki2s = "OK"
    End Function
End Class
