' Runs the main form's start-up, accepts dragged .zaltevan files or addresses, moves editing
' between lines from the keyboard, and drives the File, Tools and Export menus. Start-up creates
' working folders under a drive-root "zaltevan" folder, sets the panel dot size from the display
' type, and then calls panelReset to build icfPanel from saved settings. backupData records the
' baseline that compData later compares against. Each action that replaces the document (drop,
' open, new) asks changedSaveCheck before loading or resetting, and afterwards calls
' icfPanel.layout and then display. The window title also holds the current file path, and the
' "untitled" resource name marks a document that has never been saved.
Imports System.IO
Imports System.Text
Imports System.Drawing.Text
Imports System.Deployment.Application

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets only the cursor effect. Its checks match Form1_DragDrop, so a change to the accepted
    ''' extension belongs in both handlers. A dropped string is judged by its extension alone, so
    ''' any text ending in ".zaltevan" is accepted.
    ''' </summary>
    Private Sub Form1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter

        ' ドラッグされているデータの種類をチェックする
        If e.Data.GetDataPresent(GetType(String)) Then
            Dim url As String
            url = e.Data.GetData(GetType(String))

            ' Lower-casing first makes ".ZALTEVAN" match too. A string is shown as Link, a file as
            ' Copy.
            If IO.Path.GetExtension(url.ToLower) = ".zaltevan" Then

                'ドラッグされているデータが文字列の場合は Link を表示する
                e.Effect = DragDropEffects.Link
                Exit Sub
            End If
        End If

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim files As String()
            files = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())
            If files.Length > 0 Then
                ' Only the first of several dropped files is checked; the others are ignored here
                ' and in DragDrop.
                If IO.Path.GetExtension(files(0)).ToLower = ".zaltevan" Then

                    'ドラッグされているデータがファイルの場合は Copy を表示する
                    e.Effect = DragDropEffects.Copy
                    Exit Sub
                End If
            End If
        End If

        '上記以外の時は、ドロップを受け付けない
        e.Effect = DragDropEffects.None
    End Sub

    ''' <summary>
    ''' A dropped string is treated as an address. It is downloaded into tmpDir as
    ''' download.zaltevan, replacing any earlier download, and loaded under the untitled title, so a
    ''' later save asks for a name. A dropped file is loaded from files(0), and its path becomes the
    ''' title, so Overwrite save writes back to that file.
    ''' </summary>
    Private Sub Form1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop

        '文字列が渡されたか調べる
        If e.Data.GetDataPresent(GetType(String)) Then
            'ファイルのときはそのパスを取得する
            Dim url As String = e.Data.GetData(GetType(String))

            If IO.Path.GetExtension(url.ToLower) = ".zaltevan" Then

                Dim filename As String = tmpDir & "\download.zaltevan"
                Dim wc As New Net.WebClient()

                ' ダウンロード実行
                Try
                    ' Any exception from DownloadFile, for example an unreachable address, goes to
                    ' the Catch, which shows an error and returns before the current document is
                    ' touched.
                    wc.DownloadFile(url, filename)
                    wc.Dispose()         ' Webクライアント開放
                Catch
                    wc.Dispose()
                    MsgBox("Download Error!", MsgBoxStyle.Critical, "ERROR")
                    Exit Sub
                End Try

                ' Cancel in the prompt, or a cancelled Save As, returns False and stops here; the
                ' downloaded file stays in tmpDir.
                If changedSaveCheck() = False Then Exit Sub

                If loadData(filename) = True Then

                    Me.Text = My.Resources.ResourceManager.GetString("untitled") + ".zaltevan"
                    icfPanel.layout()
                    icfPanel.display()

                    saveMySettings()
                End If

                Exit Sub

            End If
        End If

        'ファイルが渡されたか調べる
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            'ファイルのときはそのパスを取得する
            Dim files As String()
            files = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())

            If files.Length > 0 Then
                If IO.Path.GetExtension(files(0)).ToLower = ".zaltevan" Then

                    If changedSaveCheck() = False Then Exit Sub

                    ' The title and panel change only when loadData reports success.
                    If loadData(files(0)) = True Then
                        Me.Text = files(0)

                        icfPanel.layout()
                        icfPanel.display()

                        saveMySettings()
                    End If

                    Exit Sub

                End If
            End If
        End If

        e.Effect = DragDropEffects.None

    End Sub

#Region "メニューイベント"
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim i As Integer

        Me.DoubleBuffered = True
        ' Later code finds each browser by the strings "lineFrame"+i and then "mesBrowser"+i, so
        ' each must sit inside its own frame under exactly that name. AllowWebBrowserDrop False
        ' stops a drop from navigating the browser.
        lineFrame0.Controls.Add(mesBrowser0)
        mesBrowser0.Name = "mesBrowser0"
        mesBrowser0.AllowWebBrowserDrop = False

        lineFrame1.Controls.Add(mesBrowser1)
        mesBrowser1.Name = "mesBrowser1"
        mesBrowser1.AllowWebBrowserDrop = False

        lineFrame2.Controls.Add(mesBrowser2)
        mesBrowser2.Name = "mesBrowser2"
        mesBrowser2.AllowWebBrowserDrop = False

        lineFrame3.Controls.Add(mesBrowser3)
        mesBrowser3.Name = "mesBrowser3"
        mesBrowser3.AllowWebBrowserDrop = False

        lineFrame4.Controls.Add(mesBrowser4)
        mesBrowser4.Name = "mesBrowser4"
        mesBrowser4.AllowWebBrowserDrop = False

        lineFrame5.Controls.Add(mesBrowser5)
        mesBrowser5.Name = "mesBrowser5"
        mesBrowser5.AllowWebBrowserDrop = False

        lineFrame6.Controls.Add(mesBrowser6)
        mesBrowser6.Name = "mesBrowser6"
        mesBrowser6.AllowWebBrowserDrop = False

        lineFrame7.Controls.Add(mesBrowser7)
        mesBrowser7.Name = "mesBrowser7"
        mesBrowser7.AllowWebBrowserDrop = False

        ' --- スプラッシュ画面の表示

        Dim splashf As New BannerSoonForm
        ' The first banner is modeless and stays up while the modal bannerForm runs and while the
        ' rest of start-up works; it is closed at the end of this method.
        splashf.Show()
        Dim splash As New bannerForm
        splash.ShowDialog()
        splash.Dispose()
        splashf.Refresh()

        ' Holding Shift at start-up prompts for an extension word, compared in lower case. "step"
        ' and "stepc" switch stepMode on or off with appMode "User", and "dev" gives "Develop".
        ' Any other answer leaves appMode unassigned here and skips the saved setting.
        If My.Computer.Keyboard.ShiftKeyDown = True Then
            Dim exopt As String = LCase(InputBox("拡張パスを入力してください。", "拡張設定"))
            If exopt = "step" Then
                My.Settings.stepMode = True
                appMode = "User"
            ElseIf exopt = "stepc" Then
                My.Settings.stepMode = False
                appMode = "User"
            ElseIf exopt = "dev" Then
                appMode = "Develop"
            End If
        Else
            appMode = My.Settings.appMode
        End If

        ' This persists stepMode. An appMode chosen at the prompt is held only in the field, so
        ' the next normal start reads My.Settings.appMode again.
        My.Settings.Save()

        ' ----- ディレクトリの設定
        'アプリケーションのパスを取得
        appDir = My.Application.Info.DirectoryPath
        ' The drive of Common Program Files plus "\zaltevan", e.g. "C:\Program Files\Common Files"
        ' gives "C:\zaltevan". Where that path is empty, as on a system without drive letters, it
        ' gives "\zaltevan".
        icfDir = Mid(Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles), 1, 2) + "\zaltevan"
        Directory.CreateDirectory(icfDir)
        ' A specific culture falls back to its parent, so "ja-JP" gives "C:\zaltevan\ja"; each language
        ' keeps its own working folders.
        If My.Application.UICulture.IsNeutralCulture Then
            homeDir = Mid(Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles), 1, 2) + "\zaltevan\" + My.Application.UICulture.Name
        Else
            homeDir = Mid(Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles), 1, 2) + "\zaltevan\" + My.Application.UICulture.Parent.Name
        End If

        Directory.CreateDirectory(homeDir)

        ' tmpDir receives the file downloaded by a string drop. The empty dummy.htm created next
        ' is the page each line browser first navigates to.
        tmpDir = homeDir + "\tmp"
        Directory.CreateDirectory(tmpDir)

        'dummy ファイルを作成
        Using fs As FileStream = IO.File.Create(homeDir + "\dummy.htm")
        End Using

        ' initialized データがない場合は、取り込みと解凍の処理を行う ----------
        If My.Settings.initialized = False Then
            ' initialLoad runs until it returns True. A False result leaves initialized unset, so
            ' it is tried again on the next start.
            If initialLoad() = True Then
                My.Settings.initialized = True
                My.Settings.Save()
            End If
        End If

        ' 標準フォーマット（iPD-011）を設定 ---------
        If My.Settings.displayType = "" Then
            My.Settings.displayType = "iPD-011"
            My.Settings.Save()
        End If

        ' Any other display type leaves displayDotX and displayDotY at their current values.
        Select Case My.Settings.displayType
            Case "iPD-011"
                displayDotX = 384
                displayDotY = 32
            Case "iPD-004"
                displayDotX = 512
                displayDotY = 32
        End Select

        ' ----- ページデータ関連 iPD-011を作業の基準ディレクトリとする ----- 
        'アクションフォルダの作成
        If My.Settings.displayType = "iPD-011" Then
            ' The default type uses plain folder names and other types get a suffix, e.g.
            ' "iPD-004" gives "...\actfiles_iPD-004", so each type keeps separate action and
            ' bitmap folders.
            actDir = homeDir + "\actfiles"
        Else
            actDir = homeDir + "\actfiles_" + My.Settings.displayType
        End If
        Directory.CreateDirectory(actDir)


        ' ----- ビットマップ関連 iPD-011を作業の基準ディレクトリとする ----- 
        If My.Settings.displayType = "iPD-011" Then
            imageDir = homeDir + "\bmpfiles"
        Else
            imageDir = homeDir + "\bmpfiles_" + My.Settings.displayType
        End If
        Directory.CreateDirectory(imageDir)

        ' ----- トランジション関連 ----------------------------------
        IO.File.WriteAllText(homeDir + "\spring.htm", My.Resources.spring_htm)
        ' These and spring.htm above are written from resources on every start, replacing whatever
        ' is on disk.
        IO.File.WriteAllText(homeDir + "\spring_fadeout.htm", My.Resources.spring_fadeout_htm)
        IO.File.WriteAllText(homeDir + "\spring_curtain.htm", My.Resources.spring_curtain_htm)
        IO.File.WriteAllText(homeDir + "\dissolve.htm", My.Resources.dissolve_htm)
        IO.File.WriteAllText(homeDir + "\dissolve_fadeout.htm", My.Resources.dissolve_fadeout_htm)
        IO.File.WriteAllText(homeDir + "\dissolve_curtain.htm", My.Resources.dissolve_curtain_htm)
        IO.File.WriteAllText(homeDir + "\fadein.htm", My.Resources.fadein_htm)
        IO.File.WriteAllText(homeDir + "\fadein_fadeout.htm", My.Resources.fadein_fadeout_htm)
        IO.File.WriteAllText(homeDir + "\fadein_curtain.htm", My.Resources.fadein_curtain_htm)

        ' These values must be set before the loop below, which sizes each browser from
        ' GU.moduleDotX; e.g. displayDotX 384 gives the name "GU384X32".
        GU.moduleName = "GU" + displayDotX.ToString + "X32"
        GU.moduleDotX = displayDotX
        GU.moduleDotY = 32

        ' ----- 作業用ディレクトリの設定
        If My.Settings.workDir = "" Then
            ' Applies only when the setting is empty; the user's Personal folder plus "\zaltevan"
            ' becomes the working folder.
            workDir = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\zaltevan"
        End If

        'ブラウザコントロールにサイズを設定

        For i = 0 To DANMAX
            ' Each index from 0 to DANMAX needs a matching lineFrame and mesBrowser to be found by
            ' name. Each browser is placed at 16,15 and sized to the dot width by 32 rows.
            panelFrame.Controls("lineFrame" + i.ToString).Controls("mesBrowser" + i.ToString).SetBounds(16, 15, GU.moduleDotX, GU.moduleDotY)
            CType(panelFrame.Controls("lineFrame" + i.ToString).Controls("mesBrowser" + i.ToString), ExWebBrowser).Navigate(homeDir + "\dummy.htm")
        Next

        mesTextBox.AutoSize = False
        ' AutoSize is turned off first so the height can be set. BoundsSpecified.Size changes only
        ' width and height, e.g. 512 by 32 for iPD-004.
        mesTextBox.SetBounds(0, 0, displayDotX, displayDotY, System.Windows.Forms.BoundsSpecified.Size)

        'icfPanelを作成
        Call panelReset()
        ' panelReset has to come before layout and display because it replaces icfPanel with a new
        ' object.
        icfPanel.layout()
        icfPanel.display()


        ' Formのタイトル変更 --------------------------------------------
        Me.Text = My.Resources.ResourceManager.GetString("untitled") + ".zaltevan"
        上書き保存SToolStripMenuItem.Enabled = False

        ' Records the freshly built state as the baseline, so compData reports no change until the
        ' user edits.
        backupData()

        icfPanel.browserStartSync(-1)

        splashf.Close()

    End Sub

    Public Sub panelReset()

        Dim i As Integer

        ' icfPanel 設定をMySettingsから取り込む ---------------------------------------------------

        icfPanel = New PanelClass

        icfPanel.danNum = My.Settings.danNum

        ' パネルの持つ各々のラインの表示状態を設定する
        LoadPageAction()
        LoadLineAction()
        LoadBmpFileName()


        Dim lf As String() = New String(DANMAX) {}
        Try
            lf = My.Settings.linefstr.Split(",")
        Catch
            For i = 0 To DANMAX
                lf(i) = "0"
            Next
            lf(0) = "1"
        End Try

        For i = 0 To DANMAX
            If lf(i) = "1" Then
                icfPanel.linef(i) = True
            Else
                icfPanel.linef(i) = False
            End If
        Next

        editDan = -1
        editPage = 0

        For i = 0 To DANMAX
            editStep(i) = 0
        Next
        mesTextBox.Tag = ""
    End Sub
    ''' <summary>
    ''' Masking with KeyCode drops the modifier bits, so Shift+Escape still matches Escape, and
    ''' Shift is read from the keyboard instead. Returning True marks the key as handled, so the
    ''' form does no default processing for it. Up and Down do nothing while no line is being
    ''' edited.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean

        Dim kc As Keys
        kc = keyData And Keys.KeyCode

        If kc = Keys.Escape Then
            If My.Computer.Keyboard.ShiftKeyDown = True Then
                Dim vf As New ViewForm()
                vf.ShowDialog()
            Else
                editDan = -1
                icfPanel.display()
            End If
            Return True
        ElseIf kc = Keys.Enter Then
            hideTextBox()
            Return True
        ElseIf kc = Keys.Up Then
            If editDan <> -1 Then
                If mesTextBox.Visible Then
                    mesTextBox.Visible = False
                End If
                ' The move wraps around. With danNum 4, Up from 0 gives (0+4-1) Mod 4 = 3, and
                ' Down from 3 gives (3+1) Mod 4 = 0.
                editDan = (editDan + icfPanel.danNum - 1) Mod icfPanel.danNum
                icfPanel.mesTextBoxSaveLoad()
                icfPanel.display()
            End If
            Return True
        ElseIf kc = Keys.Down Then
            If editDan <> -1 Then
                If mesTextBox.Visible Then
                    mesTextBox.Visible = False
                End If
                editDan = (editDan + 1) Mod icfPanel.danNum
                icfPanel.mesTextBoxSaveLoad()
                icfPanel.display()
            End If
            Return True
        End If

        Return MyBase.ProcessDialogKey(keyData)
    End Function

    ''' <summary>
    ''' Ends line editing by clearing editDan and redrawing; the File and Tools menus call it as
    ''' they open.
    ''' </summary>
    Public Sub kakutei()
        editDan = -1
        icfPanel.display()

    End Sub

#End Region

#Region "メニュー：ファイル"

    Private Sub ファイルFToolStripMenuItem_DropDownOpening(ByVal sender As Object, _
                                      ByVal e As System.EventArgs) _
                                  Handles ファイルFToolStripMenuItem.DropDownOpening

        ' Editing ends before the check so that compData sees the current state. A False result
        ' means the data differs from the backup, so Overwrite save is offered.
        kakutei()

        'backup が保存されていないかチェック
        If compData() = False Then
            上書き保存SToolStripMenuItem.Enabled = True
        Else
            上書き保存SToolStripMenuItem.Enabled = False
        End If

    End Sub
    Private Sub 新規作成NToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 新規作成NToolStripMenuItem.Click

        If changedSaveCheck() = False Then Exit Sub

        panelReset()

        icfPanel.layout()
        icfPanel.display()

        Me.Text = My.Resources.ResourceManager.GetString("untitled") + ".zaltevan"
        上書き保存SToolStripMenuItem.Enabled = False

        ' Makes the reset document the new baseline, so replacing it right away asks nothing.
        backupData()

    End Sub

    ''' <summary>
    ''' Returns True when the caller may discard the current document: nothing changed, the user
    ''' chose No, or the save completed. Yes saves a titled document in place; an untitled one goes
    ''' to Save As, and cancelling that returns False just as Cancel does.
    ''' </summary>
    Private Function changedSaveCheck() As Boolean

        If compData() = False Then
            Dim ret = MsgBox(Me.Text + My.Resources.ResourceManager.GetString("savechanges"), MsgBoxStyle.YesNoCancel, My.Resources.ResourceManager.GetString("check"))
            Me.Refresh()

            Select Case ret
                Case MsgBoxResult.Yes
                    ' After an in-place save the Select ends, and the final Return True applies.
                    If Me.Text <> My.Resources.ResourceManager.GetString("untitled") + ".zaltevan" Then
                        saveData(Me.Text)
                        上書き保存SToolStripMenuItem.Enabled = False
                    Else
                        If addSave() = True Then
                            上書き保存SToolStripMenuItem.Enabled = False
                            Return True
                        Else
                            Return False
                        End If
                    End If
                Case MsgBoxResult.No
                    Return True
                Case MsgBoxResult.Cancel
                    Return False
            End Select

        End If
        Return True
    End Function


    Private Sub 開くOToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 開くOToolStripMenuItem.Click

        If changedSaveCheck() = False Then Exit Sub

        Dim openDia As New OpenFileDialog()

        With openDia
            .Title = My.Resources.ResourceManager.GetString("fileopen")
            .FileName = ""
            .FilterIndex = 1
            .Filter = "zalteVan data(*.zaltevan)|*.zaltevan"
            .InitialDirectory = My.Settings.workDir
        End With

        ' Cancelling the dialog leaves the title and panel as they were, even though the
        ' unsaved-changes prompt has already run.
        If openDia.ShowDialog() = DialogResult.OK Then

            If loadData(openDia.FileName) = True Then
                Me.Text = openDia.FileName

                icfPanel.layout()
                icfPanel.display()

                saveMySettings()

            End If
        End If

        openDia.Dispose()


    End Sub

    Private Sub 閉じるCToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 閉じるCToolStripMenuItem.Click

        Me.Close()
        Me.Dispose()

    End Sub

    ''' <summary>
    ''' Saves to the path held in the title. An untitled document goes through Save As instead, and
    ''' a successful save then disables this item.
    ''' </summary>
    Private Sub 上書き保存SToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 上書き保存SToolStripMenuItem.Click

        If Me.Text <> My.Resources.ResourceManager.GetString("untitled") + ".zaltevan" Then
            saveData(Me.Text)
        Else
            If addSave() = True Then
                上書き保存SToolStripMenuItem.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens Save As in My.Settings.workDir. On OK it saves and makes the chosen path the title, so
    ''' later Overwrite saves go there. Cancel returns False, and changedSaveCheck passes that on to
    ''' stop the replacing action.
    ''' </summary>
    Private Function addSave() As Boolean

        Dim ret As Boolean
        Dim saveDia As New SaveFileDialog

        With saveDia
            .Title = My.Resources.ResourceManager.GetString("filesave")
            .FileName = ""
            .FilterIndex = 1
            .Filter = "zalteVan data(*.zaltevan)|*.zaltevan"
            .InitialDirectory = My.Settings.workDir
        End With

        If saveDia.ShowDialog() = DialogResult.OK Then
            saveData(saveDia.FileName)
            Me.Text = saveDia.FileName
            ret = True
        Else
            ret = False
        End If

        saveDia.Dispose()
        Return ret


    End Function

    Private Sub 名前を付けて保存AToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 名前を付けて保存AToolStripMenuItem.Click

        addSave()

    End Sub
#End Region

#Region "メニュー：ツール"
    ''' <summary>
    ''' Develop mode, or Shift held while opening, shows every tool except page-action import, which
    ''' is hidden in every branch. Initial import appears only in that first branch, and UsbMemory
    ''' also hides communication settings. An appMode not listed here, such as "User", leaves
    ''' visibility unchanged.
    ''' </summary>
    Private Sub ツールToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles ツールToolStripMenuItem.DropDownOpening

        kakutei()

        If appMode = "Develop" Or My.Computer.Keyboard.ShiftKeyDown = True Then
            画像ファイルの管理BToolStripMenuItem.Visible = True
            通信設定CToolStripMenuItem.Visible = True
            パネル設定CToolStripMenuItem.Visible = True
            書出しモード設定MToolStripMenuItem.Visible = True
            初期インポートIToolStripMenuItem.Visible = True
            ページアクションのインポートPToolStripMenuItem.Visible = False
            ラインアクションのインポートLToolStripMenuItem.Visible = True
            言語選択MToolStripMenuItem.Visible = True
        Else
            Select Case appMode
                Case "UsbMemory"
                    画像ファイルの管理BToolStripMenuItem.Visible = True
                    通信設定CToolStripMenuItem.Visible = False
                    パネル設定CToolStripMenuItem.Visible = True
                    書出しモード設定MToolStripMenuItem.Visible = True
                    初期インポートIToolStripMenuItem.Visible = False
                    ページアクションのインポートPToolStripMenuItem.Visible = False
                    ラインアクションのインポートLToolStripMenuItem.Visible = True
                    言語選択MToolStripMenuItem.Visible = True
                Case "UniPanel"
                    画像ファイルの管理BToolStripMenuItem.Visible = True
                    通信設定CToolStripMenuItem.Visible = True
                    パネル設定CToolStripMenuItem.Visible = True
                    書出しモード設定MToolStripMenuItem.Visible = True
                    初期インポートIToolStripMenuItem.Visible = False
                    ページアクションのインポートPToolStripMenuItem.Visible = False
                    ラインアクションのインポートLToolStripMenuItem.Visible = True
                    言語選択MToolStripMenuItem.Visible = True

                Case "MultiPanel"
                    画像ファイルの管理BToolStripMenuItem.Visible = True
                    通信設定CToolStripMenuItem.Visible = True
                    パネル設定CToolStripMenuItem.Visible = True
                    書出しモード設定MToolStripMenuItem.Visible = True
                    初期インポートIToolStripMenuItem.Visible = False
                    ページアクションのインポートPToolStripMenuItem.Visible = False
                    ラインアクションのインポートLToolStripMenuItem.Visible = True
                    言語選択MToolStripMenuItem.Visible = True
            End Select
        End If

        ' The check mark is reloaded from the setting each time the menu opens.
        NewMessageChimeToolStripMenuItem.Checked = My.Settings.chimeMode
    End Sub

    Private Sub パネル設定CToolStripMenuItem_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles パネル設定CToolStripMenuItem.MouseEnter

        パネル設定CToolStripMenuItem.ToolTipText = My.Settings.displayType

    End Sub


    Private Sub パネル設定CToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles パネル設定CToolStripMenuItem.Click

        ' The text box is hidden before the dialog opens; after it closes the panel is redrawn and
        ' page actions are reloaded.
        If mesTextBox.Visible Then
            mesTextBox.Visible = False
        End If

        Dim settingf As New panelSettingForm()
        settingf.ShowDialog()

        icfPanel.display()
        LoadPageAction() 'ページアクションの再読み込み

    End Sub

    Private Sub 画像ファイルの管理BToolStripMenuItem_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles 画像ファイルの管理BToolStripMenuItem.MouseEnter

        画像ファイルの管理BToolStripMenuItem.ToolTipText = imageDir

    End Sub

    Private Sub 画像ファイルの管理BToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 画像ファイルの管理BToolStripMenuItem.Click

        ' /root opens a new Explorer window rooted at the folder, quoted so that it arrives whole.
        System.Diagnostics.Process.Start("EXPLORER.EXE", "/n,/root,""" + imageDir + """")

    End Sub

    Private Sub 通信設定CToolStripMenuItem_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles 通信設定CToolStripMenuItem.MouseEnter

        ' Only UniPanel shows link details: TCP modes show address and port, and COM modes show
        ' port and line settings. Any other commMode keeps the previous tooltip.
        If appMode = "UniPanel" Then
            Select Case My.Settings.commMode
                Case "TCP", "TCPDIRECT"
                    通信設定CToolStripMenuItem.ToolTipText = "TCP[" + My.Settings.ipAddress + " " + My.Settings.tcpPort + "]"
                Case "COM", "COMDIRECT"
                    通信設定CToolStripMenuItem.ToolTipText = My.Settings.commPort + " [" + My.Settings.commSetting + "]"
            End Select
        Else
            通信設定CToolStripMenuItem.ToolTipText = ""
        End If

    End Sub

    Private Sub 通信設定CToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 通信設定CToolStripMenuItem.Click

        Dim commf As New CommSettingForm()
        commf.ShowDialog()
        commf.Dispose()

    End Sub

    Private Sub 書出しモード設定MToolStripMenuItem_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles 書出しモード設定MToolStripMenuItem.MouseEnter

        書出しモード設定MToolStripMenuItem.ToolTipText = appMode

    End Sub

    Private Sub 書出しモード設定MToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 書出しモード設定MToolStripMenuItem.Click

        Dim modef As New ModeSettingForm()
        modef.ShowDialog()
        modef.Dispose()

    End Sub

    Private Sub 初期インポートIToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 初期インポートIToolStripMenuItem.Click

        ' Runs regardless of the initialized flag, then repeats the three loads that panelReset
        ' performs.
        initialLoad()
        LoadPageAction()
        LoadLineAction()
        LoadBmpFileName()

    End Sub

    Private Sub ページアクションのインポートPToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ページアクションのインポートPToolStripMenuItem.Click

        ' The path is built from the line count, e.g. danNum 4 gives "...\page\4line".
        System.Diagnostics.Process.Start("EXPLORER.EXE", "/n,/root,""" + actDir + "\page\" + CStr(icfPanel.danNum) + "line""")

    End Sub
    Private Sub ラインアクションのインポートLToolStripMenuItem_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ラインアクションのインポートLToolStripMenuItem.MouseEnter

        ラインアクションのインポートLToolStripMenuItem.ToolTipText = actDir + "\line\"

    End Sub


    Private Sub ラインアクションのインポートLToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ラインアクションのインポートLToolStripMenuItem.Click

        System.Diagnostics.Process.Start("EXPLORER.EXE", "/n,/root,""" + actDir + "\line""")

    End Sub

    Private Sub NewMessageChimeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewMessageChimeToolStripMenuItem.Click
        ' Stores the opposite of the item's current check mark.
        My.Settings.chimeMode = Not NewMessageChimeToolStripMenuItem.Checked
        My.Settings.Save()
    End Sub

    '言語選択
    Private Sub 言語選択MToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 言語選択MToolStripMenuItem.Click

        Dim languagef As New LanguageForm()
        ' LanguageForm signals a confirmed choice by setting Tag to "OK". Tag is cleared first, so
        ' closing the dialog any other way counts as no change. After a confirmed choice the form
        ' closes, and the restart message is shown first.
        languagef.Tag = ""
        languagef.ShowDialog()

        If languagef.Tag = "OK" Then
            languagef.Dispose()
            MsgBox(My.Resources.ResourceManager.GetString("restart"), MsgBoxStyle.Exclamation, My.Resources.ResourceManager.GetString("information"))
            Me.Close()
            Me.Dispose()
        End If
        languagef.Dispose()

    End Sub

    Private Sub 言語選択MToolStripMenuItem_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles 言語選択MToolStripMenuItem.MouseEnter

        ' "System" shows the name of the culture in use, marked "(System)"; any other value is
        ' shown as stored.
        Select Case My.Settings.Culture
            Case "System"
                言語選択MToolStripMenuItem.ToolTipText = My.Application.Culture.Name + "(System)"
            Case Else
                言語選択MToolStripMenuItem.ToolTipText = My.Settings.Culture
        End Select

    End Sub


#End Region

#Region "メニュー：書出し"
    Private Sub 書出しOToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles 書出しOToolStripMenuItem.DropDownOpening


        ' Develop mode or Shift shows all three items. UsbMemory shows only the USB export, while
        ' UniPanel and MultiPanel show only panel registration. Any other appMode leaves
        ' visibility unchanged.
        If appMode = "Develop" Or My.Computer.Keyboard.ShiftKeyDown = True Then
            USBメモリーへの書出しUToolStripMenuItem.Visible = True
            表示パネルへの通信登録PToolStripMenuItem.Visible = True
            PCからの通信制御PToolStripMenuItem.Visible = True
        Else
            Select Case appMode
                Case "UsbMemory"
                    USBメモリーへの書出しUToolStripMenuItem.Visible = True
                    表示パネルへの通信登録PToolStripMenuItem.Visible = False
                    PCからの通信制御PToolStripMenuItem.Visible = False
                Case "UniPanel", "MultiPanel"
                    USBメモリーへの書出しUToolStripMenuItem.Visible = False
                    表示パネルへの通信登録PToolStripMenuItem.Visible = True
                    PCからの通信制御PToolStripMenuItem.Visible = False

            End Select
        End If

    End Sub
#End Region


End Class
