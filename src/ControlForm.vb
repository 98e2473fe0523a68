''' <summary>
''' Drives a small sending form. On load it sizes the progress bar and waits. Each of the two
''' buttons reads the export mode from the application settings, fills in the GU connection fields
''' and calls GU.ifOpen. On a zero result it sends its data and calls GU.ifClose. The start button's
''' colour and a message box report the outcome, and the loop button stays disabled until the start
''' button has been clicked once.
''' </summary>
Public Class ControlForm
    Private Sub ControlForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Show()
        ' Stretches the bar across the width of Status left of the label, leaving a 5-pixel gap,
        ' e.g. a 400-wide Status and a 120-wide label give a 275-wide bar.
        ProgressBar.Size = New Size(Status.Width - Label.Width - 5, ProgressBar.Height)
        ProgressBar.Value = 0
        Me.Tag = "Cancel"
        Me.Refresh()
        ' Kept off until a button handler has run, because only those handlers re-enable it and
        ' this one starts disabled.
        LoopSendButton.Enabled = False

        '----------------------------------------
        Label.Text = "登録ボタン待ち"
        '----------------------------------------

        ProgressBar.Size = New Size(Status.Width - Label.Width - 5, Status.Height \ 2)
        ProgressBar.Value = 0
    End Sub

    Private Sub StartSendButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartSendButton.Click
        '----------------------------------------
        Label.Text = "登録データを準備中"
        '----------------------------------------
        ProgressBar.Minimum = 0
        ProgressBar.Maximum = 100
        ProgressBar.Value = 0
        ' Refresh repaints immediately so the new label text and bar state appear while the rest
        ' of this handler still runs on the UI thread.
        Me.Refresh()
        StartSendButton.BackColor = Color.LightPink
        Me.Refresh()

        ' ToUpper makes the mode match case-insensitive; any other mode leaves the GU connection
        ' fields as they were.
        Select Case My.Settings.exportMode.ToUpper
            Case "TCPDIRECT"
                GU.ifMode = "TCP"
                GU.ipAddress = My.Settings.ipAddress
                GU.tcpPort = My.Settings.tcpPort
            Case "COMDIRECT"
                GU.ifMode = "COM"
                GU.commPort = My.Settings.commPort
                GU.commSettings = My.Settings.commSetting
        End Select
        ' The module name is built from displayDotX, e.g. a value of 16 gives GU16X32.
        GU.moduleName = "GU" & displayDotX.ToString & "X32"
        GU.moduleDotX = displayDotX
        ' A non-zero ifOpen result is treated as failure, so on that path nothing is sent and
        ' ifClose is not called.
        If GU.ifOpen <> 0 Then
            StartSendButton.BackColor = Color.LightYellow
            MsgBox("通信登録ができませんでした。" & vbCrLf & " 送信先の表示パネルの電源が入っていないなどの可能性があります。", MsgBoxStyle.Critical, My.Resources.failed)
        Else
            bmpMacroOut("")
            GU.ifClose()
            StartSendButton.BackColor = Color.LightGreen
            MsgBox("通信登録が完了しました。", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "成功")
        End If
        ' Runs after success and failure alike, so once either handler has run the loop button
        ' stays enabled.
        LoopSendButton.Enabled = True
    End Sub

    Private Sub LoopSendButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LoopSendButton.Click
        '----------------------------------------
        Label.Text = "登録データを準備中"
        '----------------------------------------
        ProgressBar.Minimum = 0
        ProgressBar.Maximum = 100
        ProgressBar.Value = 0
        Me.Refresh()
        StartSendButton.BackColor = Color.LightPink
        Me.Refresh()

        Select Case My.Settings.exportMode.ToUpper
            Case "TCPDIRECT"
                GU.ifMode = "TCP"
                GU.ipAddress = My.Settings.ipAddress
                GU.tcpPort = My.Settings.tcpPort
            Case "COMDIRECT"
                GU.ifMode = "COM"
                GU.commPort = My.Settings.commPort
                GU.commSettings = My.Settings.commSetting
        End Select
        GU.moduleName = "GU" & displayDotX.ToString & "X32"
        GU.moduleDotX = displayDotX
        ' Same connection setup and failure handling as the start button; only the success branch
        ' differs.
        If GU.ifOpen <> 0 Then
            StartSendButton.BackColor = Color.LightYellow
            MsgBox("通信登録ができませんでした。" & vbCrLf & " 送信先の表示パネルの電源が入っていないなどの可能性があります。", MsgBoxStyle.Critical, My.Resources.failed)
        Else
            ' On success, moduleAdd is set to the string "&hFF", then clear and printText are
            ' called with a fixed text before the interface is closed and a message reports that
            ' playback was stopped.
            GU.moduleAdd = "&hFF"
            GU.clear()
            GU.printText("DirectControl Loop.dat")
            GU.ifClose()
            StartSendButton.BackColor = Color.LightGreen
            MsgBox("再生を中断しました。", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "成功")
        End If
        LoopSendButton.Enabled = True
    End Sub
End Class
