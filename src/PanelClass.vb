''' <summary>
''' Holds one panel's editable content and drives the editor window from it: arrays of pages and
''' rows, with each row flagged to play either its own step messages or the shared pages. layout
''' sizes the window to the active row count. display pushes the editing position in editPage,
''' editDan and editStep into the controls. mesTextBoxSaveLoad moves text and font between the
''' single message text box and the message it currently stands for. Previews run from
''' browserStartSync through browserStart, which renders each row's message to a PNG with drawBmp or
''' drawText and then loads an HTML page into that row's WebBrowser; several of these methods read
''' icfPanel rather than Me.
''' </summary>
Public Class PanelClass

    ''' <summary>
    ''' Slots 0 to PAGEMAX are always allocated; display and dispPageButton treat indices 0 to
    ''' pageNum-1 as the live pages.
    ''' </summary>
    Public page(PAGEMAX) As PageClass
    Public pageNum As Integer
    ''' <summary>
    ''' Rows 0 to DANMAX always exist, but layout shows only the first danNum of them; controls
    ''' named lineFrameN and mesBrowserN must exist for every row index.
    ''' </summary>
    Public line(DANMAX) As LineClass
    ''' <summary>
    ''' Decides whether browserStart previews a row from line(row).stepmessage or from
    ''' page(editPage).message(row).
    ''' </summary>
    Public linef(DANMAX) As Boolean 'True=LINE False=PAGE
    Public danNum As Integer

    ''' <summary>
    ''' Every slot is filled, so Clone and = can call members on any element without a Nothing
    ''' check; a new panel starts with one page and one row, all rows in line mode.
    ''' </summary>
    Public Sub New()
        For i As Integer = 0 To PAGEMAX
            page(i) = New PageClass
        Next i
        pageNum = 1
        For i As Integer = 0 To DANMAX
            line(i) = New LineClass
            linef(i) = True
        Next i
        danNum = 1
    End Sub

    ''' <summary>
    ''' The copy gets its own arrays, filled through each page's and line's own Clone rather than by
    ''' sharing the element references; unused slots are copied too.
    ''' </summary>
    Public Overloads Function Clone() As PanelClass
        Dim cl As New PanelClass

        For i As Integer = 0 To PAGEMAX
            cl.page(i) = page(i).Clone
        Next i
        cl.pageNum = pageNum
        For i As Integer = 0 To DANMAX
            cl.line(i) = line(i).Clone
            cl.linef(i) = linef(i)
        Next i
        cl.danNum = danNum

        Return (cl)

    End Function

    ''' <summary>
    ''' Both Nothing counts as equal through the Is test, exactly one Nothing as unequal. Every slot
    ''' up to PAGEMAX and DANMAX is compared, not just the live ones, so leftover content in unused
    ''' slots makes two panels unequal.
    ''' </summary>
    Public Shared Operator =(ByVal c1 As PanelClass, ByVal c2 As PanelClass) As Boolean
        If c1 Is c2 Then Return (True)
        If c1 Is Nothing OrElse c2 Is Nothing Then Return (False)

        For i As Integer = 0 To PAGEMAX
            If c1.page(i) <> c2.page(i) Then Return (False)
        Next
        If c1.pageNum <> c2.pageNum Then Return (False)
        For i As Integer = 0 To DANMAX
            If c1.line(i) <> c2.line(i) Then Return (False)
            If c1.linef(i) <> c2.linef(i) Then Return (False)
        Next i
        If c1.danNum <> c2.danNum Then Return (False)

        Return (True)
    End Operator

    Public Shared Operator <>(ByVal c1 As PanelClass, ByVal c2 As PanelClass) As Boolean
        Return Not (c1 = c2)
    End Operator

    Public Sub layout()

        ' Each row below eight removes 53 pixels: danNum 8 gives a height of 448, danNum 3 gives
        ' 448 - 53 * 5 = 183.
        Form1.panelFrame.SetBounds(7, 21, 709, 448 - 53 * (7 - (danNum - 1)))

        ' Hidden rows keep their data; only their frames are hidden.
        For i As Integer = 0 To DANMAX
            If i < danNum Then
                Form1.panelFrame.Controls("lineFrame" & i.ToString).Visible = True
            Else
                Form1.panelFrame.Controls("lineFrame" & i.ToString).Visible = False
            End If
        Next

        ' Only Location is set, so the frames keep their sizes. The two time-line frames share one
        ' spot under the panel and the two edit frames share another; display decides which one of
        ' each pair is visible.
        Form1.PageTimeLineFrame.SetBounds(7, Form1.panelFrame.Top + Form1.panelFrame.Height, 0, 0, Windows.Forms.BoundsSpecified.Location)
        Form1.LineTimeLineFrame.SetBounds(7, Form1.panelFrame.Top + Form1.panelFrame.Height, 0, 0, Windows.Forms.BoundsSpecified.Location)
        Form1.PageEditFrame.SetBounds(371, Form1.panelFrame.Top + Form1.panelFrame.Height, 0, 0, Windows.Forms.BoundsSpecified.Location)
        Form1.LineEditFrame.SetBounds(371, Form1.panelFrame.Top + Form1.panelFrame.Height, 0, 0, Windows.Forms.BoundsSpecified.Location)
        ' The window height shrinks by the same 53 pixels per missing row, so it follows the
        ' panel; only Size is applied.
        Form1.SetBounds(0, 0, 726, 624 - 53 * (7 - (danNum - 1)), Windows.Forms.BoundsSpecified.Size)

        ' Called only once the frames have been moved to their new positions.
        LoadPageAction()

    End Sub


    ''' <summary>
    ''' Brings the window up to date with the editing state: the marked line, the page or step
    ''' frames, sliders, buttons, combo boxes and previews. The text box is put on the current
    ''' message first, because setting a combo box stores into the current message.
    ''' </summary>
    Public Sub display()
        mesTextBoxSaveLoad()

        ' Marks the row being edited; with editDan = -1 no row is marked.
        For i As Integer = 0 To DANMAX
            If i = editDan Then
                Form1.panelFrame.Controls("lineFrame" & i.ToString).BackColor = Color.LightSkyBlue
            Else
                Form1.panelFrame.Controls("lineFrame" & i.ToString).BackColor = SystemColors.Control
            End If
        Next

        Dim stepf As Boolean = False
        ' editDan = -1 means no row is selected; the guard keeps linef(-1) from being read and
        ' leaves the page controls showing.
        If editDan <> -1 Then stepf = linef(editDan)
        Form1.PageTimeLineFrame.Visible = Not stepf
        Form1.PageEditFrame.Visible = Not stepf
        Form1.LineTimeLineFrame.Visible = stepf
        Form1.LineEditFrame.Visible = stepf

        ' Sliders and labels are 1-based while editPage and editStep are 0-based.
        Form1.pageSlider.Maximum = pageNum
        Form1.pageSlider.Value = editPage + 1
        Form1.PageLabel.Text = (editPage + 1) & "/" & pageNum
        dispPageButton()
        setCombo(Form1.pageActionCombo, page(editPage).PageAction)

        ' With no row selected there is no message to edit, so the text box is hidden.
        If editDan = -1 Then
            Form1.mesTextBox.Visible = False
        ElseIf stepf Then
            Form1.stepSlider.Maximum = line(editDan).stepNum
            Form1.stepSlider.Value = editStep(editDan) + 1
            Form1.stepLabel.Text = (editStep(editDan) + 1) & "/" & line(editDan).stepNum
            dispStepButton()
            setCombo(Form1.lineActionCombo, line(editDan).stepmessage(editStep(editDan)).stepAction)
            setCombo(Form1.lBmpCombo, line(editDan).stepmessage(editStep(editDan)).bmpFile)
            ' The font button only makes sense when the message is typed text, which is marked by
            ' bmpFile equal to the inputtext resource.
            Form1.lFontCommand.Visible = (line(editDan).stepmessage(editStep(editDan)).bmpFile = My.Resources.inputtext)
        Else
            setCombo(Form1.bmpCombo, page(editPage).message(editDan).bmpFile)
            Form1.fontCommand.Visible = (page(editPage).message(editDan).bmpFile = My.Resources.inputtext)
        End If

        ' Refreshes every active row's preview after the controls change.
        browserStartSync(-1)
    End Sub

    ''' <summary>
    ''' Selects item in combo when the list holds it and it is not selected already.
    ''' </summary>
    Private Sub setCombo(ByVal combo As System.Windows.Forms.ComboBox, ByVal item As String)
        ' A value missing from the list is ignored, so the combo keeps showing its previous
        ' selection.
        If combo.Text <> item AndAlso combo.Items.Contains(item) Then
            combo.SelectedItem = item
        End If
    End Sub

    ''' <summary>
    ''' Needs editDan to name a line-mode row. The three range blocks set a baseline from stepNum,
    ''' then the edge checks run last and override it, so their order matters. Example: stepNum 5
    ''' and editStep 4 turn every button on, then right and move-right are turned off. A stepNum
    ''' outside 1 to 50 leaves the buttons as they were.
    ''' </summary>
    Private Sub dispStepButton()
        'ドミノ１つ
        If line(editDan).stepNum = 1 Then
            Form1.stepLeftCommand.Enabled = False
            Form1.stepRightCommand.Enabled = False
            Form1.stepMoveLeftCommand.Enabled = False
            Form1.stepMoveRightCommand.Enabled = False
            ' A single step may be added to but not removed, so a line keeps at least one step.
            Form1.stepIncCommand.Enabled = True
            Form1.stepDecCommand.Enabled = False
        End If
        'ドミノ1つより多くて50未満
        If 2 <= line(editDan).stepNum And line(editDan).stepNum <= 49 Then
            Form1.stepLeftCommand.Enabled = True
            Form1.stepRightCommand.Enabled = True
            Form1.stepMoveLeftCommand.Enabled = True
            Form1.stepMoveRightCommand.Enabled = True
            Form1.stepIncCommand.Enabled = True
            Form1.stepDecCommand.Enabled = True
        End If
        'ドミノ50（最大値）
        If line(editDan).stepNum = 50 Then
            Form1.stepLeftCommand.Enabled = True
            Form1.stepRightCommand.Enabled = True
            Form1.stepMoveLeftCommand.Enabled = True
            Form1.stepMoveRightCommand.Enabled = True
            ' 50 is the ceiling, so adding is refused there.
            Form1.stepIncCommand.Enabled = False
            Form1.stepDecCommand.Enabled = True
        End If
        '編集中ドミノが先頭または末尾
        If editStep(editDan) = 0 Then
            Form1.stepLeftCommand.Enabled = False
            Form1.stepMoveLeftCommand.Enabled = False
        End If
        ' Both edge checks can hold at once, for example with stepNum 1 and editStep 0.
        If editStep(editDan) = line(editDan).stepNum - 1 Then
            Form1.stepRightCommand.Enabled = False
            Form1.stepMoveRightCommand.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Same scheme as dispStepButton, applied to pageNum and editPage with the same 1 to 50 range.
    ''' </summary>
    Private Sub dispPageButton()
        'ページ１つ
        If pageNum = 1 Then
            Form1.pageLeftCommand.Enabled = False
            Form1.pageRightCommand.Enabled = False
            Form1.pageMoveLeftCommand.Enabled = False
            Form1.pageMoverightCommand.Enabled = False
            ' With one page, adding is allowed and removing is not.
            Form1.pageIncCommand.Enabled = True
            Form1.pageDecCommand.Enabled = False
        End If
        'ページ1つより多くて50未満
        If 2 <= pageNum And pageNum <= 49 Then
            Form1.pageLeftCommand.Enabled = True
            Form1.pageRightCommand.Enabled = True
            Form1.pageMoveLeftCommand.Enabled = True
            Form1.pageMoverightCommand.Enabled = True
            Form1.pageIncCommand.Enabled = True
            Form1.pageDecCommand.Enabled = True
        End If
        'ページ50（最大値）
        If pageNum = 50 Then
            Form1.pageLeftCommand.Enabled = True
            Form1.pageRightCommand.Enabled = True
            Form1.pageMoveLeftCommand.Enabled = True
            Form1.pageMoverightCommand.Enabled = True
            Form1.pageIncCommand.Enabled = False
            Form1.pageDecCommand.Enabled = True
        End If
        '編集中ページが先頭または末尾
        If editPage = 0 Then
            Form1.pageLeftCommand.Enabled = False
            Form1.pageMoveLeftCommand.Enabled = False
        End If
        ' With editPage at the last live page, moving right is disabled.
        If editPage = pageNum - 1 Then
            Form1.pageRightCommand.Enabled = False
            Form1.pageMoverightCommand.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Swaps the text box between messages. The Tag names the message the box was last loaded from.
    ''' When that differs from the message now selected, the box's text and font are first written
    ''' back to the old message, and then the new one is loaded. The key is a string, so the Tag is
    ''' kept in step with the edit position.
    ''' </summary>
    Public Sub mesTextBoxSaveLoad()

        Dim nowMessage As String
        Dim fsAttr As System.Drawing.FontStyle
        Dim attrList() As String
        Dim mes As MessageClass

        ' The key has the form "Line,row,step" or "Page,page,row".
        Dim mesTextBoxTag As String = Form1.mesTextBox.Tag

        ' With editDan = -1, linef(-1) throws; the Catch swallows it and nowMessage stays
        ' unassigned.
        Try
            If icfPanel.linef(editDan) = True Then
                nowMessage = "Line," & editDan & "," & editStep(editDan)
            Else
                nowMessage = "Page," & editPage & "," & editDan
            End If
        Catch
        End Try

        ' Same key means the box already shows this message, so there is nothing to save or load.
        If mesTextBoxTag = nowMessage Then
            Exit Sub
        Else
            ' A Tag that was never set makes Split throw, and GoTo l1 then skips the write-back.
            Try
                attrList = mesTextBoxTag.Split(","c)
            Catch
                GoTo l1
            End Try

            ' Writes back to the message named by the old key, not the current one, because the
            ' edit position may already have moved on.
            Select Case attrList(0)
                Case "Line"
                    ' The key parts are strings and are converted implicitly here, while the Page
                    ' branch converts them with CInt.
                    icfPanel.line(attrList(1)).stepmessage(attrList(2)).text = Form1.mesTextBox.Text
                    icfPanel.line(attrList(1)).stepmessage(attrList(2)).font = Form1.mesTextBox.Font
                    icfPanel.line(attrList(1)).stepmessage(attrList(2)).fontVertical = Form1.mesTextBox.Font.GdiVerticalFont
                    ' A line-mode message only affects its own row, whereas a page message change
                    ' refreshes every row through -1.
                    browserStartSync(attrList(1))
                Case "Page"
                    icfPanel.page(CInt(attrList(1))).message(CInt(attrList(2))).text = Form1.mesTextBox.Text
                    icfPanel.page(CInt(attrList(1))).message(CInt(attrList(2))).font = Form1.mesTextBox.Font
                    icfPanel.page(CInt(attrList(1))).message(CInt(attrList(2))).fontVertical = Form1.mesTextBox.Font.GdiVerticalFont
                    browserStartSync(-1)
            End Select
l1:
        End If
        ' With no row selected nothing is loaded and the Tag keeps the old key, so the next call
        ' writes the box back to that message again before loading.
        If editDan = -1 Then Exit Sub
        If icfPanel.linef(editDan) = True Then
            mes = icfPanel.line(editDan).stepmessage(editStep(editDan))
        Else
            mes = icfPanel.page(editPage).message(editDan)
        End If

        Form1.mesTextBox.Text = mes.text

        ' Only Bold and Italic are carried over from the stored font into the new style.
        fsAttr = Drawing.FontStyle.Regular
        If mes.font.Bold Then fsAttr = fsAttr Or System.Drawing.FontStyle.Bold
        If mes.font.Italic Then fsAttr = fsAttr Or System.Drawing.FontStyle.Italic
        ' The "@" prefix on the face name asks GDI for the vertical-writing form of the font; the
        ' save branch reads it back through Font.GdiVerticalFont.
        If mes.fontVertical = True Then
            Form1.mesTextBox.Font = New System.Drawing.Font("@" & mes.font.Name, mes.font.Size, fsAttr)
        Else
            Form1.mesTextBox.Font = New System.Drawing.Font(mes.font.Name, mes.font.Size, fsAttr)
        End If

        ' The Tag is set last, once the box holds the new message.
        Form1.mesTextBox.Tag = nowMessage

    End Sub

    ''' <summary>
    ''' -1 refreshes all active rows. A line-mode row refreshes only itself. A page-mode row
    ''' refreshes every page-mode row, because they all draw bands of one page background. Example:
    ''' danNum 3 with rows 0 and 2 in page mode, dan 0 refreshes rows 0 and 2, and dan 1 refreshes
    ''' row 1.
    ''' </summary>
    Public Sub browserStartSync(ByVal dan As Integer)
        Dim d As Integer
        If dan = -1 Then
            For d = 0 To danNum - 1
                browserStart(d)
            Next d
        Else
            If linef(dan) = True Then
                browserStart(dan)
            Else
                Dim i As Integer
                For i = 0 To danNum - 1
                    If linef(i) = False Then
                        browserStart(i)
                    End If
                Next i
            End If
        End If
    End Sub

    ''' <summary>
    ''' Renders the row's message to browserN.png, then either writes an HTML page into the row's
    ''' WebBrowser or navigates it to a prepared effect page. Line mode takes its effect from the
    ''' step's .laf file; page mode uses the page action's background.
    ''' </summary>
    Public Sub browserStart(ByVal dan As Integer)
        Dim webBrowserHeight As Integer
        ' The browser height feeds the scroll delay formula further down.
        webBrowserHeight = Form1.panelFrame.Controls("lineFrame" & dan.ToString).Controls("mesBrowser" & dan.ToString).Height

        Dim htmlhead As String
        ' One particular display type uses the plain actfiles folder; any other has its setting
        ' appended as a suffix.
        If My.Settings.displayType = "iPD-011" Then
            htmlhead = "./actfiles"
        Else
            htmlhead = "./actfiles_" & My.Settings.displayType
        End If

        Dim actionScript As String = ""
        Dim frameClip As Boolean
        Dim actionFile As String
        Dim actionCode As String
        Dim speed As String
        Dim bgmenuFile As String
        Dim tmpImageFile As String

        If linef(dan) = True Then
            ' The file is chosen by the current step's stepAction through lafDir. Its first line
            ' is read as the action code and its second as the speed, in Shift_JIS encoding; a
            ' missing file throws out of this method.
            actionFile = actDir & "\line\" & lafDir(icfPanel.line(dan).stepmessage(editStep(dan)).stepAction) & ".laf"
            Using sr As New System.IO.StreamReader(actionFile, System.Text.Encoding.GetEncoding("Shift_JIS"))
                actionCode = sr.ReadLine
                speed = sr.ReadLine
                sr.Close()
            End Using
            ' For scrolling actions, frameClip False lets the rendered image grow wider than the
            ' browser, keeping its aspect ratio, so the marquee has a long strip to move; every
            ' other action clips to the browser size.
            Select Case LCase(actionCode)
                Case "scrollpageaction", "scrollpageactiond", "scrollcolumnaction", "scrollcolumnactiond"
                    frameClip = False
                Case Else
                    frameClip = True
            End Select

            ' Typed text is drawn directly. A picture goes through drawBmp and falls back to
            ' drawing the message text if anything in drawBmp throws.
            If icfPanel.line(dan).stepmessage(editStep(dan)).bmpFile = My.Resources.inputtext Then
                drawText(dan, icfPanel.line(dan).stepmessage(editStep(dan)).text, icfPanel.line(dan).stepmessage(editStep(dan)).font, icfPanel.line(dan).stepmessage(editStep(dan)).fontVertical, frameClip)
            Else
                Try
                    drawBmp(dan, imageDir & bmpDir(icfPanel.line(dan).stepmessage(editStep(dan)).bmpFile) & ".bmp", frameClip)
                Catch ex As Exception
                    drawText(dan, icfPanel.line(dan).stepmessage(editStep(dan)).text, icfPanel.line(dan).stepmessage(editStep(dan)).font, icfPanel.line(dan).stepmessage(editStep(dan)).fontVertical, frameClip)
                End Try
            End If

            'LineActionFile
            'Page
            bgmenuFile = htmlhead & "/line" & backslashToslash(lafDir(line(dan).stepmessage(editStep(dan)).stepAction)) & ".gif"
            'msgImageFile
            tmpImageFile = "./tmp/browser" & dan.ToString & ".png"
            'backgroundImageConvert
            System.IO.File.Copy(actDir & "\line" & lafDir(line(dan).stepmessage(editStep(dan)).stepAction) & ".gif", tmpDir & "\bg" & dan.ToString & ".gif", True)


            ' An action code that matches no case leaves actionScript empty, so the browser
            ' receives an empty document.
            Select Case LCase(actionCode)
                Case "scrollpageaction", "scrollpageactiond", "scrollcolumnaction", "scrollcolumnactiond"
                    'HTML指定
                    actionScript = actionScript & "<HTML><HEAD>"
                    ' Each \' becomes a plain quote once the page passes through the JavaScript
                    ' single-quoted string used in the Navigate call below.
                    actionScript = actionScript & "<script type=\'text/javascript\' language=\'javascript\'>"
                    actionScript = actionScript & "<!--"
                    ' The written page reloads itself after 10000 ms.
                    actionScript = actionScript & "var timer = \'10000\';"
                    actionScript = actionScript & "function ReloadAddr(){"
                    actionScript = actionScript & vbTab & "window.location.reload();"
                    actionScript = actionScript & "}"
                    actionScript = actionScript & "setTimeout(ReloadAddr, timer);"
                    actionScript = actionScript & "// -->"
                    actionScript = actionScript & "</script>"
                    'bodyCSS指定
                    actionScript = actionScript & "<style type=\'text/css\'>body{margin:0px; background-position:0px 0px;}</style>"
                    actionScript = actionScript & "</HEAD>"
                    actionScript = actionScript & "<BODY background=\'" & bgmenuFile & "\' bgcolor=\'#000000\' scroll=\'no\'>"
                    ' Worked example: with speed 3 and a browser height of 32, the delay is 2^0 *
                    ' 14 * 32 / 32 = 14. Each step lower in speed doubles the delay, and a taller
                    ' browser shortens it.
                    actionScript = actionScript & "<marquee direction=\'left\' TRUESPEED scrollamount=\'4\' scrolldelay=" & (2 ^ (3 - CDbl(speed)) * 14 * 32 / webBrowserHeight).ToString & " scrollamount=\'4\'>" _
                                    & "<IMG src=\'" & tmpImageFile & "\'></marquee>"
                    actionScript = actionScript & "</BODY></HTML>"

                ' Wait effect 0 shows the image standing still over the background.
                Case "waitpageaction 0", "waitpageactiond 0", "waitcolumnaction 0", "waitcolumnactiond 0"

                    'HTML指定
                    actionScript = actionScript & "<HTML><HEAD>"
                    'script指定
                    actionScript = actionScript & "<script type=\'text/javascript\' language=\'javascript\'>"
                    actionScript = actionScript & "<!--"
                    actionScript = actionScript & "var timer = \'10000\';"
                    actionScript = actionScript & "function ReloadAddr(){"
                    actionScript = actionScript & vbTab & "window.location.reload();"
                    actionScript = actionScript & "}"
                    actionScript = actionScript & "setTimeout(ReloadAddr, timer);"
                    actionScript = actionScript & "// -->"
                    actionScript = actionScript & "</script>"

                    'bodyCSS指定
                    actionScript = actionScript & "<style type=\'text/css\'>body{margin:0px; background-position:0px 0px;}</style>"
                    actionScript = actionScript & "</HEAD>"
                    actionScript = actionScript & "<BODY background=\'" & bgmenuFile & "\' bgcolor=\'#000000\' scroll=\'no\'>"
                    actionScript = actionScript & "<IMG src=\'" & tmpImageFile & "\'>"
                    actionScript = actionScript & "</BODY></HTML>"


                ' Effects 1, 2 and 3 (and their fadeout and curtain variants below) skip the
                ' written page. They load a prepared page from homeDir with the row index as the
                ' query string, and exit before the final Navigate.
                Case "waitpageaction 1", "waitpageactiond 1", "waitcolumnaction 1", "waitcolumnactiond 1" 'dissolve
                    CType(Form1.panelFrame.Controls("lineFrame" & dan.ToString).Controls("mesBrowser" & dan.ToString), System.Windows.Forms.WebBrowser).Navigate(backslashToslash(homeDir & "\dissolve.htm?" & dan.ToString))
                    Exit Sub
                Case "waitpageaction 2", "waitpageactiond 2", "waitcolumnaction 2", "waitcolumnactiond 2" 'spring
                    CType(Form1.panelFrame.Controls("lineFrame" & dan.ToString).Controls("mesBrowser" & dan.ToString), System.Windows.Forms.WebBrowser).Navigate(backslashToslash(homeDir & "\spring.htm?" & dan.ToString))
                    Exit Sub
                Case "waitpageaction 3", "waitpageactiond 3", "waitcolumnaction 3", "waitcolumnactiond 3" 'fadein
                    CType(Form1.panelFrame.Controls("lineFrame" & dan.ToString).Controls("mesBrowser" & dan.ToString), System.Windows.Forms.WebBrowser).Navigate(backslashToslash(homeDir & "\fadein.htm?" & dan.ToString))
                    Exit Sub
                ' Differs from the wait 0 page only by the IMG alt text.
                Case "waitpageaction 16", "waitpageactiond 16", "waitcolumnaction 16", "waitcolumnactiond 16"
                    'HTML指定
                    actionScript = actionScript & "<HTML><HEAD>"
                    'script指定
                    actionScript = actionScript & "<script type=\'text/javascript\' language=\'javascript\'>"
                    actionScript = actionScript & "<!--"
                    actionScript = actionScript & "var timer = \'10000\';"
                    actionScript = actionScript & "function ReloadAddr(){"
                    actionScript = actionScript & vbTab & "window.location.reload();"
                    actionScript = actionScript & "}"
                    actionScript = actionScript & "setTimeout(ReloadAddr, timer);"
                    actionScript = actionScript & "// -->"
                    actionScript = actionScript & "</script>"

                    'bodyCSS指定
                    actionScript = actionScript & "<style type=\'text/css\'>body{margin:0px; background-position:0px 0px;}</style>"
                    actionScript = actionScript & "</HEAD>"
                    actionScript = actionScript & "<BODY background=\'" & bgmenuFile & "\' bgcolor=\'#000000\' scroll=\'no\'>"
                    actionScript = actionScript & "<IMG alt=\'+ fadeout\' src=\'" & tmpImageFile & "\'>"
                    actionScript = actionScript & "</BODY></HTML>"

                Case "waitpageaction 17", "waitpageactiond 17", "waitcolumnaction 17", "waitcolumnactiond 17" 'dissolve
                    CType(Form1.panelFrame.Controls("lineFrame" & dan.ToString).Controls("mesBrowser" & dan.ToString), System.Windows.Forms.WebBrowser).Navigate(backslashToslash(homeDir & "\dissolve_fadeout.htm?" & dan.ToString))
                    Exit Sub
                Case "waitpageaction 18", "waitpageactiond 18", "waitcolumnaction 18", "waitcolumnactiond 18" 'spring
                    CType(Form1.panelFrame.Controls("lineFrame" & dan.ToString).Controls("mesBrowser" & dan.ToString), System.Windows.Forms.WebBrowser).Navigate(backslashToslash(homeDir & "\spring_fadeout.htm?" & dan.ToString))
                    Exit Sub
                Case "waitpageaction 19", "waitpageactiond 19", "waitcolumnaction 19", "waitcolumnactiond 19" 'fadein
                    CType(Form1.panelFrame.Controls("lineFrame" & dan.ToString).Controls("mesBrowser" & dan.ToString), System.Windows.Forms.WebBrowser).Navigate(backslashToslash(homeDir & "\fadein_fadeout.htm?" & dan.ToString))
                    Exit Sub
                ' Again only the alt text differs from the wait 0 page.
                Case "waitpageaction 32", "waitpageactiond 32", "waitcolumnaction 32", "waitcolumnactiond 32" 'wipe
                    'HTML指定
                    actionScript = actionScript & "<HTML><HEAD>"
                    'script指定
                    actionScript = actionScript & "<script type=\'text/javascript\' language=\'javascript\'>"
                    actionScript = actionScript & "<!--"
                    actionScript = actionScript & "var timer = \'10000\';"
                    actionScript = actionScript & "function ReloadAddr(){"
                    actionScript = actionScript & vbTab & "window.location.reload();"
                    actionScript = actionScript & "}"
                    actionScript = actionScript & "setTimeout(ReloadAddr, timer);"
                    actionScript = actionScript & "// -->"
                    actionScript = actionScript & "</script>"

                    'bodyCSS指定
                    actionScript = actionScript & "<style type=\'text/css\'>body{margin:0px; background-position:0px 0px;}</style>"
                    actionScript = actionScript & "</HEAD>"
                    actionScript = actionScript & "<BODY background=\'" & bgmenuFile & "\' bgcolor=\'#000000\' scroll=\'no\'>"
                    actionScript = actionScript & "<IMG alt=\'+ curtain\' src=\'" & tmpImageFile & "\'>"
                    actionScript = actionScript & "</BODY></HTML>"

                Case "waitpageaction 33", "waitpageactiond 33", "waitcolumnaction 33", "waitcolumnactiond 33" 'dissolve
                    CType(Form1.panelFrame.Controls("lineFrame" & dan.ToString).Controls("mesBrowser" & dan.ToString), System.Windows.Forms.WebBrowser).Navigate(backslashToslash(homeDir & "\dissolve_curtain.htm?" & dan.ToString))
                    Exit Sub
                Case "waitpageaction 34", "waitpageactiond 34", "waitcolumnaction 34", "waitcolumnactiond 34" 'wipe spring
                    CType(Form1.panelFrame.Controls("lineFrame" & dan.ToString).Controls("mesBrowser" & dan.ToString), System.Windows.Forms.WebBrowser).Navigate(backslashToslash(homeDir & "\spring_curtain.htm?" & dan.ToString))
                    Exit Sub
                Case "waitpageaction 35", "waitpageactiond 35", "waitcolumnaction 35", "waitcolumnactiond 35" 'wipe fadein
                    CType(Form1.panelFrame.Controls("lineFrame" & dan.ToString).Controls("mesBrowser" & dan.ToString), System.Windows.Forms.WebBrowser).Navigate(backslashToslash(homeDir & "\fadein_curtain.htm?" & dan.ToString))
                    Exit Sub
            End Select
        Else
            ' Page mode always clips to the browser size, since page rows do not scroll.
            If icfPanel.page(editPage).message(dan).bmpFile = My.Resources.inputtext Then
                drawText(dan, icfPanel.page(editPage).message(dan).text, icfPanel.page(editPage).message(dan).font, icfPanel.page(editPage).message(dan).fontVertical, True)
            Else
                Try
                    drawBmp(dan, imageDir & bmpDir(icfPanel.page(editPage).message(dan).bmpFile) & ".bmp", True)
                Catch
                    drawText(dan, icfPanel.page(editPage).message(dan).text, icfPanel.page(editPage).message(dan).font, icfPanel.page(editPage).message(dan).fontVertical, True)
                End Try
            End If

            'LineActionFile
            'Page
            bgmenuFile = htmlhead & "/page/" & danNum & "line" & backslashToslash(pafDir(page(editPage).PageAction)) & ".gif"
            'msgImageFile
            tmpImageFile = "./tmp/browser" & dan.ToString & ".png"
            'HTML指定
            actionScript = actionScript & "<HTML><HEAD>"

            'style指定 + bodyCSS指定
            actionScript = actionScript & "<style type=\'text/css\'>body{margin:0px; background-position:0px " & (-32 * dan) & "px;}</style>"
            actionScript = actionScript & "</HEAD>"
            actionScript = actionScript & "<BODY scroll=\'no\' background=\'" & bgmenuFile & "\'>"
            ' The style just above shifts that shared background up by 32 pixels per row (row 2
            ' gets -64px), so each row shows its own band. The message image is forced to
            ' displayDotX by 32 to match that band.
            actionScript = actionScript & "<IMG src=\'" & tmpImageFile & "\' width=\'" & displayDotX & "\' height=\'32\' border=\'0\'>"
            actionScript = actionScript & "</BODY></HTML>"
        End If

        Dim browser As System.Windows.Forms.WebBrowser
        browser = CType(Form1.panelFrame.Controls("lineFrame" & dan.ToString).Controls("mesBrowser" & dan.ToString), System.Windows.Forms.WebBrowser)
        ' The page is injected through a javascript: URL that writes the whole markup as one
        ' single-quoted string.
        browser.Navigate("javascript:document.open();document.write('" & actionScript & "');document.close();")
    End Sub

    ''' <summary>
    ''' Scales a picture into the row's preview and saves it as browser plus the row index, the same
    ''' name browserStart puts in tmpImageFile.
    ''' </summary>
    Public Sub drawBmp(ByVal dan As Integer, ByVal bgImageFile As String, ByVal frameClip As Boolean)
        Dim web_x As Integer = Form1.panelFrame.Controls("lineFrame" & dan.ToString).Controls("mesBrowser" & dan.ToString).Width
        Dim web_y As Integer = Form1.panelFrame.Controls("lineFrame" & dan.ToString).Controls("mesBrowser" & dan.ToString).Height

        Dim originalImage As Bitmap = GU.BmpFileToBitmap32fit(bgImageFile, False)
        Dim originalGraphics As Graphics
        Dim drawBitmap As Bitmap
        ' Clipped output matches the browser exactly; otherwise the height matches the browser and
        ' the width follows the picture's aspect ratio.
        If frameClip = True Then
            drawBitmap = New Bitmap(web_x, web_y)
        Else
            ' Example: a 200 x 32 picture in a 64-high browser gives Int(200 * 64 / 32) = 400
            ' pixels of width.
            Dim Width As Integer = Int(originalImage.Width * web_y / originalImage.Height)
            drawBitmap = New Bitmap(Width, web_y)
        End If

        originalGraphics = Graphics.FromImage(drawBitmap)
        ' The picture is stretched to fill the whole target bitmap.
        originalGraphics.DrawImage(originalImage, 0, 0, drawBitmap.Width, drawBitmap.Height)

        ' White pixels become transparent so the background image shows through.
        drawBitmap.MakeTransparent(Color.White)
        ' A failed save is reported in a message box and not rethrown, so the three Dispose calls
        ' below still run.
        Try
            savePng(drawBitmap, tmpDir & "\browser" + dan.ToString + ".png")
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & tmpDir & "\browser" + dan.ToString + ".png")
        End Try
        originalGraphics.Dispose()
        drawBitmap.Dispose()
        originalImage.Dispose()
    End Sub

    ''' <summary>
    ''' Works like drawBmp, but for text rendered to a bitmap, and it makes black transparent
    ''' instead of white.
    ''' </summary>
    Public Sub drawText(ByVal dan As Integer, ByVal text As String, ByVal font As System.Drawing.Font, ByVal fontVertical As Boolean, ByVal frameClip As Boolean)
        Dim web_x As Integer = Form1.panelFrame.Controls("lineFrame" & dan.ToString).Controls("mesBrowser" & dan.ToString).Width
        Dim web_y As Integer = Form1.panelFrame.Controls("lineFrame" & dan.ToString).Controls("mesBrowser" & dan.ToString).Height

        Dim originalImage As Bitmap = GU.TextToBitmap32fit(text, font, fontVertical, False)
        Dim originalGraphics As Graphics
        Dim drawBitmap As Bitmap
        If frameClip = True Then
            drawBitmap = New Bitmap(web_x, web_y)
        Else
            Dim Width As Integer = Int(originalImage.Width * web_y / originalImage.Height)
            drawBitmap = New Bitmap(Width, web_y)
        End If

        originalGraphics = Graphics.FromImage(drawBitmap)
        ' The text bitmap is copied at its own size rather than scaled; with frameClip, anything
        ' beyond the browser size falls outside drawBitmap.
        originalGraphics.DrawImage(originalImage, 0, 0, originalImage.Width, originalImage.Height)

        ' Black becomes transparent here, unlike white in drawBmp.
        drawBitmap.MakeTransparent(Color.Black)
        Try
            ' Writes to the same browserN.png file as drawBmp, so whichever runs last for a row is
            ' what its preview shows.
            savePng(drawBitmap, tmpDir & "\browser" + dan.ToString + ".png")
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & tmpDir & "\browser" + dan.ToString + ".png")
        End Try
        originalGraphics.Dispose()
        drawBitmap.Dispose()
        originalImage.Dispose()
    End Sub

End Class
