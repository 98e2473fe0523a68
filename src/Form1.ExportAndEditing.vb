' Handles the editor form's menu commands and editing controls: exporting the panel data to a
' chosen folder (usually a removable drive), opening the communication, control, log and version
' dialogs, and editing pages and lines. The editing handlers share the form fields editPage
' (current page index), editDan (selected line, -1 for none) and editStep (current step per line),
' together with the icfPanel model. Each edit follows the same order: hideTextBox writes the
' floating mesTextBox back into the model, the model is changed, then icfPanel.display or
' browserStartSync redraws it.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "イベントハンドラ"


    Private Sub USBメモリーへの書出しUToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles USBメモリーへの書出しUToolStripMenuItem.Click
        Dim exportDialog As FileoutForm
        ' kakutei runs before the folder dialog opens, so whatever it does to the current edit
        ' happens before the export form reads the data.
        kakutei()
        Dim folderDialog As New FolderBrowserDialog
        Dim folder As String = ""
        Dim Drive As DriveInfo
        Dim Drives As DriveInfo()
        ' The loop below keeps overwriting folder, so with several removable drives plugged in the
        ' dialog starts on the last one enumerated; with none, folder stays empty.
        Drives = DriveInfo.GetDrives() 'ドライブ一覧取得
        'ドライブ列挙
        For Each Drive In Drives
            'USBメモリの場合
            If Drive.DriveType = System.IO.DriveType.Removable Then
                folder = Drive.Name
            End If
        Next

        With folderDialog
            ' ダイアログのタイトルを指定する
            .Description = My.Resources.ResourceManager.GetString("folderwrite")
            ' ルートを指定する
            .RootFolder = Environment.SpecialFolder.Desktop
            If folder = "" Then
                .SelectedPath = 0
            Else
                .SelectedPath = folder
            End If
            ' 新しいフォルダを作成するボタンを表示する
            .ShowNewFolderButton = True
            If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' The drive is taken from the root of the chosen path, so a subfolder on a USB
                ' stick still counts as a Removable drive for the checks below.
                Dim Dinfo As New DriveInfo(Path.GetPathRoot(folderDialog.SelectedPath))
                'CDRomはエラー
                If Dinfo.DriveType = IO.DriveType.CDRom Then
                    MsgBox(My.Resources.ResourceManager.GetString("notexported"), MsgBoxStyle.Exclamation, My.Resources.ResourceManager.GetString("failed"))
                    Exit Sub
                End If
                'FATでなければエラー
                If Dinfo.DriveType = IO.DriveType.Removable Then
                    ' Removable drives must be FAT or FAT32; any other format stops the export
                    ' after showing the found format name. Reading DriveFormat can throw, for
                    ' instance when the drive is not ready, and that case gets its own message
                    ' instead.
                    Try
                        If Dinfo.DriveFormat <> "FAT" And Dinfo.DriveFormat <> "FAT32" Then
                            MsgBox(My.Resources.ResourceManager.GetString("usbformat") & Dinfo.DriveFormat & vbCrLf & My.Resources.ResourceManager.GetString("wrongformat") & vbCrLf & My.Resources.ResourceManager.GetString("goodformat"), MsgBoxStyle.Critical, My.Resources.ResourceManager.GetString("warning"))
                            Exit Sub
                        End If
                    Catch ex As Exception
                        MsgBox(My.Resources.ResourceManager.GetString("usbfree") & vbCrLf & My.Resources.ResourceManager.GetString("usbrewrite"), MsgBoxStyle.Critical, My.Resources.ResourceManager.GetString("warning"))
                        Exit Sub
                    End Try
                End If

                ' FileoutForm receives the target folder only through the text of its PathLabel,
                ' and reports a cancel by setting its Tag to "Cancel"; any other Tag value is
                ' treated as a finished export.
                exportDialog = New FileoutForm
                exportDialog.PathLabel.Text = folderDialog.SelectedPath
                exportDialog.ShowDialog()
                If exportDialog.Tag = "Cancel" Then
                    exportDialog.Dispose()
                    Exit Sub
                Else
                    exportDialog.Dispose()

                    ' Only removable targets add the second line telling the user to remove the
                    ' drive.
                    If Dinfo.DriveType = IO.DriveType.Removable Then
                        MsgBox(folderDialog.SelectedPath + " " + My.Resources.ResourceManager.GetString("filecreated") + vbCrLf + My.Resources.ResourceManager.GetString("usbremove"), MsgBoxStyle.Information, My.Resources.ResourceManager.GetString("success"))
                    Else
                        MsgBox(folderDialog.SelectedPath + " " + My.Resources.ResourceManager.GetString("filecreated"), MsgBoxStyle.Information, My.Resources.ResourceManager.GetString("success"))
                    End If
                End If
            Else
                Exit Sub
            End If
        End With
    End Sub


#End Region

#Region "表示"


    Private Sub 表示パネルへの通信登録PToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 表示パネルへの通信登録PToolStripMenuItem.Click
        Dim regist As New SendForm
        regist.ShowDialog()
        regist.Dispose()
    End Sub

    Private Sub 表示パネルへの通信登録PToolStripMenuItem_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles 表示パネルへの通信登録PToolStripMenuItem.MouseEnter
        ' The tooltip shows the connection only in UniPanel mode: host and port for the TCP modes,
        ' port name and settings for the COM modes. Any other commMode leaves the previous tooltip
        ' unchanged.
        If appMode = "UniPanel" Then
            Select Case My.Settings.commMode
                Case "TCP", "TCPDIRECT"
                    表示パネルへの通信登録PToolStripMenuItem.ToolTipText = "TCP[" & My.Settings.ipAddress & " " & My.Settings.tcpPort & "]"
                Case "COM", "COMDIRECT"
                    表示パネルへの通信登録PToolStripMenuItem.ToolTipText = My.Settings.commPort + " [" + My.Settings.commSetting + "]"

            End Select
        Else
            表示パネルへの通信登録PToolStripMenuItem.ToolTipText = ""
        End If

    End Sub

    Private Sub PCからの通信制御PToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PCからの通信制御PToolStripMenuItem.Click
        Dim form As New ControlForm
        form.ShowDialog()
        form.Dispose()
    End Sub
    Private Sub PCからの通信制御PToolStripMenuItem_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PCからの通信制御PToolStripMenuItem.MouseEnter
        ' Unlike the panel registration item, this tooltip is chosen by exportMode and is not
        ' limited to UniPanel mode; other exportMode values leave the tooltip as it was.
        Select Case My.Settings.exportMode
            Case "TCP", "TCPDIRECT"
                PCからの通信制御PToolStripMenuItem.ToolTipText = "TCP[" & My.Settings.ipAddress & " " & My.Settings.tcpPort & "]"
            Case "COM", "COMDIRECT"
                PCからの通信制御PToolStripMenuItem.ToolTipText = My.Settings.commPort + " [" + My.Settings.commSetting + "]"
        End Select
    End Sub

    Private Sub ヘルプHToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles ヘルプHToolStripMenuItem.DropDownOpening
        kakutei()
        ' The version item is visible in every case; the log and debug items appear only in
        ' Develop mode or while Shift is held as the menu opens.
        If appMode = "Develop" Or (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then バージョン情報VToolStripMenuItem.Visible = True : 開発用ログLToolStripMenuItem.Visible = True : デバッグ用情報ToolStripMenuItem.Visible = True Else バージョン情報VToolStripMenuItem.Visible = True : 開発用ログLToolStripMenuItem.Visible = False : デバッグ用情報ToolStripMenuItem.Visible = False
    End Sub

    Private Sub バージョン情報VToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles バージョン情報VToolStripMenuItem.Click
        Dim banner As New bannerForm
        banner.ShowDialog()
        banner.Dispose()
        ' Shift held when the banner closes asks for a lowercased keyword: "step" and "stepc"
        ' switch stepMode on or off and put the form in User mode, "dev" switches it to Develop,
        ' and any other input leaves appMode unchanged.
        If (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then
            Dim stpMode As String = LCase(InputBox("拡張パスを入力してください。", "拡張設定"))
            Select Case stpMode
                Case "step"
                    My.Settings.stepMode = True
                    appMode = "User"
                Case "stepc"
                    My.Settings.stepMode = False
                    appMode = "User"
                Case "dev"
                    appMode = "Develop"
            End Select
        Else
            ' A plain click restores appMode from the saved setting, so Develop mode set by the
            ' keyword lasts only until the next plain click; only stepMode is written to
            ' My.Settings in this handler.
            appMode = My.Settings.appMode
        End If
        My.Settings.Save()
    End Sub

    Private Sub バージョン情報VToolStripMenuItem_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles バージョン情報VToolStripMenuItem.MouseEnter
        バージョン情報VToolStripMenuItem.ToolTipText = appMode
    End Sub

    Private Sub 開発用ログLToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 開発用ログLToolStripMenuItem.Click
        Dim logform As New LogForm
        logform.ShowDialog()
        logform.Dispose()
    End Sub

#End Region

#Region "編集"

    Private Sub デバッグ用情報ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles デバッグ用情報ToolStripMenuItem.Click

    End Sub

    Private Sub panelFrame_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles panelFrame.Click
        ' Clicking the empty frame clears the line selection, so the page-level combos and sliders
        ' treat the next change as having no line to edit.
        editDan = -1
        icfPanel.display()
    End Sub

    Private Sub mesBrowser_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mesBrowser0.MouseClick, mesBrowser1.MouseClick, mesBrowser2.MouseClick, mesBrowser3.MouseClick, mesBrowser4.MouseClick, mesBrowser5.MouseClick, mesBrowser6.MouseClick, mesBrowser7.MouseClick
        ' The line index is the eleventh character of the control name, just after "mesBrowser";
        ' for example "mesBrowser3" gives 3. Only the single digits 0 to 7 occur in the handled
        ' controls.
        editDan = Val(Mid(sender.name, 11, 1))
        ' The model is saved and redrawn before the text box is moved, so the box is placed over
        ' the freshly drawn browser of the chosen line.
        icfPanel.mesTextBoxSaveLoad()
        icfPanel.display()

        ' The box's position is the sum of the offsets of panelFrame, the line's lineFrame and its
        ' mesBrowser. BoundsSpecified.Location makes the zero width and height arguments be
        ' ignored.
        mesTextBox.SetBounds(panelFrame.Left + panelFrame.Controls("lineFrame" + editDan.ToString).Left + panelFrame.Controls("lineFrame" + editDan.ToString).Controls("mesBrowser" + editDan.ToString).Left, panelFrame.Top + panelFrame.Controls("lineFrame" + editDan.ToString).Top + panelFrame.Controls("lineFrame" + editDan.ToString).Controls("mesBrowser" + editDan.ToString).Top, 0, 0, BoundsSpecified.Location)

        ' The box first sizes itself to its font; if that gives 32 pixels or less, AutoSize is
        ' turned off and the height fixed at 32, so small fonts still get a box that is easy to
        ' click.
        mesTextBox.AutoSize = True
        If mesTextBox.Height <= 32 Then
            mesTextBox.AutoSize = False
            mesTextBox.Height = 32
        End If

        ' A line in step mode (linef true) takes its content from the current step of that line,
        ' otherwise from the line's message on the current page. The text box is shown only when
        ' that content's bmpFile equals the "inputtext" resource string, the marker for typed
        ' text.
        If icfPanel.linef(editDan) Then
            If icfPanel.line(editDan).stepmessage(editStep(editDan)).bmpFile = My.Resources.ResourceManager.GetString("inputtext") Then
                If Not mesTextBox.Visible Then
                    mesTextBox.Visible = True
                End If
            Else
                If mesTextBox.Visible Then
                    mesTextBox.Visible = False
                End If
            End If
        Else
            If icfPanel.page(editPage).message(editDan).bmpFile = My.Resources.ResourceManager.GetString("inputtext") Then
                If Not mesTextBox.Visible Then
                    mesTextBox.Visible = True
                End If
            Else
                If mesTextBox.Visible Then
                    mesTextBox.Visible = False
                End If
            End If
        End If
    End Sub


#Region "ページタイムライン"
    Private Sub pageSlider_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pageSlider.MouseDown
        Dim tStart As Integer '目盛開始点
        Dim tEnd As Integer
        Dim tNow As Integer
        Dim tStp As Integer
        ' The tick scale runs from 12 pixels inside the slider's left edge to 3 pixels inside its
        ' right edge, in the same screen X space as Cursor.Position.
        tStart = Me.Left + PageTimeLineFrame.Left + pageSlider.Left + 12
        tEnd = Me.Left + PageTimeLineFrame.Left + pageSlider.Left + pageSlider.Width - 3
        tNow = Cursor.Position.X
        Try
            ' tStp is the pixel gap between page ticks and the value rounds to the nearest tick.
            ' Example: a span of 200 and 5 pages give tStp 50; a click 70 pixels past tStart gives
            ' (70+25)\50+1 = 2, so editPage becomes 1.
            tStp = (tEnd - tStart) \ (icfPanel.pageNum - 1)
            pageSlider.Value = (tNow + (tStp \ 2) - tStart) \ tStp + 1
        Catch
            ' Any failure, such as division by zero with one page or a value outside the slider
            ' range, leaves the slider on the current page.
            pageSlider.Value = editPage + 1
        End Try
        editPage = pageSlider.Value - 1
        icfPanel.display()
    End Sub

    Private Sub pageSlider_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pageSlider.Scroll
        ' Slider values start at 1 while editPage starts at 0.
        editPage = pageSlider.Value - 1
        icfPanel.display()
    End Sub


#Region "pageAction"
    Private Sub pageActionCombo_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pageActionCombo.DragDrop
        Dim filename As String
        filename = e.Data.GetData(GetType(String))
        ' The dropped data is read as plain text, such as a dragged file name, and handed to
        ' pafDrop.
        pafDrop(filename)
    End Sub

    Private Sub pageActionCombo_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pageActionCombo.DragEnter
        ' Only text data is accepted; for anything else Effect stays at its default and the drop
        ' is refused.
        If e.Data.GetDataPresent(GetType(String)) Then
            e.Effect = DragDropEffects.Link
        End If
    End Sub
    Private Sub pageActionCombo_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles pageActionCombo.KeyPress
        ' Enter in the combo runs LoadPageAction; other keys are left to the combo.
        If e.KeyChar = ControlChars.Cr Then
            LoadPageAction()
        End If
    End Sub

    Public Sub pageActionCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pageActionCombo.SelectedIndexChanged
        ' Nothing is stored while no line is selected. hideTextBox runs first so typed text and
        ' font are written to the model before the page action changes and the browser is
        ' resynced.
        If editDan <> -1 Then
            hideTextBox()
            icfPanel.page(editPage).PageAction = pageActionCombo.Text
            icfPanel.browserStartSync(editDan)

            If mesTextBox.Visible Then
                mesTextBox.Visible = False
            End If

            ' DoEvents lets the pending redraw messages run before focus is returned to the combo,
            ' so the user can keep choosing with the keyboard.
            My.Application.DoEvents()
            pageActionCombo.Focus()
        End If
    End Sub
#End Region


#Region "bmpFile"
    Private Sub bmpCombo_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles bmpCombo.DragDrop
        Dim filename As String
        filename = e.Data.GetData(GetType(String))
        bmpDrop(filename)
    End Sub

    Private Sub bmpCombo_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles bmpCombo.DragEnter
        If e.Data.GetDataPresent(GetType(String)) Then
            e.Effect = DragDropEffects.Link
        End If
    End Sub
    Private Sub bmpCombo_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles bmpCombo.KeyPress
        If e.KeyChar = ControlChars.Cr Then
            LoadBmpFileName()
            My.Application.DoEvents()
            bmpCombo.Focus()
        End If
    End Sub


    Public Sub bmpCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bmpCombo.SelectedIndexChanged
        If editDan <> -1 Then
            ' The picture file belongs to the selected line's message on the current page; the
            ' font button is shown only while that file is the "inputtext" marker, since only
            ' typed text has a font.
            icfPanel.page(editPage).message(editDan).bmpFile = bmpCombo.Text
            icfPanel.browserStartSync(editDan)

            If icfPanel.page(editPage).message(editDan).bmpFile = My.Resources.ResourceManager.GetString("inputtext") Then
                If Not fontCommand.Visible Then
                    fontCommand.Visible = True
                End If
            Else
                If fontCommand.Visible Then
                    fontCommand.Visible = False
                End If
            End If


            ' The text box is hidden without being positioned again; it reappears on the next
            ' click on the line's browser.
            If mesTextBox.Visible Then
                mesTextBox.Visible = False
            End If

            My.Application.DoEvents()
            bmpCombo.Focus()
        End If
    End Sub
#End Region
#End Region


#Region "メッセージフォント"
    Private Sub fontCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fontCommand.Click
        Dim fontD As FontDialog
        Try
            ' The dialog allows sizes 8 to 72 and vertical fonts, and starts from the font stored
            ' in the selected line's message on the current page.
            fontD = New FontDialog
            With fontD

                ' 最小フォントサイズを8に設定する
                .MinSize = 8
                ' 最大フォントサイズを72に設定する
                .MaxSize = 72
                ' 存在しないフォントやスタイルはメッセージボックスに表示する
                .FontMustExist = True
                ' 縦書きフォントを表示する
                .AllowVerticalFonts = True
                ' 色選択を表示しない
                .ShowColor = False
                ' 取り消し線などのオプションを表示しない
                .ShowEffects = False
                ' 固定ピッチフォントに限定しない
                .FixedPitchOnly = False
                ' ベクターフォントを許可する
                .AllowVectorFonts = True
                ' 初期選択フォントを設定する
                .Font = icfPanel.page(editPage).message(editDan).font
            End With
            If fontD.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' テキストボックスにフォントを適用する
                mesTextBox.Font = fontD.Font
                ' A new font is built from name, size, bold and italic only. GdiVerticalFont true
                ' means the family was chosen in its vertical form, so "@" is put back in front of
                ' the name to keep the text box in vertical writing.
                Dim tmpStyle As FontStyle = FontStyle.Regular
                If fontD.Font.Bold Then tmpStyle = tmpStyle Or FontStyle.Bold
                If fontD.Font.Italic Then tmpStyle = tmpStyle Or FontStyle.Italic
                If fontD.Font.GdiVerticalFont Then
                    mesTextBox.Font = New Font("@" & fontD.Font.Name, fontD.Font.Size, tmpStyle)

                Else
                    mesTextBox.Font = New Font(fontD.Font.Name, fontD.Font.Size, tmpStyle)

                End If

                ' hideTextBox stores the new font, and its vertical flag, in the model and hides
                ' the box, so a font change ends the current text edit.
                hideTextBox()
            End If
        Catch ex As Exception
            ' Any exception, from the dialog or from building the font, ends with the same warning
            ' and leaves the model unchanged.
            MsgBox(My.Resources.ResourceManager.GetString("wrongfont"), MsgBoxStyle.Critical, My.Resources.ResourceManager.GetString("warning"))
        End Try
    End Sub
#End Region

#Region "hiddens"

    Private Sub hideTextBox()
        ' With a line selected, the box's text, font and vertical flag go to the current step of a
        ' step-mode line, or to the line's message on the current page otherwise, and that line is
        ' resynced. The box is hidden even when no line is selected.
        If editDan <> -1 Then
            If icfPanel.linef(editDan) Then
                icfPanel.line(editDan).stepmessage(editStep(editDan)).text = mesTextBox.Text
                icfPanel.line(editDan).stepmessage(editStep(editDan)).font = mesTextBox.Font
                icfPanel.line(editDan).stepmessage(editStep(editDan)).fontVertical = mesTextBox.Font.GdiVerticalFont
            Else
                icfPanel.page(editPage).message(editDan).text = mesTextBox.Text
                icfPanel.page(editPage).message(editDan).font = mesTextBox.Font
                icfPanel.page(editPage).message(editDan).fontVertical = mesTextBox.Font.GdiVerticalFont
            End If
            icfPanel.browserStartSync(editDan)
        End If
        mesTextBox.Visible = False
    End Sub

#End Region


#Region "ラインタイムライン"
    Private Sub stepSlider_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles stepSlider.MouseDown
        Dim tStart As Integer '目盛開始点
        Dim tEnd As Integer
        Dim tNow As Integer
        Dim tStp As Integer
        ' The same tick calculation as the page slider, but over the steps of the selected line,
        ' so it depends on editDan pointing at a valid line.
        tStart = Me.Left + LineTimeLineFrame.Left + stepSlider.Left + 12
        tEnd = Me.Left + LineTimeLineFrame.Left + stepSlider.Left + stepSlider.Width - 3
        tNow = Cursor.Position.X
        Try
            tStp = (tEnd - tStart) \ (icfPanel.line(editDan).stepNum - 1)
            stepSlider.Value = (tNow + (tStp \ 2) - tStart) \ tStp + 1
        Catch
            ' On any failure, such as a line with one step, the slider returns to the line's
            ' current step.
            stepSlider.Value = editStep(editDan) + 1
        End Try
        ' editStep holds a separate current step for each line; only the selected line's entry
        ' changes.
        editStep(editDan) = stepSlider.Value - 1
        icfPanel.display()
    End Sub

    Private Sub stepSlider_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stepSlider.Scroll
        editStep(editDan) = stepSlider.Value - 1
        icfPanel.display()
    End Sub

#Region "lineAction"
    Private Sub lineActionCombo_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lineActionCombo.DragDrop
        Dim filename As String
        filename = e.Data.GetData(GetType(String))
        ' Dropped text goes to lafDrop, the line-action counterpart of pafDrop.
        lafDrop(filename)
    End Sub

    Private Sub lineActionCombo_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lineActionCombo.DragEnter
        If e.Data.GetDataPresent(GetType(String)) Then
            e.Effect = DragDropEffects.Link
        End If
    End Sub

    Private Sub lineActionCombo_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles lineActionCombo.KeyPress
        If e.KeyChar = ControlChars.Cr Then
            LoadLineAction()
        End If
    End Sub

    Public Sub lineActionCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lineActionCombo.SelectedIndexChanged
        If editDan <> -1 Then
            ' As with the page action, the text box is written back before the step action of the
            ' selected line's current step is replaced.
            hideTextBox()
            icfPanel.line(editDan).stepmessage(editStep(editDan)).stepAction = lineActionCombo.Text
            icfPanel.browserStartSync(editDan)

            If mesTextBox.Visible Then
                mesTextBox.Visible = False
            End If

            My.Application.DoEvents()
            lineActionCombo.Focus()
        End If
    End Sub
#End Region

#Region "lbmpFile"
    Private Sub lBmpCombo_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lBmpCombo.DragDrop
        Dim filename As String
        filename = e.Data.GetData(GetType(String))
        ' The step picture combo uses the same bmpDrop as the page picture combo.
        bmpDrop(filename)
    End Sub

    Private Sub lBmpCombo_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lBmpCombo.DragEnter
        If e.Data.GetDataPresent(GetType(String)) Then
            e.Effect = DragDropEffects.Link
        End If
    End Sub

    Private Sub lBmpCombo_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles lBmpCombo.KeyPress
        If e.KeyChar = ControlChars.Cr Then
            ' Unlike bmpCombo, focus is not given back to the combo after loading.
            LoadBmpFileName()
        End If
    End Sub


    Public Sub lBmpCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lBmpCombo.SelectedIndexChanged
        If editDan <> -1 Then
            ' The picture is stored on the current step of the selected line, and lFontCommand is
            ' shown only while it is the "inputtext" marker.
            icfPanel.line(editDan).stepmessage(editStep(editDan)).bmpFile = lBmpCombo.Text
            icfPanel.browserStartSync(editDan)

            If icfPanel.line(editDan).stepmessage(editStep(editDan)).bmpFile = My.Resources.ResourceManager.GetString("inputtext") Then
                If Not lFontCommand.Visible Then
                    lFontCommand.Visible = True
                End If
            Else
                If lFontCommand.Visible Then
                    lFontCommand.Visible = False
                End If
            End If

            If mesTextBox.Visible Then
                mesTextBox.Visible = False
            End If

            My.Application.DoEvents()
            lBmpCombo.Focus()
        End If
    End Sub
#End Region
#End Region


#Region "ページ送りコマンド"
    Private Sub lFontCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lFontCommand.Click
        Dim fontD As FontDialog
        Try
            ' Same dialog as fontCommand, but the starting font comes from the selected line's
            ' current step and AllowVectorFonts keeps its default.
            fontD = New FontDialog
            With fontD

                ' 最小フォントサイズを8に設定する
                .MinSize = 8
                ' 最大フォントサイズを72に設定する
                .MaxSize = 72
                ' 存在しないフォントやスタイルはメッセージボックスに表示する
                .FontMustExist = True
                ' 縦書きフォントを表示する
                .AllowVerticalFonts = True
                ' 色選択を表示しない
                .ShowColor = False
                ' 取り消し線などのオプションを表示しない
                .ShowEffects = False
                ' 固定ピッチフォントに限定しない
                .FixedPitchOnly = False
                ' 初期選択フォントを設定する
                .Font = icfPanel.line(editDan).stepmessage(editStep(editDan)).font
            End With
            If fontD.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' テキストボックスにフォントを適用する
                mesTextBox.Font = fontD.Font
                Dim tmpStyle As FontStyle = FontStyle.Regular
                If fontD.Font.Bold Then tmpStyle = tmpStyle Or FontStyle.Bold
                If fontD.Font.Italic Then tmpStyle = tmpStyle Or FontStyle.Italic
                If fontD.Font.GdiVerticalFont Then
                    mesTextBox.Font = New Font("@" & fontD.Font.Name, fontD.Font.Size, tmpStyle)
                Else
                    mesTextBox.Font = New Font(fontD.Font.Name, fontD.Font.Size, tmpStyle)
                End If
                ' hideTextBox writes the font into that step, since it follows linef of the
                ' selected line.
                hideTextBox()
            End If
        Catch ex As Exception
            MsgBox(My.Resources.ResourceManager.GetString("wrongfont"), MsgBoxStyle.Critical, My.Resources.ResourceManager.GetString("warning"))
        End Try
    End Sub

    Private Sub pageLeftCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pageLeftCommand.Click
        Dim tmpPage As PageClass

        If editPage >= 1 Then
            ' Each slot receives a Clone instead of the other slot's reference; editPage follows
            ' the moved page so it stays selected.
            tmpPage = icfPanel.page(editPage - 1).Clone
            icfPanel.page(editPage - 1) = icfPanel.page(editPage).Clone
            icfPanel.page(editPage) = tmpPage.Clone
            editPage = editPage - 1
            ' With no line selected, the box was saved when the selection was cleared, and a Tag
            ' still naming a swapped page would write it into the other page: it is cleared.
            If editDan = -1 Then mesTextBox.Tag = "" Else mesTextBox.Tag = "Page," & editPage & "," & editDan
            icfPanel.display()
        End If
    End Sub

    Private Sub pageRightCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pageRightCommand.Click
        Dim tmpPage As PageClass
        ' Swaps the current page with the next one; the check keeps editPage+1 within pageNum. The
        ' Tag is handled as in the left swap, with the new index.
        If editPage <= icfPanel.pageNum - 2 Then
            tmpPage = icfPanel.page(editPage + 1).Clone
            icfPanel.page(editPage + 1) = icfPanel.page(editPage).Clone
            icfPanel.page(editPage) = tmpPage.Clone
            editPage = editPage + 1
            If editDan = -1 Then mesTextBox.Tag = "" Else mesTextBox.Tag = "Page," & editPage & "," & editDan
            icfPanel.display()
        End If
    End Sub

    Private Sub pageMoverightCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pageMoverightCommand.Click
        ' Moves between pages without saving; the text box is hidden and its contents are not
        ' written back.
        If editPage < icfPanel.pageNum - 1 Then
            editPage = editPage + 1
            icfPanel.display()
            mesTextBox.Visible = False
        End If
    End Sub

    Private Sub pageMoveLeftCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pageMoveLeftCommand.Click
        If editPage >= 1 Then
            editPage = editPage - 1
            icfPanel.display()
            mesTextBox.Visible = False
        End If
    End Sub

    Private Sub pageIncCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pageIncCommand.Click
        Dim i As Integer
        ' Pages are capped at 50. The loop shifts every page after the current one up by one slot,
        ' last first, so none is overwritten. Example: pageNum 3 becomes 4 with editPage 1, so i
        ' runs only at 3 and page(3) takes page(2), freeing slot 2.
        If icfPanel.pageNum < 50 Then
            icfPanel.pageNum = icfPanel.pageNum + 1
            上書き保存SToolStripMenuItem.Enabled = True

            For i = icfPanel.pageNum - 1 To editPage + 2 Step -1
                icfPanel.page(i) = icfPanel.page(i - 1)
            Next

            ' The free slot gets an empty page, replaced below by a clone when Ctrl is held.
            icfPanel.page(editPage + 1) = New PageClass

            ' Holding Ctrl makes the new page a clone of the current one, carrying over the text
            ' and font still in the text box for the selected line, if one is selected.
            If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                icfPanel.page(editPage + 1) = icfPanel.page(editPage).Clone
                If editDan >= 0 Then
                    icfPanel.page(editPage + 1).message(editDan).text = mesTextBox.Text
                    icfPanel.page(editPage + 1).message(editDan).font = mesTextBox.Font
                End If
            End If

            ' The new page becomes the current one.
            editPage = editPage + 1
            ' With no line selected, a Tag still naming a moved page is cleared, as in the swaps.
            If editDan = -1 Then mesTextBox.Tag = ""
            icfPanel.display()
        End If
    End Sub

    Private Sub pageDecCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pageDecCommand.Click
        Dim i As Integer
        ' At least one page always remains. The loop moves each later page down one slot over the
        ' current page. Example: pageNum 4 and editPage 1 give page(1)=page(2) and
        ' page(2)=page(3), then pageNum 3.
        If icfPanel.pageNum >= 2 Then
            For i = editPage + 1 To icfPanel.pageNum - 1
                icfPanel.page(i - 1) = icfPanel.page(i)
            Next
            icfPanel.pageNum = icfPanel.pageNum - 1
            上書き保存SToolStripMenuItem.Enabled = True
            ' When the last page was deleted editPage moves back one. Example: pageNum 4 and
            ' editPage 3 run no loop steps; pageNum becomes 3, so editPage becomes 2.
            If editPage > icfPanel.pageNum - 1 Then editPage = editPage - 1
            ' The Tag is cleared in every case here, since the page it named may have been removed
            ' or moved.
            mesTextBox.Tag = ""
            icfPanel.display()
            icfPanel.browserStartSync(editDan)
            mesTextBox.Visible = False
        End If
    End Sub
#End Region
#End Region

End Class
