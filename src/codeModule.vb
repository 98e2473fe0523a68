' Builds and returns byte arrays by setting fields on GU (moduleName from displayDotX, ifMode
' "BUF", BufP reset to 0), issuing GU calls, then copying GU's buffer out with getBUF and trimming
' it to BufP. onOffMake issues a power command with dotDraw; startDatMake calls Stopped, clears,
' then runs bmpMacroOut. bmpMacroOut walks each row from 0 to icfPanel.danNum - 1, choosing
' storePageBmpOut when linef is False and storelinePmacroOut otherwise.
Partial Module codeModule
    Public Function onOffMake(ByVal onOff As Boolean) As Byte()
        GU.moduleName = "GU" + displayDotX.ToString + "X32"
        GU.moduleDotX = displayDotX
        GU.ifMode = "BUF"
        ' The upper bound is inclusive, so this allocates 2^24 + 1 bytes as scratch space before
        ' trimming.
        Dim bufstore(2 ^ 24) As Byte

        GU.BufP = 0
        GU.moduleAdd = 255
        GU.dummyWrite(1)
        If onOff = True Then
            GU.power(1)
        Else
            GU.power(0)
        End If
        GU.dotDraw(1, 0, 0)
        GU.getBUF(bufstore)
        ' Keeps indices 0 through BufP, so the result holds BufP + 1 bytes.
        ReDim Preserve bufstore(GU.BufP)
        Return bufstore
    End Function

    Public Function startDatMake(ByVal direction As String) As Byte()
        Application.DoEvents()
        GU.moduleName = "GU" + displayDotX.ToString + "X32"
        GU.moduleDotX = displayDotX
        GU.ifMode = "BUF"
        Dim bufstore(2 ^ 24) As Byte

        GU.BufP = 0
        Stopped()
        GU.moduleAdd = 255
        GU.dummyWrite(1)
        GU.clear()
        bmpMacroOut(direction)
        GU.getBUF(bufstore)
        ReDim Preserve bufstore(GU.BufP)
        Return bufstore
    End Function

    Public Function bmpMacroOut(ByVal direction As String) As Boolean

        Dim i As Integer

        For i = 0 To icfPanel.danNum - 1
            If icfPanel.linef(i) = False Then
                storePageBmpOut(i)
            Else
                storelinePmacroOut(i, direction)
            End If
        Next i
    End Function

    Public Sub storePageBmpOut(ByVal dan As Integer)
        Dim moduleX As Long
        Dim moduleY As Long
        Dim i As Integer


        moduleX = GU.moduleDotX
        moduleY = GU.moduleDotY
        ' moduleAdd takes the row index here, where the two builder functions set it to 255.
        GU.moduleAdd = dan
        GU.bmpFrombufP = 0

        For i = 0 To icfPanel.pageNum - 1
            ' When bmpFile differs from the "inputtext" resource string, the page image loads from
            ' a .bmp path; otherwise the message text is rendered with its font settings.
            If icfPanel.page(i).message(dan).bmpFile <> My.Resources.ResourceManager.GetString("inputtext") Then
                ' The size argument is moduleDotX * (moduleDotY \ 8); for example, 128 × 32 gives
                ' 128 * 4 = 512.
                GU.printBmpFrombuf(GU.moduleDotX * (GU.moduleDotY \ 8), GU.bitmapToBmpH(GU.BmpFileToBitmapFrame(imageDir + bmpDir(icfPanel.page(i).message(dan).bmpFile).ToString + ".bmp", False), GU.moduleDotX, GU.moduleDotY))
            Else
                GU.printBmpFrombuf(GU.moduleDotX * (GU.moduleDotY \ 8), GU.bitmapToBmpH(GU.TextToBitmapFrame(icfPanel.page(i).message(dan).text, icfPanel.page(i).message(dan).font, icfPanel.page(i).message(dan).fontVertical, False), GU.moduleDotX, GU.moduleDotY))
            End If
        Next i

        GU.userModeIn()

        GU.fromMacroDefine(1, 0, 0, New Byte() {0}, 0)

        GU.writeMemorySw(19, 0)

        GU.dummyRead()
        GU.printBmpFrombufOut(65536 * 1, 0, GU.bmpFrombufP)
        GU.dummyRead()

        GU.userModeOut()

        GU.dummyWrite(100)
        GU.cursorSet(0, 0)
        GU.clear()
        PageColor(0, 0, 0)
        GU.wait(1)
        GU.dummyRead()

    End Sub

End Module
