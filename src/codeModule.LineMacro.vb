' Turns one panel line, the steps of icfPanel.line(dan), into a generated display script and a
' packed image buffer. It compiles the script and, when it compiles and fits, registers both
' through the GU calls at the end. storelinePmacroOut first reads one .laf action file per step
' action into parallel arrays indexed through a dictionary. It then renders each step's bitmap or
' text into the buffer at 256-byte-aligned offsets, recording each step's offset and its width in
' 16-dot columns. Those numbers and the .laf lines are spliced into the script: a main loop
' calling one action subroutine per step, fixed action and fade subroutines, and one RGBn..RGBENDn
' Data table per action; GU.bmpFrombufP links rendering, emitted offsets and bank writes, so the
' order render, emit, compile, write matters.
Partial Module codeModule

    ''' <summary>
    ''' dan selects the panel line and later becomes GU.moduleAdd at registration. direction "V" or
    ''' "H" forces vertical or horizontal text for every {INPUTTEXT} step, and any other value keeps
    ''' each step's own fontVertical. Every path ends with a False result, including compile failure
    ''' and the size check, so the outcome shows only in the message boxes and in Form1.Statusmes.
    ''' </summary>
    Public Function storelinePmacroOut(ByVal dan As Integer, ByVal direction As String) As Boolean
        Dim i As Integer
        ' Maps each stepAction value to its index in actionLine, msgspeedLine and actMacro. The
        ' same index becomes the n in the emitted RGBn and RGBENDn labels, and lookups return
        ' Object values used directly as array indexes.
        Dim actConvert As Object

        ' The three arrays are parallel: entry k holds the first line, the second line and the
        ' remaining lines of the k-th .laf file read, and they grow together through ReDim
        ' Preserve as actNum advances.
        Dim actionLine() As String
        Dim msgspeedLine() As String
        Dim actMacro() As String
        Dim actNum As Integer = 0
        actConvert = CreateObject("Scripting.Dictionary")
        'アクションタイプごとのマクロがあるか調べる
        For i = 0 To icfPanel.line(dan).stepNum - 1
            ' Reading an absent key from a Scripting.Dictionary adds it with an empty value, which
            ' compares equal to 0, so this test is true for an action seen for the first time; it
            ' is also true for an action already stored under index 0. Whenever the test is true,
            ' the action's .laf file is read and the key is set to the current actNum.
            If actConvert(icfPanel.line(dan).stepmessage(i).stepAction) = 0 Then
                actConvert(icfPanel.line(dan).stepmessage(i).stepAction) = actNum
                ' The path is built from actDir, a fixed line subfolder and the lafDir entry for
                ' the action. A missing file makes the StreamReader constructor throw, and nothing
                ' in this method catches it.
                Dim fileName As String = actDir & "\line\" & lafDir(icfPanel.line(dan).stepmessage(i).stepAction) & ".laf"
                ' The .laf files are read as Shift_JIS text. Using releases the reader even if a
                ' read throws, and the explicit Close inside the block releases it on the normal
                ' path.
                Using sr As New System.IO.StreamReader(fileName, System.Text.Encoding.GetEncoding("Shift_JIS"))
                    ReDim Preserve actionLine(actNum)      'actionタイプの数だけREDIM
                    actionLine(actNum) = sr.ReadLine

                    ReDim Preserve msgspeedLine(actNum)
                    msgspeedLine(actNum) = sr.ReadLine
                    ' Every line after the second is kept and later becomes one Data statement in
                    ' the RGBn table, in file order.
                    Do While Not sr.EndOfStream
                        ReDim Preserve actMacro(actNum)
                        ' The separator is added only between lines, never before the first one,
                        ' so Split on CRLF later returns one element per kept file line.
                        If actMacro(actNum) <> "" Then actMacro(actNum) = actMacro(actNum) & vbCrLf
                        actMacro(actNum) = actMacro(actNum) & sr.ReadLine       'アクションマクロ
                    Loop

                    ' actNum counts the files read so far and doubles as the next free index.
                    ' After the loop it is the number of RGB tables to emit.
                    actNum += 1     'usedActionNum,目的のアクションタイプが使われているインデックスを出す
                    sr.Close()
                End Using
            End If
        Next


        ' Holds the bytes for one step at a time. Each step's array is handed to printBmpFrombufP
        ' before the next step replaces it.
        Dim bmpFrom() As Byte        'VRAM転送データ配列,取り出したグラフデータをscript上に貼り付けた。
        Dim mImage As Image
        Dim bitmapWidth As Long = 0   'プレビューターンのイメージの幅
        Dim bitmapHeight As Long = 32       'プレビューターンのイメージの高さ
        ' Width in dots of the rendered step; it is used only to derive stepColumnNum.
        Dim stepDotX As Long
        'bmpFrombufp整列
        GU.bmpFrombufP = 0
        ' stepFromAddress is each step's image position in 256-byte units, and stepColumnNum is
        ' its width in 16-dot columns. Both are indexed by step rather than by action, because
        ' steps sharing an action still have their own images. With stepNum 0 these are empty
        ' arrays, and every step loop below runs zero times.
        Dim stepFromAddress(icfPanel.line(dan).stepNum - 1) As Long
        Dim stepColumnNum(icfPanel.line(dan).stepNum - 1) As Integer
        For i = 0 To icfPanel.line(dan).stepNum - 1

            ' A step whose bmpFile equals the "inputtext" resource string is a text step. Any
            ' other value is looked up in bmpDir and loaded from imageDir as a .bmp file.
            If Not (icfPanel.line(dan).stepmessage(i).bmpFile = My.Resources.ResourceManager.GetString("inputtext")) Then
                '文字列でない場合、画像
                If LCase(Left(actionLine(actConvert(icfPanel.line(dan).stepmessage(i).stepAction)), 4)) = "wait" Then     'Static text ?
                    ' Wait actions render one frame of GU.moduleDotX by GU.moduleDotY, matching
                    ' the single CopyBmp of moduleDotX width in the wait subroutines.
                    bmpFrom = GU.bitmapToBmpH(GU.BmpFileToBitmapFrame(imageDir & bmpDir(icfPanel.line(dan).stepmessage(i).bmpFile).ToString & ".bmp", False), GU.moduleDotX, GU.moduleDotY)     '１色ずつスクロール
                    ' For wait steps the width is the frame width, so the column count depends
                    ' only on GU.moduleDotX and not on the source image.
                    stepDotX = GU.moduleDotX
                Else
                    ' Scrolling actions keep the image's own width, so a wider image yields more
                    ' columns and therefore more scroll passes.
                    mImage = GU.BmpFileToBitmap32fit(imageDir & bmpDir(icfPanel.line(dan).stepmessage(i).bmpFile).ToString & ".bmp", False)
                    stepDotX = mImage.Width
                    bmpFrom = GU.bitmapToBmpH(mImage, mImage.Width, mImage.Height)      '24ビットカラーを3残し以外0にする。
                End If
            Else                                    '{INPUTTEXT}だったら
                Dim mText As String = icfPanel.line(dan).stepmessage(i).text
                ' An empty text is replaced by a single space, so the step is rendered from a
                ' one-space string instead of an empty one.
                If mText = "" Then mText = " "
                Dim fontVertical As Boolean
                ' direction overrides the per-step font orientation: "V" forces vertical, "H"
                ' forces horizontal, and any other string keeps the step's own fontVertical.
                Select Case direction
                    Case "V"                      'カラム？
                        fontVertical = True
                    Case "H"
                        fontVertical = False
                    Case Else
                        fontVertical = icfPanel.line(dan).stepmessage(i).fontVertical
                End Select
                ' This is the same frame-or-fit split as for image steps, applied to rendered
                ' text.
                If LCase(Left(actionLine(actConvert(icfPanel.line(dan).stepmessage(i).stepAction)), 4)) = "wait" Then     'Static text ?
                    bmpFrom = GU.bitmapToBmpH(GU.TextToBitmapFrame(mText, icfPanel.line(dan).stepmessage(i).font, fontVertical, False), GU.moduleDotX, GU.moduleDotY)     '１色ずつスクロール
                    stepDotX = GU.moduleDotX
                Else
                    mImage = GU.TextToBitmap32fit(mText, icfPanel.line(dan).stepmessage(i).font, fontVertical, False)
                    stepDotX = mImage.Width
                    bmpFrom = GU.bitmapToBmpH(mImage, mImage.Width, mImage.Height)      '24ビットカラーを3残し以外0にする。
                End If
            End If

            ' Each step starts at the next 256-byte boundary at or after the current end of data.
            ' Example: with the data ending at 300, (300 - 1) \ 256 + 1 = 2, so the step goes to 2
            ' * 256 = 512. With the data ending exactly at 256 the result is 1, so nothing is
            ' skipped. An empty buffer starts the first step at 0.
            If GU.bmpFrombufP = 0 Then
                stepFromAddress(i) = 0                  '画像配置ポインター　0
            Else
                stepFromAddress(i) = (GU.bmpFrombufP - 1) \ 256 + 1                  '画像配置ポインター　256の倍数で申告なのでカット。
            End If
            ' Writes this step's bytes at the aligned byte offset. The code then reads
            ' GU.bmpFrombufP as the end of the collected data, both for the next step's offset and
            ' for the bank writes at registration.
            GU.printBmpFrombufP(stepFromAddress(i) * 256, UBound(bmpFrom) + 1, bmpFrom)                                  '集合データの最後に追加
            ' The width is rounded up to whole 16-dot columns: 100 dots gives 99 \ 16 + 1 = 7,
            ' exactly 16 gives 1, and 17 gives 2. For scroll actions this value becomes actCount
            ' in the script.
            stepColumnNum(i) = (stepDotX - 1) \ 16 + 1
        Next i
        'bmpFromの末尾
        GU.bmpFrombufP = (GU.bmpFrombufP - 1) \ 256 + 1
        GU.bmpFrombufP *= 256
        ' FromRate only ever grows here, keeping the largest rounded buffer size seen across
        ' calls.
        If CommonModule.FromRate < GU.bmpFrombufP Then CommonModule.FromRate = GU.bmpFrombufP   '使用した画面の最大値を書き込む(ユーザー登録が可能な位置を判別し、警告メッセージを出すため)

        '表示テンプレートの印刷作業

        GU.source = ""

        ' Script text is accumulated line by line through GU.addSourceCr after GU.source is
        ' cleared, so this call's output replaces any earlier one. This header block becomes
        ' comment text in the generated script.
        GU.addSourceCr("'*******************************************************")
        GU.addSourceCr("'テンプレート１：メインループの処理を繰り返しながら、")
        GU.addSourceCr("'　　　　　　　　受信ポートへの受信があると終了する。")
        GU.addSourceCr("'*******************************************************")
        GU.addSourceCr("' タイトル：")
        GU.addSourceCr("' 作成：")
        GU.addSourceCr("' コンパイラバージョン：")
        GU.addSourceCr("' 表示モジュール：GUxxxXxxx-3xxx (F301B210)")
        GU.addSourceCr("'-------------------------------------------------------")
        GU.addSourceCr("' 版数履歴;")
        GU.addSourceCr("' バージョン     日付            備考")
        GU.addSourceCr("' 1.00           2003/xx/xx  初版")
        GU.addSourceCr("'")
        GU.addSourceCr("'*******************************************************")
        GU.addSourceCr("")

        GU.addSourceCr("'-------------------------------------------------------")
        GU.addSourceCr("'グローバル変数の初期化（宣言）")
        ' Every script variable used by the generated subroutines is set to 0 before Start runs.
        ' The action subroutines receive the table pointer, counts and speed through these shared
        ' globals, not through parameters.
        GU.addSourceCr(" w = 0")
        GU.addSourceCr(" mp = 0")
        GU.addSourceCr(" rgbAdd = 0")
        GU.addSourceCr(" rgbendAdd = 0")
        GU.addSourceCr(" actCount = 0")
        GU.addSourceCr(" actMax = 0")
        GU.addSourceCr(" speed = 0")
        GU.addSourceCr(" C = 0")
        GU.addSourceCr(" p = 0")
        GU.addSourceCr(" R = 0")
        GU.addSourceCr(" G = 0")
        GU.addSourceCr(" B = 0")
        GU.addSourceCr(" FromBk = 0")
        GU.addSourceCr(" stopCode = 0")      '割り込み受信

        GU.addSourceCr(" ")
        GU.addSourceCr("")
        GU.addSourceCr("'-------------------------------------------------------")
        GU.addSourceCr("'メインルーチン")
        GU.addSourceCr("Sub Start()")
        ' With chimeMode on, Start reads VPeek(&H0000) into mp and sets Com to &H30 when it reads
        ' 0. With chimeMode off, this block is left out of the script entirely.
        If My.Settings.chimeMode Then
            GU.addSourceCr("    'スリープON/OFF割込みからの復帰の印をみて、")
            GU.addSourceCr("    mp = VPeek( &H0000)")
            GU.addSourceCr("    If mp = 0 Then")
            GU.addSourceCr(vbTab & "    Com = &H30")
            GU.addSourceCr("    End If")
        End If
        GU.addSourceCr("")
        ' The screen is cleared once before the loop. MAINLP is where the script jumps back to
        ' after the last step, so this clear is not repeated.
        GU.addSourceCr(" ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr(" ")
        GU.addSourceCr("MAINLP:")     'ＬＯＯＰの設定
        ' Emits one block per step, in step order. Each block loads the step's table bounds and
        ' image position into globals and then calls the action named in the .laf file. The called
        ' subroutine therefore finds everything it needs in mp, rgbendAdd, FromBk, actCount, p and
        ' speed.
        For i = 0 To icfPanel.line(dan).stepNum - 1
            ' j is the action's table index, so steps that share an action also share RGBj and
            ' RGBENDj.
            Dim j As Integer = actConvert(icfPanel.line(dan).stepmessage(i).stepAction)
            ' mp starts each step at the action's table start, and rgbendAdd marks the table's end
            ' label. Both are labels resolved when the script is compiled.
            GU.addSourceCr(" mp = RGB" & j)
            GU.addSourceCr(" rgbendAdd = RGBEND" & j)
            ' FromBk is 256 plus the step's position in 256-byte units. Example: a step stored at
            ' byte 512 has stepFromAddress 2 and gets FromBk = 258.
            GU.addSourceCr(" FromBk = " & 256 + stepFromAddress(i))
            ' For wait actions the action line must hold at least two space-separated tokens: the
            ' call name and a number for p. Split with no delimiter splits on spaces, and a line
            ' with only one token makes actMacroSplit(1) throw IndexOutOfRangeException.
            If LCase(Left(actionLine(j), 4)) = "wait" Then
                Dim actMacroSplit() As String = Split(actionLine(j))
                ' For wait actions, actCount and speed both come from the .laf second line. The
                ' wait subroutines use actCount as the number of colour entries to show.
                GU.addSourceCr(" actCount = " & msgspeedLine(j))
                ' p carries the number from the action line into the wait subroutine. There p Mod
                ' 16 picks the entrance effect, and Fadeout later uses p / 16 for the exit.
                GU.addSourceCr(" p = " & actMacroSplit(1))
                GU.addSourceCr(" speed = " & msgspeedLine(j))
                ' Only the call name is emitted here, because the number after it already went
                ' into p.
                GU.addSourceCr(" " & actMacroSplit(0))
                ' Two fixed Data lines follow the call in both branches. The pair in the scroll
                ' branch differs from this one only in the last two bytes of the second line.
                GU.addSourceCr(vbTab & "Data &h43,&H23,&H39,&h3D,&H00,&h00,&H0C,&H00")
                GU.addSourceCr(vbTab & "Data &h43,&H23,&H25,&h3D,&H00,&h00,&HC8,&HFF")
                GU.addSourceCr("    End")
            Else
                ''Actionマクロでなければ、数字の蓄積データを書き込む。
                GU.addSourceCr(" actCount = " & stepColumnNum(i))
                ' Scroll actions get actCount from the image's column count, so the scroll length
                ' follows the rendered width.
                GU.addSourceCr(" speed = " & msgspeedLine(j))
                ' The entire action line, including anything after the call name, is emitted as
                ' the call.
                GU.addSourceCr(" " & actionLine(j))
                GU.addSourceCr(vbTab & "Data &h43,&H23,&H39,&h3D,&H00,&h00,&H0C,&H00")
                GU.addSourceCr(vbTab & "Data &h43,&H23,&H25,&h3D,&H00,&h00,&HCE,&HFF")
                GU.addSourceCr("    End")
            End If
            GU.addSourceCr(" ")
        Next i

        ' A stop code of 2 or more is acted on only here, after the last step has run. A code of 0
        ' ends at once inside the action loops, and 1 ends when the current action finishes.
        GU.addSourceCr(" If stopCode >= 2 Then")
        GU.addSourceCr("     ClearScreen")
        GU.addSourceCr("     'Print ""END2""")
        GU.addSourceCr("     End")
        GU.addSourceCr(" End If")
        GU.addSourceCr(" ")
        GU.addSourceCr(" GoTo MAINLP")
        GU.addSourceCr("End Sub")

        GU.addSourceCr("")
        GU.addSourceCr("'スクロール頁アクション")
        ' This is the generated page scroll subroutine. It copies the step's image strip by strip
        ' and scrolls, and it changes the colour from the action's table each time the current
        ' hold count runs out. The three speed cases differ only in how far each pass moves.
        GU.addSourceCr("Sub ScrollPageAction()")

        ' In step mode the subroutine waits at entry while Port9 reads 0. Inside the loop it
        ' clears the screen and returns as soon as Port9 reads 0 again.
        If My.Settings.stepMode Then
            GU.addSourceCr("ScrollPageActionLp:")
            GU.addSourceCr("    If Port9 = 0 Then")
            GU.addSourceCr("        GoTo ScrollPageActionLp")
            GU.addSourceCr("    End If")
            GU.addSourceCr(" ")
        End If

        ' rgbAdd remembers where this action's table starts, so the colour pointer can wrap back
        ' to it. p counts passes, and w is the hold remaining for the current colour; w = 0 makes
        ' the first pass load an entry.
        GU.addSourceCr(" rgbAdd = mp")
        GU.addSourceCr(" p = 0")
        GU.addSourceCr(" w = 0")
        ' The cursor column is the value of GU.moduleDotX at generation time, written into the
        ' script as a literal.
        GU.addSourceCr(" Cursor " & GU.moduleDotX & ",0")
        GU.addSourceCr("")
        ' speed is the .laf second line set in MAINLP. Only 1, 2 and 3 have cases.
        GU.addSourceCr(" Select Case speed")
        GU.addSourceCr("     Case 1")
        ' Pass counts scale inversely with the strip size: 8, 4 or 2 passes per column with
        ' offsets advancing 8, 16 or 32. Every speed therefore ends at the same total of 64 per
        ' column. Example: 7 columns at speed 2 give actMax 28, and the last pass copies from 16 *
        ' 27 = 432.
        GU.addSourceCr("         actMax = actCount * 8")

        ' Each speed case has its own label. The loop leaves only through End or Exit Sub.
        GU.addSourceCr("scrollLp1:")
        GU.addSourceCr("         ' 終了判定")
        GU.addSourceCr("         '受信バッファに何か入れば、")
        ' Every loop handles stops the same way. The first time the receive count is non-zero, Com
        ' is latched into stopCode, and later data is ignored. A latched 0 clears and ends at
        ' once; 1 ends once this action reaches its last pass; 2 or more is left for MAINLP.
        GU.addSourceCr("         If RecCount <> 0 Then")
        GU.addSourceCr("             If stopCode = 0 Then")
        GU.addSourceCr("                 stopCode = Com")
        GU.addSourceCr("                 If stopCode = 0 Then")
        GU.addSourceCr("                     ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("                     'Print ""END0""    '終了画面を表示")
        GU.addSourceCr("                     End")
        GU.addSourceCr("                 End If")
        GU.addSourceCr("             End If")
        GU.addSourceCr("         End If")
        GU.addSourceCr(" ")
        ' The source offset 8 * p moves one strip further through the image at FromBk on each
        ' pass.
        GU.addSourceCr("         CopyBmp FRom,FromBk,8 * p,2,4,4 '低速")
        GU.addSourceCr("         Scroll 4 * 1,2 / 1,1            '低速")
        GU.addSourceCr("         p = p + 1")
        ' After actMax passes the subroutine returns to MAINLP, except that stopCode 1 ends the
        ' script here.
        GU.addSourceCr("         If p >= actMax Then")
        GU.addSourceCr("             If stopCode = 1 Then")
        GU.addSourceCr("                 ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("                 'Print ""END1""    '終了画面を表示")
        GU.addSourceCr("                 End")
        GU.addSourceCr("             End If")
        GU.addSourceCr("             Exit Sub")
        GU.addSourceCr("         End If")
        GU.addSourceCr("")
        ' The Port9 check comes after the pass-count check, so a finished action returns normally
        ' even when Port9 reads 0.
        If My.Settings.stepMode Then
            GU.addSourceCr(" If Port9 = 0 Then")
            GU.addSourceCr("     ClearScreen '画面消去サブルーチンを呼ぶ")
            GU.addSourceCr("     Exit Sub")
            GU.addSourceCr(" End If")
            GU.addSourceCr(" ")
        End If

        ' When the hold reaches 0, the next table entry is sent: a fixed three-byte header, then
        ' the B, G and R bytes, then the entry's hold count is read. Page entries are therefore
        ' four bytes long.
        GU.addSourceCr("         If w = 0 Then")
        GU.addSourceCr("             Print &h1F,&h4C,&h81")           'bit0/1点灯　上段74ｵﾝ,下段123ｵﾝ
        GU.addSourceCr("             B = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             G = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             R = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             Print B,G,R")
        GU.addSourceCr("             w = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        ' When the pointer reaches RGBEND it wraps to rgbAdd, so the colours repeat for as long as
        ' the scroll runs. The wrap path jumps back after its own decrement, so w still drops
        ' exactly once per pass.
        GU.addSourceCr("             If mp = rgbendAdd Then")
        GU.addSourceCr("                 mp = rgbAdd")
        GU.addSourceCr("                 w = w - 1")
        GU.addSourceCr("                 GoTo scrollLp1")
        GU.addSourceCr("             End If")
        GU.addSourceCr("         End If")
        ' A colour whose hold byte is n therefore stays for n passes.
        GU.addSourceCr("         w = w - 1")
        GU.addSourceCr(" ")
        GU.addSourceCr("         GoTo scrollLp1")
        GU.addSourceCr(" ")
        ' Medium speed makes half as many passes as speed 1, each advancing 16.
        GU.addSourceCr("     Case 2")
        GU.addSourceCr("         actMax = actCount * 4")

        GU.addSourceCr("scrollLp2:")
        GU.addSourceCr("         ' 終了判定")
        GU.addSourceCr("         '受信バッファに何か入れば、")
        GU.addSourceCr("         If RecCount <> 0 Then")
        GU.addSourceCr("             If stopCode = 0 Then")
        GU.addSourceCr("                 stopCode = Com")
        GU.addSourceCr("                 If stopCode = 0 Then")
        GU.addSourceCr("                     ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("                     'Print ""END0""    '終了画面を表示")
        GU.addSourceCr("                     End")
        GU.addSourceCr("                 End If")
        GU.addSourceCr("             End If")
        GU.addSourceCr("         End If")
        GU.addSourceCr(" ")
        ' The strip offset 16 * p and the Scroll arguments are the only differences from speed 1.
        GU.addSourceCr("         CopyBmp FRom,FromBk,16 * p,4,4,4    '中速")
        GU.addSourceCr("         Scroll 4 * 2,4 / 2,1        '中速")
        GU.addSourceCr("         p = p + 1")
        GU.addSourceCr("         If p >= actMax Then")
        GU.addSourceCr("             If stopCode = 1 Then")
        GU.addSourceCr("                 ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("                 'Print ""END1""    '終了画面を表示")
        GU.addSourceCr("                 End")
        GU.addSourceCr("             End If")
        GU.addSourceCr("             Exit Sub")
        GU.addSourceCr("         End If")
        GU.addSourceCr("")
        If My.Settings.stepMode Then
            GU.addSourceCr(" If Port9 = 0 Then")
            GU.addSourceCr("     ClearScreen '画面消去サブルーチンを呼ぶ")
            GU.addSourceCr("     Exit Sub")
            GU.addSourceCr(" End If")
            GU.addSourceCr(" ")
        End If
        GU.addSourceCr("         If w = 0 Then")
        GU.addSourceCr("             Print &h1F,&h4C,&h81")           'bit0/1点灯　上段74ｵﾝ,下段123ｵﾝ
        GU.addSourceCr("             B = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             G = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             R = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             Print B,G,R")
        GU.addSourceCr("             w = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             If mp = rgbendAdd Then")
        GU.addSourceCr("                 mp = rgbAdd")
        GU.addSourceCr("                 w = w - 1")
        GU.addSourceCr("                 GoTo scrollLp2")
        GU.addSourceCr("             End If")
        GU.addSourceCr("         End If")
        GU.addSourceCr("         w = w - 1")
        GU.addSourceCr(" ")
        GU.addSourceCr("         GoTo scrollLp2")
        GU.addSourceCr(" ")
        ' Fast speed makes a quarter of the speed 1 passes, each advancing 32.
        GU.addSourceCr("     Case 3")
        GU.addSourceCr("         actMax = actCount * 2")

        GU.addSourceCr("scrollLp3:")
        GU.addSourceCr("         ' 終了判定")
        GU.addSourceCr("         '受信バッファに何か入れば、")
        GU.addSourceCr("         If RecCount <> 0 Then")
        GU.addSourceCr("             If stopCode = 0 Then")
        GU.addSourceCr("                 stopCode = Com")
        GU.addSourceCr("                 If stopCode = 0 Then")
        GU.addSourceCr("                     ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("                     'Print ""END0""    '終了画面を表示")
        GU.addSourceCr("                     End")
        GU.addSourceCr("                 End If")
        GU.addSourceCr("             End If")
        GU.addSourceCr("         End If")
        GU.addSourceCr(" ")
        GU.addSourceCr("         CopyBmp FRom,FromBk,32 * p,8,4,4    '高速")
        GU.addSourceCr("         Scroll 4 * 4,8 / 4,1            '高速")
        GU.addSourceCr("         p = p + 1")
        GU.addSourceCr("         If p >= actMax Then")
        GU.addSourceCr("             If stopCode = 1 Then")
        GU.addSourceCr("                 ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("                 'Print ""END1""    '終了画面を表示")
        GU.addSourceCr("                 End")
        GU.addSourceCr("             End If")
        GU.addSourceCr("             Exit Sub")
        GU.addSourceCr("         End If")
        GU.addSourceCr("")
        If My.Settings.stepMode Then
            GU.addSourceCr(" If Port9 = 0 Then")
            GU.addSourceCr("     ClearScreen '画面消去サブルーチンを呼ぶ")
            GU.addSourceCr("     Exit Sub")
            GU.addSourceCr(" End If")
            GU.addSourceCr(" ")
        End If
        GU.addSourceCr("         If w = 0 Then")
        GU.addSourceCr("             Print &h1F,&h4C,&h81")           'bit0/1点灯　上段74ｵﾝ,下段123ｵﾝ
        GU.addSourceCr("             B = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             G = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             R = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             Print B,G,R")
        GU.addSourceCr("             w = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             If mp = rgbendAdd Then")
        GU.addSourceCr("                 mp = rgbAdd")
        GU.addSourceCr("                 w = w - 1")
        GU.addSourceCr("                 GoTo scrollLp3")
        GU.addSourceCr("             End If")
        GU.addSourceCr("         End If")
        GU.addSourceCr("         w = w - 1")
        GU.addSourceCr(" ")
        GU.addSourceCr("         GoTo scrollLp3")
        GU.addSourceCr(" ")
        GU.addSourceCr(" End Select")
        GU.addSourceCr("End Sub  ")

        GU.addSourceCr("")
        GU.addSourceCr("'スクロールカラムアクション")
        ' This is the column version of the scroll subroutine. It keeps the same passes and stop
        ' handling, but each colour entry is five bytes, with an extra leading byte C before B, G
        ' and R, and it is sent after a four-byte header.
        GU.addSourceCr("Sub ScrollColumnAction()")

        If My.Settings.stepMode Then
            GU.addSourceCr("ScrollColumnActionLp:")
            GU.addSourceCr("    If Port9 = 0 Then")
            GU.addSourceCr("        GoTo ScrollColumnActionLp")
            GU.addSourceCr("    End If")
            GU.addSourceCr(" ")
        End If

        GU.addSourceCr(" rgbAdd = mp")
        GU.addSourceCr(" p = 0")
        GU.addSourceCr(" w = 0")
        GU.addSourceCr(" Cursor " & GU.moduleDotX & ",0")
        GU.addSourceCr("")
        GU.addSourceCr(" Select Case speed")
        GU.addSourceCr("     Case 1")
        GU.addSourceCr("         actMax = actCount * 8")

        GU.addSourceCr("scrollColumnLp1:")
        GU.addSourceCr("         ' 終了判定")
        GU.addSourceCr("         '受信バッファに何か入れば、")
        GU.addSourceCr("         If RecCount <> 0 Then")
        GU.addSourceCr("             If stopCode = 0 Then")
        GU.addSourceCr("                 stopCode = Com")
        GU.addSourceCr("                 If stopCode = 0 Then")
        GU.addSourceCr("                     ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("                     'Print ""END0""    '終了画面を表示")
        GU.addSourceCr("                     End")
        GU.addSourceCr("                 End If")
        GU.addSourceCr("             End If")
        GU.addSourceCr("         End If")
        GU.addSourceCr(" ")
        GU.addSourceCr("         CopyBmp FRom,   FromBk,8 * p,2,4,4  '低速")
        GU.addSourceCr("         Scroll 4 * 1,2 / 1,1            '低速")
        GU.addSourceCr("         p = p + 1")
        GU.addSourceCr("         If p >= actMax Then")
        GU.addSourceCr("             If stopCode = 1 Then")
        GU.addSourceCr("                 ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("                 'Print ""END1""    '終了画面を表示")
        GU.addSourceCr("                 End")
        GU.addSourceCr("             End If")
        GU.addSourceCr("             Exit Sub")
        GU.addSourceCr("         End If")
        GU.addSourceCr("")
        If My.Settings.stepMode Then
            GU.addSourceCr(" If Port9 = 0 Then")
            GU.addSourceCr("     ClearScreen '画面消去サブルーチンを呼ぶ")
            GU.addSourceCr("     Exit Sub")
            GU.addSourceCr(" End If")
            GU.addSourceCr(" ")
        End If
        GU.addSourceCr("         If w = 0 Then")
        ' The header has one byte more than in the page version, and C is sent ahead of the colour
        ' bytes.
        GU.addSourceCr("             Print &h1F,&h4C,&h91,&h1")       'bit0/1点灯　上段74ｵﾝ,下段123ｵﾝ
        GU.addSourceCr("             C = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             B = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             G = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             R = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        ' With C, B, G, R and the hold byte, each column entry advances mp by 5, so the table's
        ' byte count must line up with RGBEND for the equality test to wrap.
        GU.addSourceCr("             Print C,B,G,R")
        GU.addSourceCr("             w = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             If mp = rgbendAdd Then")
        GU.addSourceCr("                 mp = rgbAdd")
        GU.addSourceCr("                 w = w - 1")
        GU.addSourceCr("                 GoTo scrollColumnLp1")
        GU.addSourceCr("             End If")
        GU.addSourceCr("         End If")
        GU.addSourceCr("         w = w - 1")
        GU.addSourceCr(" ")
        GU.addSourceCr("         GoTo scrollColumnLp1")
        GU.addSourceCr(" ")
        GU.addSourceCr("     Case 2")
        GU.addSourceCr("         actMax = actCount * 4")

        GU.addSourceCr("scrollColumnLp2:")
        GU.addSourceCr("         ' 終了判定")
        GU.addSourceCr("         '受信バッファに何か入れば、")
        GU.addSourceCr("         If RecCount <> 0 Then")
        GU.addSourceCr("             If stopCode = 0 Then")
        GU.addSourceCr("                 stopCode = Com")
        GU.addSourceCr("                 If stopCode = 0 Then")
        GU.addSourceCr("                     ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("                     'Print ""END0""    '終了画面を表示")
        GU.addSourceCr("                     End")
        GU.addSourceCr("                 End If")
        GU.addSourceCr("             End If")
        GU.addSourceCr("         End If")
        GU.addSourceCr(" ")
        GU.addSourceCr("         CopyBmp FRom,FromBk,16 * p,4,4,4    '中速")
        GU.addSourceCr("         Scroll 4 * 2,4 / 2,1        '中速")
        GU.addSourceCr("         p = p + 1")
        GU.addSourceCr("         If p >= actMax Then")
        GU.addSourceCr("             If stopCode = 1 Then")
        GU.addSourceCr("                 ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("                 'Print ""END1""    '終了画面を表示")
        GU.addSourceCr("                 End")
        GU.addSourceCr("             End If")
        GU.addSourceCr("             Exit Sub")
        GU.addSourceCr("         End If")
        GU.addSourceCr("")
        If My.Settings.stepMode Then
            GU.addSourceCr(" If Port9 = 0 Then")
            GU.addSourceCr("     ClearScreen '画面消去サブルーチンを呼ぶ")
            GU.addSourceCr("     Exit Sub")
            GU.addSourceCr(" End If")
            GU.addSourceCr(" ")
        End If
        GU.addSourceCr("         If w = 0 Then")
        GU.addSourceCr("             Print &h1F,&h4C,&h91,&h1")       'bit0/1点灯　上段74ｵﾝ,下段123ｵﾝ
        GU.addSourceCr("             C = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             B = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             G = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             R = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             Print C,B,G,R")
        GU.addSourceCr("             w = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             If mp = rgbendAdd Then")
        GU.addSourceCr("                 mp = rgbAdd")
        GU.addSourceCr("                 w = w - 1")
        GU.addSourceCr("                 GoTo scrollColumnLp2")
        GU.addSourceCr("             End If")
        GU.addSourceCr("         End If")
        GU.addSourceCr("         w = w - 1")
        GU.addSourceCr(" ")
        GU.addSourceCr("         GoTo scrollColumnLp2")
        GU.addSourceCr(" ")
        GU.addSourceCr("     Case 3")
        GU.addSourceCr("         actMax = actCount * 2")

        GU.addSourceCr("scrollColumnLp3:")
        GU.addSourceCr("         ' 終了判定")
        GU.addSourceCr("         '受信バッファに何か入れば、")
        GU.addSourceCr("         If RecCount <> 0 Then")
        GU.addSourceCr("             If stopCode = 0 Then")
        GU.addSourceCr("                 stopCode = Com")
        GU.addSourceCr("                 If stopCode = 0 Then")
        GU.addSourceCr("                     ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("                     'Print ""END0""    '終了画面を表示")
        GU.addSourceCr("                     End")
        GU.addSourceCr("                 End If")
        GU.addSourceCr("             End If")
        GU.addSourceCr("         End If")
        GU.addSourceCr(" ")
        GU.addSourceCr("         CopyBmp FRom,FromBk,32 * p,8,4,4    '高速")
        GU.addSourceCr("         Scroll 4 * 4,8 / 4,1            '高速")
        GU.addSourceCr("         p = p + 1")
        GU.addSourceCr("         If p >= actMax Then")
        GU.addSourceCr("             If stopCode = 1 Then")
        GU.addSourceCr("                 ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("                 'Print ""END1""    '終了画面を表示")
        GU.addSourceCr("                 End")
        GU.addSourceCr("             End If")
        GU.addSourceCr("             Exit Sub")
        GU.addSourceCr("         End If")
        GU.addSourceCr("")
        If My.Settings.stepMode Then
            GU.addSourceCr(" If Port9 = 0 Then")
            GU.addSourceCr("     ClearScreen '画面消去サブルーチンを呼ぶ")
            GU.addSourceCr("     Exit Sub")
            GU.addSourceCr(" End If")
            GU.addSourceCr(" ")
        End If
        GU.addSourceCr("         If w = 0 Then")
        GU.addSourceCr("             Print &h1F,&h4C,&h91,&h1")       'bit0/1点灯　上段74ｵﾝ,下段123ｵﾝ
        GU.addSourceCr("             C = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             B = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             G = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             R = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             Print C,B,G,R")
        GU.addSourceCr("             w = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             If mp = rgbendAdd Then")
        GU.addSourceCr("                 mp = rgbAdd")
        GU.addSourceCr("                 w = w - 1")
        GU.addSourceCr("                 GoTo scrollColumnLp3")
        GU.addSourceCr("             End If")
        GU.addSourceCr("         End If")
        GU.addSourceCr("         w = w - 1")
        GU.addSourceCr(" ")
        GU.addSourceCr("         GoTo scrollColumnLp3")
        GU.addSourceCr(" ")
        GU.addSourceCr(" End Select")
        GU.addSourceCr("End Sub  ")

        GU.addSourceCr("")
        GU.addSourceCr("'ウェイト頁アクション")
        ' This is the generated wait subroutine for pages. It draws one frame from FromBk, shows
        ' it with the entrance chosen by p, then steps through actCount colour entries, holding
        ' each one, and leaves through Fadeout. The p value from MAINLP is saved on the stack
        ' while p is reused as the entry counter.
        GU.addSourceCr("Sub waitPageAction()")
        GU.addSourceCr(" ")
        If My.Settings.stepMode Then
            GU.addSourceCr("waitPageActionLp:")
            GU.addSourceCr("    If Port9 = 0 Then")
            GU.addSourceCr("        GoTo waitPageActionLp")
            GU.addSourceCr("    End If")
            GU.addSourceCr(" ")
        End If
        GU.addSourceCr(" 'まずは裏画面に描画")
        GU.addSourceCr(" Cursor " & GU.moduleDotX & ",0")
        ' One frame of GU.moduleDotX width is copied from offset 0 of the step's image, matching
        ' the frame size rendered for wait steps.
        GU.addSourceCr(" CopyBmp FRom,FromBk,0," & GU.moduleDotX & ",4,4")
        GU.addSourceCr(" ")
        GU.addSourceCr(" 'テキストのアクションをし、")
        ' Only the low four bits of p pick the entrance. Values 0 to 3 have cases, and 4 to 15
        ' have none. Example: p = 19 gives 19 Mod 16 = 3, the fade-in entrance.
        GU.addSourceCr(" Select Case (p Mod 16)")
        GU.addSourceCr("     Case 0")
        GU.addSourceCr("         Scroll " & GU.moduleDotX & " * 4,1")
        GU.addSourceCr("     Case 1")
        GU.addSourceCr("         Random 4," & GU.moduleDotX & " * 4")
        GU.addSourceCr("     Case 2")
        GU.addSourceCr("         Spring  ,," & GU.moduleDotX & " * 4")
        GU.addSourceCr("     Case 3")
        ' Case 3 starts from zero brightness and fades in, with w = &H81 as the header byte for
        ' ColorFade. The fade-in reads its entries from mp, which still points at the table start
        ' set in MAINLP.
        GU.addSourceCr("         Print &H1F,&H58,&H10    '輝度０％")
        GU.addSourceCr("         Scroll " & GU.moduleDotX & " * 4,1")
        GU.addSourceCr("         w = &H81")
        GU.addSourceCr("         fadein")
        GU.addSourceCr(" End Select")
        GU.addSourceCr(" ")
        GU.addSourceCr(" '以降はカラーのPAGEアクション")
        ' The action's p is kept on the stack until the colour loop ends, because Fadeout needs
        ' it.
        GU.addSourceCr(" Push p")
        GU.addSourceCr(" p = 0")
        GU.addSourceCr(" w = 0")
        ' rgbAdd is taken after any fade-in, so the colour loop wraps back to the entry after
        ' those the fade-in consumed, not to RGBn itself.
        GU.addSourceCr(" rgbAdd = mp")

        ' Each pass runs the stop check and the step-mode check, then either loads the next colour
        ' entry or sleeps and counts the hold down.
        GU.addSourceCr("waitPageLp:")
        GU.addSourceCr("")
        GU.addSourceCr(" ' 終了判定")
        GU.addSourceCr(" '受信バッファに何か入れば、")
        GU.addSourceCr(" If RecCount <> 0 Then")
        GU.addSourceCr("     If stopCode = 0 Then")
        GU.addSourceCr("         stopCode = Com")
        GU.addSourceCr("         If stopCode = 0 Then")
        GU.addSourceCr("             ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("             'Print ""END0""    '終了画面を表示")
        GU.addSourceCr("             End")
        GU.addSourceCr("         End If")
        GU.addSourceCr("     End If")
        GU.addSourceCr(" End If")
        GU.addSourceCr(" ")
        If My.Settings.stepMode Then
            GU.addSourceCr(" If Port9 = 0 Then")
            GU.addSourceCr("     ClearScreen '画面消去サブルーチンを呼ぶ")
            GU.addSourceCr("     Exit Sub")
            GU.addSourceCr(" End If")
            GU.addSourceCr(" ")
        End If
        GU.addSourceCr(" '保持時間が満期なら、")
        GU.addSourceCr(" If w = 0 Then")
        GU.addSourceCr(" ")
        GU.addSourceCr("     '色アクションの終端なら、")
        ' Once actCount entries have been shown and the last hold has expired, the subroutine
        ' finishes. stopCode 1 ends the script first; otherwise the saved p is restored for
        ' Fadeout, w is set to this variant's header byte, and control returns to MAINLP.
        GU.addSourceCr("     If p >= actCount Then")
        GU.addSourceCr("         If stopCode = 1 Then")
        GU.addSourceCr("             ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("             'Print ""END1""    '終了画面を表示")
        GU.addSourceCr("             End")
        GU.addSourceCr("         End If")
        ' Restores the p that was saved before the loop, so Fadeout sees the number from the .laf
        ' action line.
        GU.addSourceCr("         Pop p")
        GU.addSourceCr("         w = &H81")
        GU.addSourceCr("         fadeout")
        GU.addSourceCr("         Exit Sub")
        GU.addSourceCr("     End If")
        GU.addSourceCr("     ")
        GU.addSourceCr("     '次の色に変更し、")
        ' Each entry is four bytes (B, G, R and the hold), the same layout as the page scroll
        ' table.
        GU.addSourceCr("     Print &h1F,&h4C,&h81")
        GU.addSourceCr("     B = Peek( mp)")
        GU.addSourceCr("     mp = mp + 1")
        GU.addSourceCr("     G = Peek( mp)")
        GU.addSourceCr("     mp = mp + 1")
        GU.addSourceCr("     R = Peek( mp)")
        GU.addSourceCr("     mp = mp + 1")
        GU.addSourceCr("     Print B,G,R")
        GU.addSourceCr("     ")
        GU.addSourceCr("     'その色の保持時間をセットし、")
        ' The fourth byte of each entry is its hold count, read into w before the end-of-table
        ' check.
        GU.addSourceCr("     w = Peek( mp)")
        GU.addSourceCr("     mp = mp + 1")
        GU.addSourceCr("     ")
        GU.addSourceCr("     '色テーブルの末尾に至ったら、")
        ' Unlike the scroll loops, wrapping here does not decrement w; the hold is counted down
        ' only after Sleep.
        GU.addSourceCr("     If mp = rgbendAdd Then")
        GU.addSourceCr("         'ポインターを色テーブルの先頭にしておき、")
        GU.addSourceCr("         mp = rgbAdd")
        GU.addSourceCr("     End If")
        GU.addSourceCr("     ")
        GU.addSourceCr("     p = p + 1")
        GU.addSourceCr(" ")
        GU.addSourceCr("     '最速の0指定なら、")
        ' A hold of 0 moves straight on to the next entry without sleeping, so consecutive zero
        ' holds change colour without delay.
        GU.addSourceCr("     If w = 0 Then")
        GU.addSourceCr("         GoTo waitPageLp")
        GU.addSourceCr("     End If")
        GU.addSourceCr(" End If")
        GU.addSourceCr(" ")
        GU.addSourceCr(" '単位時間だけ待って、")
        ' Every other pass sleeps one unit and counts the hold down. An entry with hold 3
        ' therefore stays for three Sleep 1 calls before the next entry is loaded.
        GU.addSourceCr(" Sleep 1")
        GU.addSourceCr(" 'Print ""["",&h30 + w,""]""")
        GU.addSourceCr(" w = w - 1")
        GU.addSourceCr(" ")
        GU.addSourceCr(" GoTo waitPageLp")
        GU.addSourceCr(" ")
        GU.addSourceCr("End Sub")
        GU.addSourceCr("")
        GU.addSourceCr("'ウェイトカラムアクション")
        ' This is the column counterpart of waitPageAction, with the same flow. Entries are five
        ' bytes, and &H91 is the fade header byte, which ColorFade recognises as a column by its
        ' high four bits.
        GU.addSourceCr("Sub waitColumnAction()")
        GU.addSourceCr(" ")
        If My.Settings.stepMode Then
            GU.addSourceCr("waitColumnActionLp:")
            GU.addSourceCr("    If Port9 = 0 Then")
            GU.addSourceCr("        GoTo waitColumnActionLp")
            GU.addSourceCr("    End If")
            GU.addSourceCr(" ")
        End If
        GU.addSourceCr(" 'まずは裏画面に描画")
        GU.addSourceCr(" Cursor " & GU.moduleDotX & ",0")
        GU.addSourceCr(" CopyBmp FRom,FromBk,0," & GU.moduleDotX & ",4,4")
        GU.addSourceCr(" ")
        GU.addSourceCr(" 'テキストのアクションをし、")
        GU.addSourceCr(" Select Case (p Mod 16)")
        GU.addSourceCr("     Case 0")
        GU.addSourceCr("         Scroll " & GU.moduleDotX & " * 4,1")
        GU.addSourceCr("     Case 1")
        GU.addSourceCr("         Random ," & GU.moduleDotX & " * 4")
        GU.addSourceCr("     Case 2")
        GU.addSourceCr("         Spring  ,," & GU.moduleDotX & " * 4")
        GU.addSourceCr("     Case 3")
        GU.addSourceCr("         Print &H1F,&H58,&H10    '輝度０％")
        GU.addSourceCr("         Scroll " & GU.moduleDotX & " * 4,1")
        GU.addSourceCr("         w = &H91")
        GU.addSourceCr("         fadein")
        GU.addSourceCr(" End Select")
        GU.addSourceCr(" ")
        GU.addSourceCr(" '以降はカラーのPAGEアクション")
        GU.addSourceCr(" Push p")
        GU.addSourceCr(" p = 0")
        GU.addSourceCr(" w = 0")
        GU.addSourceCr(" rgbAdd = mp")

        GU.addSourceCr("waitColumnLp:")
        GU.addSourceCr("")
        GU.addSourceCr(" ' 終了判定")
        GU.addSourceCr(" '受信バッファに何か入れば、")
        GU.addSourceCr(" If RecCount <> 0 Then")
        GU.addSourceCr("     If stopCode = 0 Then")
        GU.addSourceCr("         stopCode = Com")
        GU.addSourceCr("         If stopCode = 0 Then")
        GU.addSourceCr("             ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("             'Print ""END0""    '終了画面を表示")
        GU.addSourceCr("             End")
        GU.addSourceCr("         End If")
        GU.addSourceCr("     End If")
        GU.addSourceCr(" End If")
        GU.addSourceCr(" ")
        If My.Settings.stepMode Then
            GU.addSourceCr(" If Port9 = 0 Then")
            GU.addSourceCr("     ClearScreen '画面消去サブルーチンを呼ぶ")
            GU.addSourceCr("     Exit Sub")
            GU.addSourceCr(" End If")
            GU.addSourceCr(" ")
        End If
        GU.addSourceCr(" '保持時間が満期なら、")
        GU.addSourceCr(" If w = 0 Then")
        GU.addSourceCr(" ")
        GU.addSourceCr("     '色アクションの終端なら、")
        GU.addSourceCr("     If p >= actCount Then")
        GU.addSourceCr("         If stopCode = 1 Then")
        GU.addSourceCr("             ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("             'Print ""END1""    '終了画面を表示")
        GU.addSourceCr("             End")
        GU.addSourceCr("         End If")
        GU.addSourceCr("         Pop p")
        GU.addSourceCr("         w = &H91")
        GU.addSourceCr("         fadeout")
        GU.addSourceCr("         Exit Sub")
        GU.addSourceCr("     End If")
        GU.addSourceCr("     ")
        GU.addSourceCr("     '次の色に変更し、")
        GU.addSourceCr("     Print &h1F,&h4C,&h91,&h1")
        GU.addSourceCr("     C = Peek( mp)")
        GU.addSourceCr("     mp = mp + 1")
        GU.addSourceCr("     B = Peek( mp)")
        GU.addSourceCr("     mp = mp + 1")
        GU.addSourceCr("     G = Peek( mp)")
        GU.addSourceCr("     mp = mp + 1")
        GU.addSourceCr("     R = Peek( mp)")
        GU.addSourceCr("     mp = mp + 1")
        GU.addSourceCr("     Print C,B,G,R")
        GU.addSourceCr("     ")
        GU.addSourceCr("     'その色の保持時間をセットし、")
        GU.addSourceCr("     w = Peek( mp)")
        GU.addSourceCr("     mp = mp + 1")
        GU.addSourceCr("     ")
        GU.addSourceCr("     '色テーブルの末尾に至ったら、")
        GU.addSourceCr("     If mp = rgbendAdd Then")
        GU.addSourceCr("         'ポインターを色テーブルの先頭にしておき、")
        GU.addSourceCr("         mp = rgbAdd")
        GU.addSourceCr("     End If")
        GU.addSourceCr("     ")
        GU.addSourceCr("     p = p + 1")
        GU.addSourceCr(" ")
        GU.addSourceCr("     '最速の0指定なら、")
        GU.addSourceCr("     If w = 0 Then")
        GU.addSourceCr("         GoTo waitColumnLp")
        GU.addSourceCr("     End If")
        GU.addSourceCr(" End If")
        GU.addSourceCr(" ")
        GU.addSourceCr(" '単位時間だけ待って、")
        GU.addSourceCr(" Sleep 1")
        GU.addSourceCr(" 'Print ""["",&h30 + w,""]""")
        GU.addSourceCr(" w = w - 1")
        GU.addSourceCr(" ")
        GU.addSourceCr(" GoTo waitColumnLp")
        GU.addSourceCr(" ")
        GU.addSourceCr("End Sub")
        GU.addSourceCr("")

        GU.addSourceCr("'スクロール頁アクション")
        ' The D subroutines repeat the four action subroutines above with the third header byte
        ' one lower: &h80 and &h90 instead of &h81 and &h91, including the fade header values. The
        ' .laf action line decides which set a step calls.
        GU.addSourceCr("Sub ScrollPageActionD()")

        If My.Settings.stepMode Then
            GU.addSourceCr("ScrollPageActionDLp:")
            GU.addSourceCr("    If Port9 = 0 Then")
            GU.addSourceCr("        GoTo ScrollPageActionDLp")
            GU.addSourceCr("    End If")
            GU.addSourceCr(" ")
        End If

        GU.addSourceCr(" rgbAdd = mp")
        GU.addSourceCr(" p = 0")
        GU.addSourceCr(" w = 0")
        GU.addSourceCr(" Cursor " & GU.moduleDotX & ",0")
        GU.addSourceCr("")
        GU.addSourceCr(" Select Case speed")
        GU.addSourceCr("     Case 1")
        GU.addSourceCr("         actMax = actCount * 8")

        GU.addSourceCr("scrollLp1:")
        GU.addSourceCr("         ' 終了判定")
        GU.addSourceCr("         '受信バッファに何か入れば、")
        GU.addSourceCr("         If RecCount <> 0 Then")
        GU.addSourceCr("             If stopCode = 0 Then")
        GU.addSourceCr("                 stopCode = Com")
        GU.addSourceCr("                 If stopCode = 0 Then")
        GU.addSourceCr("                     ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("                     'Print ""END0""    '終了画面を表示")
        GU.addSourceCr("                     End")
        GU.addSourceCr("                 End If")
        GU.addSourceCr("             End If")
        GU.addSourceCr("         End If")
        GU.addSourceCr(" ")
        GU.addSourceCr("         CopyBmp FRom,FromBk,8 * p,2,4,4 '低速")
        GU.addSourceCr("         Scroll 4 * 1,2 / 1,1            '低速")
        GU.addSourceCr("         p = p + 1")
        GU.addSourceCr("         If p >= actMax Then")
        GU.addSourceCr("             If stopCode = 1 Then")
        GU.addSourceCr("                 ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("                 'Print ""END1""    '終了画面を表示")
        GU.addSourceCr("                 End")
        GU.addSourceCr("             End If")
        GU.addSourceCr("             Exit Sub")
        GU.addSourceCr("         End If")
        GU.addSourceCr("")
        If My.Settings.stepMode Then
            GU.addSourceCr("         If Port9 = 0 Then")
            GU.addSourceCr("             ClearScreen '画面消去サブルーチンを呼ぶ")
            GU.addSourceCr("             Exit Sub")
            GU.addSourceCr("         End If")
            GU.addSourceCr(" ")
        End If
        GU.addSourceCr("         If w = 0 Then")
        ' The entry layout is the same as in ScrollPageAction; only this header byte differs.
        GU.addSourceCr("             Print &h1F,&h4C,&h80")           'bit0/1点灯　上段74ｵﾝ,下段123ｵﾝ
        GU.addSourceCr("             B = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             G = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             R = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             Print B,G,R")
        GU.addSourceCr("             w = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             If mp = rgbendAdd Then")
        GU.addSourceCr("                 mp = rgbAdd")
        GU.addSourceCr("                 w = w - 1")
        GU.addSourceCr("                 GoTo scrollLp1")
        GU.addSourceCr("             End If")
        GU.addSourceCr("         End If")
        GU.addSourceCr("         w = w - 1")
        GU.addSourceCr(" ")
        GU.addSourceCr("         GoTo scrollLp1")
        GU.addSourceCr(" ")
        GU.addSourceCr("     Case 2")
        GU.addSourceCr("         actMax = actCount * 4")

        GU.addSourceCr("scrollLp2:")
        GU.addSourceCr("         ' 終了判定")
        GU.addSourceCr("         '受信バッファに何か入れば、")
        GU.addSourceCr("         If RecCount <> 0 Then")
        GU.addSourceCr("             If stopCode = 0 Then")
        GU.addSourceCr("                 stopCode = Com")
        GU.addSourceCr("                 If stopCode = 0 Then")
        GU.addSourceCr("                     ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("                     'Print ""END0""    '終了画面を表示")
        GU.addSourceCr("                     End")
        GU.addSourceCr("                 End If")
        GU.addSourceCr("             End If")
        GU.addSourceCr("         End If")
        GU.addSourceCr(" ")
        GU.addSourceCr("         CopyBmp FRom,FromBk,16 * p,4,4,4    '中速")
        GU.addSourceCr("         Scroll 4 * 2,4 / 2,1        '中速")
        GU.addSourceCr("         p = p + 1")
        GU.addSourceCr("         If p >= actMax Then")
        GU.addSourceCr("             If stopCode = 1 Then")
        GU.addSourceCr("                 ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("                 'Print ""END1""    '終了画面を表示")
        GU.addSourceCr("                 End")
        GU.addSourceCr("             End If")
        GU.addSourceCr("             Exit Sub")
        GU.addSourceCr("         End If")
        GU.addSourceCr("")
        If My.Settings.stepMode Then
            GU.addSourceCr("         If Port9 = 0 Then")
            GU.addSourceCr("             ClearScreen '画面消去サブルーチンを呼ぶ")
            GU.addSourceCr("             Exit Sub")
            GU.addSourceCr("         End If")
            GU.addSourceCr(" ")
        End If
        GU.addSourceCr("         If w = 0 Then")
        GU.addSourceCr("             Print &h1F,&h4C,&h80")           'bit0/1点灯　上段74ｵﾝ,下段123ｵﾝ
        GU.addSourceCr("             B = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             G = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             R = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             Print B,G,R")
        GU.addSourceCr("             w = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             If mp = rgbendAdd Then")
        GU.addSourceCr("                 mp = rgbAdd")
        GU.addSourceCr("                 w = w - 1")
        GU.addSourceCr("                 GoTo scrollLp2")
        GU.addSourceCr("             End If")
        GU.addSourceCr("         End If")
        GU.addSourceCr("         w = w - 1")
        GU.addSourceCr(" ")
        GU.addSourceCr("         GoTo scrollLp2")
        GU.addSourceCr(" ")
        GU.addSourceCr("     Case 3")
        GU.addSourceCr("         actMax = actCount * 2")

        GU.addSourceCr("scrollLp3:")
        GU.addSourceCr("         ' 終了判定")
        GU.addSourceCr("         '受信バッファに何か入れば、")
        GU.addSourceCr("         If RecCount <> 0 Then")
        GU.addSourceCr("             If stopCode = 0 Then")
        GU.addSourceCr("                 stopCode = Com")
        GU.addSourceCr("                 If stopCode = 0 Then")
        GU.addSourceCr("                     ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("                     'Print ""END0""    '終了画面を表示")
        GU.addSourceCr("                     End")
        GU.addSourceCr("                 End If")
        GU.addSourceCr("             End If")
        GU.addSourceCr("         End If")
        GU.addSourceCr(" ")
        GU.addSourceCr("         CopyBmp FRom,FromBk,32 * p,8,4,4    '高速")
        GU.addSourceCr("         Scroll 4 * 4,8 / 4,1            '高速")
        GU.addSourceCr("         p = p + 1")
        GU.addSourceCr("         If p >= actMax Then")
        GU.addSourceCr("             If stopCode = 1 Then")
        GU.addSourceCr("                 ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("                 'Print ""END1""    '終了画面を表示")
        GU.addSourceCr("                 End")
        GU.addSourceCr("             End If")
        GU.addSourceCr("             Exit Sub")
        GU.addSourceCr("         End If")
        GU.addSourceCr("")
        If My.Settings.stepMode Then
            GU.addSourceCr("         If Port9 = 0 Then")
            GU.addSourceCr("             ClearScreen '画面消去サブルーチンを呼ぶ")
            GU.addSourceCr("             Exit Sub")
            GU.addSourceCr("         End If")
            GU.addSourceCr(" ")
        End If

        GU.addSourceCr("         If w = 0 Then")
        GU.addSourceCr("             Print &h1F,&h4C,&h80")           'bit0/1点灯　上段74ｵﾝ,下段123ｵﾝ
        GU.addSourceCr("             B = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             G = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             R = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             Print B,G,R")
        GU.addSourceCr("             w = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             If mp = rgbendAdd Then")
        GU.addSourceCr("                 mp = rgbAdd")
        GU.addSourceCr("                 w = w - 1")
        GU.addSourceCr("                 GoTo scrollLp3")
        GU.addSourceCr("             End If")
        GU.addSourceCr("         End If")
        GU.addSourceCr("         w = w - 1")
        GU.addSourceCr(" ")
        GU.addSourceCr("         GoTo scrollLp3")
        GU.addSourceCr(" ")
        GU.addSourceCr(" End Select")
        GU.addSourceCr("End Sub  ")

        GU.addSourceCr("")
        GU.addSourceCr("'スクロールカラムアクション")
        ' This is the column scroll with the &h90 header; it is otherwise the same as
        ' ScrollColumnAction.
        GU.addSourceCr("Sub ScrollColumnActionD()")

        If My.Settings.stepMode Then
            GU.addSourceCr("ScrollColumnActionDLp:")
            GU.addSourceCr("    If Port9 = 0 Then")
            GU.addSourceCr("        GoTo ScrollColumnActionDLp")
            GU.addSourceCr("    End If")
            GU.addSourceCr(" ")
        End If

        GU.addSourceCr(" rgbAdd = mp")
        GU.addSourceCr(" p = 0")
        GU.addSourceCr(" w = 0")
        GU.addSourceCr(" Cursor " & GU.moduleDotX & ",0")
        GU.addSourceCr("")
        GU.addSourceCr(" Select Case speed")
        GU.addSourceCr("     Case 1")
        GU.addSourceCr("         actMax = actCount * 8")

        GU.addSourceCr("scrollColumnLp1:")
        GU.addSourceCr("         ' 終了判定")
        GU.addSourceCr("         '受信バッファに何か入れば、")
        GU.addSourceCr("         If RecCount <> 0 Then")
        GU.addSourceCr("             If stopCode = 0 Then")
        GU.addSourceCr("                 stopCode = Com")
        GU.addSourceCr("                 If stopCode = 0 Then")
        GU.addSourceCr("                     ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("                     'Print ""END0""    '終了画面を表示")
        GU.addSourceCr("                     End")
        GU.addSourceCr("                 End If")
        GU.addSourceCr("             End If")
        GU.addSourceCr("         End If")
        GU.addSourceCr(" ")
        GU.addSourceCr("         CopyBmp FRom,   FromBk,8 * p,2,4,4  '低速")
        GU.addSourceCr("         Scroll 4 * 1,2 / 1,1            '低速")
        GU.addSourceCr("         p = p + 1")
        GU.addSourceCr("         If p >= actMax Then")
        GU.addSourceCr("             If stopCode = 1 Then")
        GU.addSourceCr("                 ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("                 'Print ""END1""    '終了画面を表示")
        GU.addSourceCr("                 End")
        GU.addSourceCr("             End If")
        GU.addSourceCr("             Exit Sub")
        GU.addSourceCr("         End If")
        GU.addSourceCr("")
        If My.Settings.stepMode Then
            GU.addSourceCr("         If Port9 = 0 Then")
            GU.addSourceCr("             ClearScreen '画面消去サブルーチンを呼ぶ")
            GU.addSourceCr("             Exit Sub")
            GU.addSourceCr("         End If")
            GU.addSourceCr(" ")
        End If
        GU.addSourceCr("         If w = 0 Then")
        ' The header sends &h90 with the extra byte, and C again leads the colour, so entries stay
        ' five bytes.
        GU.addSourceCr("             Print &h1F,&h4C,&h90,&h1")   'bit0/1点灯　上段74ｵﾝ,下段123ｵﾝ
        GU.addSourceCr("             C = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             B = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             G = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             R = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             Print C,B,G,R")
        GU.addSourceCr("             w = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             If mp = rgbendAdd Then")
        GU.addSourceCr("                 mp = rgbAdd")
        GU.addSourceCr("                 w = w - 1")
        GU.addSourceCr("                 GoTo scrollColumnLp1")
        GU.addSourceCr("             End If")
        GU.addSourceCr("         End If")
        GU.addSourceCr("         w = w - 1")
        GU.addSourceCr(" ")
        GU.addSourceCr("         GoTo scrollColumnLp1")
        GU.addSourceCr(" ")
        GU.addSourceCr("     Case 2")
        GU.addSourceCr("         actMax = actCount * 4")

        GU.addSourceCr("scrollColumnLp2:")
        GU.addSourceCr("         ' 終了判定")
        GU.addSourceCr("         '受信バッファに何か入れば、")
        GU.addSourceCr("         If RecCount <> 0 Then")
        GU.addSourceCr("             If stopCode = 0 Then")
        GU.addSourceCr("                 stopCode = Com")
        GU.addSourceCr("                 If stopCode = 0 Then")
        GU.addSourceCr("                     ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("                     'Print ""END0""    '終了画面を表示")
        GU.addSourceCr("                     End")
        GU.addSourceCr("                 End If")
        GU.addSourceCr("             End If")
        GU.addSourceCr("         End If")
        GU.addSourceCr(" ")
        GU.addSourceCr("         CopyBmp FRom,FromBk,16 * p,4,4,4    '中速")
        GU.addSourceCr("         Scroll 4 * 2,4 / 2,1        '中速")
        GU.addSourceCr("         p = p + 1")
        GU.addSourceCr("         If p >= actMax Then")
        GU.addSourceCr("             If stopCode = 1 Then")
        GU.addSourceCr("                 ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("                 'Print ""END1""    '終了画面を表示")
        GU.addSourceCr("                 End")
        GU.addSourceCr("             End If")
        GU.addSourceCr("             Exit Sub")
        GU.addSourceCr("         End If")
        GU.addSourceCr("")
        If My.Settings.stepMode Then
            GU.addSourceCr("         If Port9 = 0 Then")
            GU.addSourceCr("             ClearScreen '画面消去サブルーチンを呼ぶ")
            GU.addSourceCr("             Exit Sub")
            GU.addSourceCr("         End If")
            GU.addSourceCr(" ")
        End If
        GU.addSourceCr("         If w = 0 Then")
        GU.addSourceCr("             Print &h1F,&h4C,&h90,&h1")   'bit0/1点灯　上段74ｵﾝ,下段123ｵﾝ
        GU.addSourceCr("             C = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             B = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             G = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             R = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             Print C,B,G,R")
        GU.addSourceCr("             w = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             If mp = rgbendAdd Then")
        GU.addSourceCr("                 mp = rgbAdd")
        GU.addSourceCr("                 w = w - 1")
        GU.addSourceCr("                 GoTo scrollColumnLp2")
        GU.addSourceCr("             End If")
        GU.addSourceCr("         End If")
        GU.addSourceCr("         w = w - 1")
        GU.addSourceCr(" ")
        GU.addSourceCr("         GoTo scrollColumnLp2")
        GU.addSourceCr(" ")
        GU.addSourceCr("     Case 3")
        GU.addSourceCr("         actMax = actCount * 2")

        GU.addSourceCr("scrollColumnLp3:")
        GU.addSourceCr("         ' 終了判定")
        GU.addSourceCr("         '受信バッファに何か入れば、")
        GU.addSourceCr("         If RecCount <> 0 Then")
        GU.addSourceCr("             If stopCode = 0 Then")
        GU.addSourceCr("                 stopCode = Com")
        GU.addSourceCr("                 If stopCode = 0 Then")
        GU.addSourceCr("                     ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("                     'Print ""END0""    '終了画面を表示")
        GU.addSourceCr("                     End")
        GU.addSourceCr("                 End If")
        GU.addSourceCr("             End If")
        GU.addSourceCr("         End If")
        GU.addSourceCr(" ")
        GU.addSourceCr("         CopyBmp FRom,FromBk,32 * p,8,4,4    '高速")
        GU.addSourceCr("         Scroll 4 * 4,8 / 4,1            '高速")
        GU.addSourceCr("         p = p + 1")
        GU.addSourceCr("         If p >= actMax Then")
        GU.addSourceCr("             If stopCode = 1 Then")
        GU.addSourceCr("                 ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("                 'Print ""END1""    '終了画面を表示")
        GU.addSourceCr("                 End")
        GU.addSourceCr("             End If")
        GU.addSourceCr("             Exit Sub")
        GU.addSourceCr("         End If")
        GU.addSourceCr("")
        If My.Settings.stepMode Then
            GU.addSourceCr("         If Port9 = 0 Then")
            GU.addSourceCr("             ClearScreen '画面消去サブルーチンを呼ぶ")
            GU.addSourceCr("             Exit Sub")
            GU.addSourceCr("         End If")
            GU.addSourceCr(" ")
        End If

        GU.addSourceCr("         If w = 0 Then")
        GU.addSourceCr("             Print &h1F,&h4C,&h90,&h1")   'bit0/1点灯　上段74ｵﾝ,下段123ｵﾝ
        GU.addSourceCr("             C = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             B = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             G = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             R = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             Print C,B,G,R")
        GU.addSourceCr("             w = Peek( mp)")
        GU.addSourceCr("             mp = mp + 1")
        GU.addSourceCr("             If mp = rgbendAdd Then")
        GU.addSourceCr("                 mp = rgbAdd")
        GU.addSourceCr("                 w = w - 1")
        GU.addSourceCr("                 GoTo scrollColumnLp3")
        GU.addSourceCr("             End If")
        GU.addSourceCr("         End If")
        GU.addSourceCr("         w = w - 1")
        GU.addSourceCr(" ")
        GU.addSourceCr("         GoTo scrollColumnLp3")
        GU.addSourceCr(" ")
        GU.addSourceCr(" End Select")
        GU.addSourceCr("End Sub  ")

        GU.addSourceCr("")
        GU.addSourceCr("'ウェイト頁アクション")
        ' This is the page wait action with &H80, used both for the colour header and as the fade
        ' header byte in w.
        GU.addSourceCr("Sub waitPageActionD()")
        GU.addSourceCr(" ")

        If My.Settings.stepMode Then
            GU.addSourceCr("waitPageActionDLp:")
            GU.addSourceCr("    If Port9 = 0 Then")
            GU.addSourceCr("        GoTo waitPageActionDLp")
            GU.addSourceCr("    End If")
            GU.addSourceCr(" ")
        End If

        GU.addSourceCr(" 'まずは裏画面に描画")
        GU.addSourceCr(" Cursor " & GU.moduleDotX & ",0")
        GU.addSourceCr(" CopyBmp FRom,FromBk,0," & GU.moduleDotX & ",4,4")
        GU.addSourceCr(" ")
        GU.addSourceCr(" 'テキストのアクションをし、")
        GU.addSourceCr(" Select Case (p Mod 16)")
        GU.addSourceCr("     Case 0")
        GU.addSourceCr("         Scroll " & GU.moduleDotX & " * 4,1")
        GU.addSourceCr("     Case 1")
        GU.addSourceCr("         Random 4," & GU.moduleDotX & " * 4")
        GU.addSourceCr("     Case 2")
        GU.addSourceCr("         Spring  ,," & GU.moduleDotX & " * 4")
        GU.addSourceCr("     Case 3")
        GU.addSourceCr("         Print &H1F,&H58,&H10    '輝度０％")
        GU.addSourceCr("         Scroll " & GU.moduleDotX & " * 4,1")
        ' With w = &H80, the test (w And &HF0) = &H90 in ColorFade is false, so the fade reads
        ' four-byte entries.
        GU.addSourceCr("         w = &H80")
        GU.addSourceCr("         fadein")
        GU.addSourceCr(" End Select")
        GU.addSourceCr(" ")
        GU.addSourceCr(" '以降はカラーのPAGEアクション")
        GU.addSourceCr(" Push p")
        GU.addSourceCr(" p = 0")
        GU.addSourceCr(" w = 0")
        GU.addSourceCr(" rgbAdd = mp")

        GU.addSourceCr("waitPageLp:")
        GU.addSourceCr("")
        GU.addSourceCr(" ' 終了判定")
        GU.addSourceCr(" '受信バッファに何か入れば、")
        GU.addSourceCr(" If RecCount <> 0 Then")
        GU.addSourceCr("     If stopCode = 0 Then")
        GU.addSourceCr("         stopCode = Com")
        GU.addSourceCr("         If stopCode = 0 Then")
        GU.addSourceCr("             ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("             'Print ""END0""    '終了画面を表示")
        GU.addSourceCr("             End")
        GU.addSourceCr("         End If")
        GU.addSourceCr("     End If")
        GU.addSourceCr(" End If")
        GU.addSourceCr(" ")

        If My.Settings.stepMode Then
            GU.addSourceCr(" If Port9 = 0 Then")
            GU.addSourceCr("     ClearScreen '画面消去サブルーチンを呼ぶ")
            GU.addSourceCr("     Exit Sub")
            GU.addSourceCr(" End If")
            GU.addSourceCr(" ")
        End If

        GU.addSourceCr(" '保持時間が満期なら、")
        GU.addSourceCr(" If w = 0 Then")
        GU.addSourceCr(" ")
        GU.addSourceCr("     '色アクションの終端なら、")
        GU.addSourceCr("     If p >= actCount Then")
        GU.addSourceCr("         If stopCode = 1 Then")
        GU.addSourceCr("             ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("             'Print ""END1""    '終了画面を表示")
        GU.addSourceCr("             End")
        GU.addSourceCr("         End If")
        GU.addSourceCr("         Pop p")
        GU.addSourceCr("         w = &H80")
        GU.addSourceCr("         fadeout")
        GU.addSourceCr("         Exit Sub")
        GU.addSourceCr("     End If")
        GU.addSourceCr("     ")
        GU.addSourceCr("     '次の色に変更し、")
        GU.addSourceCr("     Print &h1F,&h4C,&h80")
        GU.addSourceCr("     B = Peek( mp)")
        GU.addSourceCr("     mp = mp + 1")
        GU.addSourceCr("     G = Peek( mp)")
        GU.addSourceCr("     mp = mp + 1")
        GU.addSourceCr("     R = Peek( mp)")
        GU.addSourceCr("     mp = mp + 1")
        GU.addSourceCr("     Print B,G,R")
        GU.addSourceCr("     ")
        GU.addSourceCr("     'その色の保持時間をセットし、")
        GU.addSourceCr("     w = Peek( mp)")
        GU.addSourceCr("     mp = mp + 1")
        GU.addSourceCr("     ")
        GU.addSourceCr("     '色テーブルの末尾に至ったら、")
        GU.addSourceCr("     If mp = rgbendAdd Then")
        GU.addSourceCr("         'ポインターを色テーブルの先頭にしておき、")
        GU.addSourceCr("         mp = rgbAdd")
        GU.addSourceCr("     End If")
        GU.addSourceCr("     ")
        GU.addSourceCr("     p = p + 1")
        GU.addSourceCr(" ")
        GU.addSourceCr("     '最速の0指定なら、")
        GU.addSourceCr("     If w = 0 Then")
        GU.addSourceCr("         GoTo waitPageLp")
        GU.addSourceCr("     End If")
        GU.addSourceCr(" End If")
        GU.addSourceCr(" ")
        GU.addSourceCr(" '単位時間だけ待って、")
        GU.addSourceCr(" Sleep 1")
        GU.addSourceCr(" 'Print ""["",&h30 + w,""]""")
        GU.addSourceCr(" w = w - 1")
        GU.addSourceCr(" ")
        GU.addSourceCr(" GoTo waitPageLp")
        GU.addSourceCr(" ")
        GU.addSourceCr("End Sub")
        GU.addSourceCr("")

        GU.addSourceCr("'ウェイトカラムアクション")
        ' This is the column wait action with &H90. Since &H90 And &HF0 is still &H90, ColorFade
        ' reads the extra byte for each fade entry.
        GU.addSourceCr("Sub waitColumnActionD()")
        GU.addSourceCr(" ")

        If My.Settings.stepMode Then
            GU.addSourceCr("waitColumnActionDLp:")
            GU.addSourceCr("    If Port9 = 0 Then")
            GU.addSourceCr("        GoTo waitColumnActionDLp")
            GU.addSourceCr("    End If")
            GU.addSourceCr(" ")
        End If

        GU.addSourceCr(" 'まずは裏画面に描画")
        GU.addSourceCr(" Cursor " & GU.moduleDotX & ",0")
        GU.addSourceCr(" CopyBmp FRom,FromBk,0," & GU.moduleDotX & ",4,4")
        GU.addSourceCr(" ")
        GU.addSourceCr(" 'テキストのアクションをし、")
        GU.addSourceCr(" Select Case (p Mod 16)")

        GU.addSourceCr("     Case 0")
        GU.addSourceCr("         Scroll " & GU.moduleDotX & " * 4,1")
        GU.addSourceCr("     Case 1")
        GU.addSourceCr("         Random ," & GU.moduleDotX & " * 4")
        GU.addSourceCr("     Case 2")
        GU.addSourceCr("         Spring  ,," & GU.moduleDotX & " * 4")
        GU.addSourceCr("     Case 3")
        GU.addSourceCr("         Print &H1F,&H58,&H10    '輝度０％")
        GU.addSourceCr("         Scroll " & GU.moduleDotX & " * 4,1")
        GU.addSourceCr("         w = &H90")
        GU.addSourceCr("         fadein")
        GU.addSourceCr(" End Select")
        GU.addSourceCr(" ")
        GU.addSourceCr(" '以降はカラーのPAGEアクション")
        GU.addSourceCr(" Push p")
        GU.addSourceCr(" p = 0")
        GU.addSourceCr(" w = 0")
        GU.addSourceCr(" rgbAdd = mp")

        GU.addSourceCr("waitColumnLp:")
        GU.addSourceCr("")
        GU.addSourceCr(" ' 終了判定")
        GU.addSourceCr(" '受信バッファに何か入れば、")
        GU.addSourceCr(" If RecCount <> 0 Then")
        GU.addSourceCr("     If stopCode = 0 Then")
        GU.addSourceCr("         stopCode = Com")
        GU.addSourceCr("         If stopCode = 0 Then")
        GU.addSourceCr("             ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("             'Print ""END0""    '終了画面を表示")
        GU.addSourceCr("             End")
        GU.addSourceCr("         End If")
        GU.addSourceCr("     End If")
        GU.addSourceCr(" End If")
        GU.addSourceCr(" ")

        If My.Settings.stepMode Then
            GU.addSourceCr(" If Port9 = 0 Then")
            GU.addSourceCr("     ClearScreen '画面消去サブルーチンを呼ぶ")
            GU.addSourceCr("     Exit Sub")
            GU.addSourceCr(" End If")
            GU.addSourceCr(" ")
        End If

        GU.addSourceCr(" '保持時間が満期なら、")
        GU.addSourceCr(" If w = 0 Then")
        GU.addSourceCr(" ")
        GU.addSourceCr("     '色アクションの終端なら、")
        GU.addSourceCr("     If p >= actCount Then")
        GU.addSourceCr("         If stopCode = 1 Then")
        GU.addSourceCr("             ClearScreen '画面消去サブルーチンを呼ぶ")
        GU.addSourceCr("             'Print ""END1""    '終了画面を表示")
        GU.addSourceCr("             End")
        GU.addSourceCr("         End If")
        GU.addSourceCr("         Pop p")
        GU.addSourceCr("         w = &H90")
        GU.addSourceCr("         fadeout")
        GU.addSourceCr("         Exit Sub")
        GU.addSourceCr("     End If")
        GU.addSourceCr("     ")
        GU.addSourceCr("     '次の色に変更し、")
        GU.addSourceCr("     Print &h1F,&h4C,&h90,&h1")
        GU.addSourceCr("     C = Peek( mp)")
        GU.addSourceCr("     mp = mp + 1")
        GU.addSourceCr("     B = Peek( mp)")
        GU.addSourceCr("     mp = mp + 1")
        GU.addSourceCr("     G = Peek( mp)")
        GU.addSourceCr("     mp = mp + 1")
        GU.addSourceCr("     R = Peek( mp)")
        GU.addSourceCr("     mp = mp + 1")
        GU.addSourceCr("     Print C,B,G,R")
        GU.addSourceCr("     ")
        GU.addSourceCr("     'その色の保持時間をセットし、")
        GU.addSourceCr("     w = Peek( mp)")
        GU.addSourceCr("     mp = mp + 1")
        GU.addSourceCr("     ")
        GU.addSourceCr("     '色テーブルの末尾に至ったら、")
        GU.addSourceCr("     If mp = rgbendAdd Then")
        GU.addSourceCr("         'ポインターを色テーブルの先頭にしておき、")
        GU.addSourceCr("         mp = rgbAdd")
        GU.addSourceCr("     End If")
        GU.addSourceCr("     ")
        GU.addSourceCr("     p = p + 1")
        GU.addSourceCr(" ")
        GU.addSourceCr("     '最速の0指定なら、")
        GU.addSourceCr("     If w = 0 Then")
        GU.addSourceCr("         GoTo waitColumnLp")
        GU.addSourceCr("     End If")
        GU.addSourceCr(" End If")
        GU.addSourceCr(" ")
        GU.addSourceCr(" '単位時間だけ待って、")
        GU.addSourceCr(" Sleep 1")
        GU.addSourceCr(" 'Print ""["",&h30 + w,""]""")
        GU.addSourceCr(" w = w - 1")
        GU.addSourceCr(" ")
        GU.addSourceCr(" GoTo waitColumnLp")
        GU.addSourceCr(" ")
        GU.addSourceCr("End Sub")
        GU.addSourceCr("")

        GU.addSourceCr("'-------------------------------------------------------")
        GU.addSourceCr("'サブルーチン")
        GU.addSourceCr("'-------------------------------------------------------")

        GU.addSourceCr("'画面消去")
        ' ClearScreen is called on every stop path and on every step-mode exit. It resets the
        ' cursor before clearing.
        GU.addSourceCr("Sub ClearScreen()")
        GU.addSourceCr(" Cursor 0,0  'カーソルを左上に設定")
        GU.addSourceCr(" Cls 'カーソルのあるウィンドウ内をクリアする")
        GU.addSourceCr("End Sub")
        GU.addSourceCr("")

        GU.addSourceCr("'フェードイン()")
        ' Makes eight ColorFade calls, raising the brightness byte from &H11 to &H18. Each call
        ' consumes one entry from mp, with its own sleep.
        GU.addSourceCr("Sub Fadein()")
        GU.addSourceCr(" For C = 1 To 8")
        GU.addSourceCr(" ")
        GU.addSourceCr("         '文字輝度")
        GU.addSourceCr("         Print &H1F,&H58,&H10 + C")
        GU.addSourceCr("         ")
        GU.addSourceCr("         '背景カラー")
        GU.addSourceCr("         ColorFade")
        GU.addSourceCr("         ")
        GU.addSourceCr(" Next C")
        GU.addSourceCr("End Sub")
        GU.addSourceCr(" ")
        GU.addSourceCr("'フェードアウト()")
        ' p here is the value restored from the stack, so the number from the .laf action line
        ' picks the exit: Case 1 fades out, and Case 2 draws a curtain.
        GU.addSourceCr("Sub Fadeout()")
        GU.addSourceCr("")
        GU.addSourceCr(" Select Case (p / 16)")
        GU.addSourceCr(" ")
        GU.addSourceCr("     'フェードアウトなら、")
        GU.addSourceCr("     Case 1")
        ' The fade-out reads the entries just past RGBEND. These are the last eight table lines
        ' that the emitter places after the RGBEND label for wait actions whose second token \ 16
        ' is 1.
        GU.addSourceCr("         mp = rgbendAdd")
        GU.addSourceCr("         For C = 1 To 8")
        GU.addSourceCr("         ")
        GU.addSourceCr("             '文字輝度")
        ' Brightness falls from &H17 to &H10 over the eight passes. The screen is then cleared and
        ' brightness is set back to &H18 for the next step.
        GU.addSourceCr("             Print &H1F,&H58,&H18 - C")
        GU.addSourceCr("             ")
        GU.addSourceCr("                 '背景カラー")
        GU.addSourceCr("                 ColorFade")
        GU.addSourceCr("                 ")
        GU.addSourceCr("         Next C")
        GU.addSourceCr("         ClearScreen")
        GU.addSourceCr("         Sleep 1")
        GU.addSourceCr("         Print &H1F,&H58,&H18    '最高輝度")
        GU.addSourceCr("         ")
        GU.addSourceCr("     'カーテンなら、")
        GU.addSourceCr("     Case 2")
        ' The curtain exit reads no table entries and leaves mp where the colour loop stopped.
        GU.addSourceCr("         Curtain &H03,,&HFF")
        GU.addSourceCr(" End Select")
        GU.addSourceCr("End Sub")
        GU.addSourceCr("")
        GU.addSourceCr("'背景カラーフェード()")
        ' Sends one fade entry: the header byte taken from w, an optional column byte, three
        ' colour bytes, and a hold passed to Sleep. w is saved and restored, so the caller's
        ' header value survives being overwritten here.
        GU.addSourceCr("Sub ColorFade()")
        GU.addSourceCr("     Push w")
        GU.addSourceCr("     ")
        GU.addSourceCr("     '背景カラー")
        GU.addSourceCr("     Print &h1F,&h4C,w")
        GU.addSourceCr("     ")
        GU.addSourceCr("     'カラムなら、")
        ' Only w values whose high four bits are 9, such as &H90 and &H91, read and send the extra
        ' column byte. Fade entries are therefore five bytes for column actions and four for page
        ' actions.
        GU.addSourceCr("     If (w And &HF0) = &H90 Then")
        GU.addSourceCr("         w = Peek( mp)")
        GU.addSourceCr("         mp = mp + 1")
        GU.addSourceCr("         Print &H01,w")
        GU.addSourceCr("     End If")
        GU.addSourceCr("     ")
        ' Fade entries are read and sent in R, G, B order, whereas the colour loops use B, G, R.
        GU.addSourceCr(" R = Peek( mp)")
        GU.addSourceCr(" mp = mp + 1")
        GU.addSourceCr(" G = Peek( mp)")
        GU.addSourceCr(" mp = mp + 1")
        GU.addSourceCr(" B = Peek( mp)")
        GU.addSourceCr(" mp = mp + 1")
        GU.addSourceCr(" Print R,G,B")
        GU.addSourceCr(" ")
        GU.addSourceCr("     'その色の保持時間をセットし、")
        GU.addSourceCr("     w = Peek( mp)")
        GU.addSourceCr("     mp = mp + 1")
        ' Each fade entry's hold byte is used directly as the Sleep argument.
        GU.addSourceCr("     Sleep w")
        GU.addSourceCr("     ")
        GU.addSourceCr("     Pop w")
        GU.addSourceCr("End Sub")

        ' Emits one table per distinct action, labelled with the same index used in MAINLP. Each
        ' kept .laf line becomes a Data statement.
        For i = 0 To actNum - 1
            GU.addSourceCr("RGB" & i & ":")
            Dim macroLines() As String = Split(actMacro(i), vbCrLf)
            ' This splits on a single space, while MAINLP uses Split with no delimiter; both break
            ' the action line at spaces.
            Dim actionTokens() As String = Split(actionLine(i), " ")

            Dim bitmapFile As Boolean = False
            If LCase(Left(actionTokens(0), 4)) = "wait" Then
                If CLng(actionTokens(1)) \ 16 = 1 Then
                    bitmapFile = True
                End If
            End If
            For j As Integer = 0 To UBound(macroLines)
                If bitmapFile AndAlso j = UBound(macroLines) - 7 Then
                    GU.addSourceCr("RGBEND" & i & ":")
                End If

                GU.addSourceCr("Data " & macroLines(j))
            Next
            ' All other tables put RGBEND after their last line, so the loops wrap only after the
            ' full table.
            If Not bitmapFile Then
                GU.addSourceCr("RGBEND" & i & ":")
                GU.addSourceCr("")
            End If
        Next


        'コンパイルに成功すれば、モジュールに書き込む
        If Not GU.compile Then
            ' A compile failure shows GU.errorMessage and skips registration entirely.
            MsgBox(GU.errorMessage, MsgBoxStyle.Exclamation, "コンパイルエラー")
        Else
            ' The compiled code is shown in Form1.TextBox1 even when the size check below then
            ' rejects it.
            Form1.TextBox1.Text = GU.code
            ' Compiled code is limited to 4096 * 4 = 16384 bytes. Above that nothing is
            ' registered, and the user is asked to switch scrolling to still images or text to
            ' images.
            If GU.codeLen > 4096 * 4 Then
                MsgBox("エラーが発生しました。登録コード容量が4096*4バイトを超えました。" & vbCrLf & _
                    "スクロールから静止画、文字から画像へ設定を変更ください。" _
                    , MsgBoxStyle.Exclamation, "容量オーバー")
                Exit Function

            End If
            '登録**************************
            GU.moduleAdd = dan
            ' The image banks are written after rewriteOnly and before userModeOut, with dummy
            ' reads between the steps in the order shown.
            GU.userModeIn()
            GU.writeMemorySw(19, 0)
            GU.dummyRead()
            GU.rewriteOnly()
            GU.dummyRead()
            ' The buffer is written in up to four 65536-byte banks. The first argument steps
            ' through 65536, 131072, 196608 and 262144, the second is the buffer offset, and the
            ' third is the length: full banks, then the remainder. Because the end was rounded to
            ' at least 256, this branch covers every buffer up to one bank.
            If 0 < GU.bmpFrombufP And GU.bmpFrombufP <= 65536 Then
                Form1.Statusmes.Text = "FROM1登録中"
                GU.printBmpFrombufOut(65536, 0, GU.bmpFrombufP)
            End If
            If 65536 < GU.bmpFrombufP And GU.bmpFrombufP <= 131072 Then
                Form1.Statusmes.Text = "FROM1登録中"
                GU.printBmpFrombufOut(65536, 0, 65536)
                Form1.Statusmes.Text = "FROM2登録中"
                GU.printBmpFrombufOut(131072, 65536, GU.bmpFrombufP - 65536)
            End If
            ' Example: an end of 150016 lands here, so two full banks are written, then 150016 -
            ' 131072 = 18944 bytes.
            If 131072 < GU.bmpFrombufP And GU.bmpFrombufP <= 196608 Then
                Form1.Statusmes.Text = "FROM1登録中"
                GU.printBmpFrombufOut(65536, 0, 65536)
                Form1.Statusmes.Text = "FROM2登録中"
                GU.printBmpFrombufOut(131072, 65536, 65536)
                Form1.Statusmes.Text = "FROM3登録中"
                GU.printBmpFrombufOut(196608, 131072, GU.bmpFrombufP - 131072)
            End If
            ' An end above 262144 matches none of the four branches, so no image bank is written,
            ' and the status text below still reports completion.
            If 196608 < GU.bmpFrombufP And GU.bmpFrombufP <= 262144 Then
                Form1.Statusmes.Text = "FROM1登録中"
                GU.printBmpFrombufOut(65536, 0, 65536)
                Form1.Statusmes.Text = "FROM2登録中"
                GU.printBmpFrombufOut(131072, 65536, 65536)
                Form1.Statusmes.Text = "FROM3登録中"
                GU.printBmpFrombufOut(196608, 131072, 65536)
                Form1.Statusmes.Text = "FROM4登録中"
                GU.printBmpFrombufOut(262144, 196608, GU.bmpFrombufP - 196608)
            End If
            Form1.Statusmes.Text = "FROM登録完了"
            GU.dummyRead()
            ' After user mode ends, the display is reset: a dummy write, font size 2, cursor home,
            ' clear, black page colour and a wait, finishing with a dummy read as at entry.
            GU.userModeOut()
            GU.dummyWrite(100)
            GU.fontSize(2)
            GU.cursorSet(0, 0)
            GU.clear()
            PageColor(0, 0, 0)
            GU.wait(1)
            GU.dummyRead()
        End If
        ' Reached after a compile error and after registration alike. The early exit from the size
        ' check also yields False, since that is the default value of the Boolean function.
        Return False
    End Function

End Module
