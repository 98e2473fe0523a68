' Sends display data and wake or sleep commands to the panels, either to one panel set in the
' settings or to many panels listed in My.Settings.commList, where each line is one entry and its
' fields are separated by ';'. Form load builds one row of three buttons per entry and shows up to
' ten named group trios. Each click handler reads an entry index or group number from the end of
' the button's name and calls send or onOffSend. Both fill in the shared MCB connection settings,
' open it, send break, data and execute steps in that order, then close it. The drop handlers set
' dropf, startDatDropped and startDatPath before calling PushButton, and send and PushButton read
' them.
Imports System.IO

Public Class SendForm
    ''' <summary>
    ''' Set True by a drop so PushButton keeps the form open after a drag-started send; PushButton
    ''' clears it again instead of closing.
    ''' </summary>
    Dim dropf As Boolean
    ''' <summary>
    ''' True only while a dropped START.DAT is being sent; send then reads the raw bytes at
    ''' startDatPath instead of building start data.
    ''' </summary>
    Dim startDatDropped As Boolean
    Dim startDatPath As String
    ''' <summary>
    ''' Three parallel arrays indexed by commList line: the entry's main, On and Off buttons. They
    ''' are built only outside UniPanel and Develop mode.
    ''' </summary>
    Dim MUniButton() As Button
    Dim MUniOnButton() As Button
    Dim MUniOffButton() As Button

#Region "FormLoad"
    ''' <summary>
    ''' Picks one of two layouts from appMode: three direct buttons for the single panel in the
    ''' settings, or a scrollable row for each commList entry plus group buttons.
    ''' </summary>
    Private Sub SendForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim commList(), fields() As String
        Dim i, commNum As Integer
        Dim groupName() As String
        Dim str As String
        Dim size As Size

        '往信ウィンドウ出力
        If appMode = "UniPanel" Or appMode = "Develop" Then
            ' Direct mode hides both group boxes and shrinks the form to 607x120, so only
            ' UniButton, UniOnButton and UniOffButton are usable.
            UniButton.Visible = True
            UniOnButton.Visible = True
            UniOffButton.Visible = True
            UGroupBox.Visible = False
            GGroupBox.Visible = False
            Me.Size = New Size(607, 120)
        Else
            UniButton.Visible = False
            UniOnButton.Visible = False
            UniOffButton.Visible = False
            UGroupBox.Visible = True
            GGroupBox.Visible = True

            'ユニパネル用のコントロール配置
            str = My.Settings.commList
            If str = "" Then
                MsgBox(My.Resources.noncommsettings, MsgBoxStyle.Critical, My.Resources.warning)
                Me.Close()
            End If

            ' One slot per line, since UBound is count minus one: three lines give UBound 2 and
            ' three-element button arrays.
            commList = Split(str, vbNewLine)
            ReDim MUniButton(UBound(commList))
            ReDim MUniOnButton(UBound(commList))
            ReDim MUniOffButton(UBound(commList))

            For commNum = 0 To UBound(MUniButton)
                MUniButton(commNum) = New Button
                UniPanel.Controls.Add(MUniButton(commNum))
                ' The index in this name is read back by PushButton with Substring(6), so
                ' "Button12" gives entry 12. The On and Off names below are read back the same way
                ' with Substring(8) and Substring(9).
                MUniButton(commNum).Name = "Button" & commNum
                ' Rows sit 31 px apart and are 25 px tall. Entry 2 starts at y = 3 + 62 = 65, with
                ' its On and Off buttons at x 235 and 271 on the same row.
                MUniButton(commNum).SetBounds(3, 3 + 31 * commNum, 226, 25)
                fields = Split(commList(commNum), ";")
                ' Field 0 is the label. send also receives it as the name shown in "Sending to …".
                MUniButton(commNum).Text = fields(0)
                ' Row buttons share the click and drop handlers with the designer buttons, so one
                ' code path serves both, told apart only by sender's name.
                AddHandler MUniButton(commNum).Click, AddressOf Me.UniButton_Click
                MUniButton(commNum).AllowDrop = True
                AddHandler MUniButton(commNum).DragEnter, AddressOf Me.UniButton_DragEnter
                AddHandler MUniButton(commNum).DragDrop, AddressOf Me.UniButton_DragDrop

                MUniOnButton(commNum) = New Button
                UniPanel.Controls.Add(MUniOnButton(commNum))
                MUniOnButton(commNum).Name = "OnButton" & commNum
                MUniOnButton(commNum).SetBounds(235, 3 + 31 * commNum, 30, 25)
                MUniOnButton(commNum).Image = My.Resources.active
                AddHandler MUniOnButton(commNum).Click, AddressOf Me.OnButton_Click

                MUniOffButton(commNum) = New Button
                UniPanel.Controls.Add(MUniOffButton(commNum))
                MUniOffButton(commNum).Name = "OffButton" & commNum
                MUniOffButton(commNum).SetBounds(271, 3 + 31 * commNum, 32, 25)
                MUniOffButton(commNum).Image = My.Resources.sleep
                AddHandler MUniOffButton(commNum).Click, AddressOf Me.OffButton_Click

                MUniButton(commNum).Visible = True
                MUniOnButton(commNum).Visible = True
                MUniOffButton(commNum).Visible = True

                ' Entries that isRss reports as RSS get a disabled main button, but their On and
                ' Off buttons stay enabled.
                If isRss(commNum) Then
                    MUniButton(commNum).Enabled = False
                Else
                    MUniButton(commNum).Enabled = True
                End If

            Next

            'グループごと送信用のコントロール配置
            groupName = Split(My.Settings.groupName, ";")
            ' Group name i controls the designer trio ButtonGi, OnButtonGi and OffButtonGi. An
            ' empty name hides that trio, and a set name shows it and becomes the button text.
            For i = 0 To groupName.Count - 1
                If groupName(i) <> "" Then
                    GGroupBox.Controls("ButtonG" + CStr(i)).Visible = True
                    GGroupBox.Controls("OnButtonG" + CStr(i)).Visible = True
                    GGroupBox.Controls("OffButtonG" + CStr(i)).Visible = True
                    GGroupBox.Controls("ButtonG" + CStr(i)).Text = groupName(i)
                Else
                    GGroupBox.Controls("ButtonG" + CStr(i)).Visible = False
                    GGroupBox.Controls("OnButtonG" + CStr(i)).Visible = False
                    GGroupBox.Controls("OffButtonG" + CStr(i)).Visible = False
                End If
            Next

            ' Enlarged to hold the entry panel and both group boxes.
            Me.Width = 880
            Me.Height = 515

        End If


        'プログレスバー初期化
        StatusLabel.Text = My.Resources.clicksendbutton
        ' The bar fills the status strip width left after the label, less 5 px, at half the
        ' strip's height.
        ProgressBar.Size = New Size(SendStatus.Width - StatusLabel.Width - 5, SendStatus.Height \ 2)
        ProgressBar.Value = 0

        ' Holding Shift while the form opens also launches Explorer rooted at the icl folder under
        ' My Documents.
        If (Form.ModifierKeys And Keys.Shift) = Keys.Shift Then Process.Start("EXPLORER.EXE", "/n,/root," & Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\icl")
    End Sub

    'Rssかを判定
    Function isRss(ByVal index As Integer) As Boolean
        ' Field 16 of the entry decides: "-" means not RSS and any other value means RSS. An entry
        ' with fewer than 17 fields throws IndexOutOfRange, which the Catch turns into False.
        Dim str As String = My.Settings.commList
        ' Converting vbNewLine to Char keeps only its first character, a carriage return. Each
        ' later entry therefore keeps a leading line feed in field 0, which does not affect field
        ' 16.
        Dim commList() As String = str.Split(CType(vbNewLine, Char))
        Dim data As String = commList(index)
        Dim fields() As String
        fields = data.Split(";")
        Try
            If fields(16) = "-" Then
                isRss = False
            Else
                isRss = True
            End If
        Catch
            isRss = False
        End Try
        Return isRss
    End Function

#End Region

#Region "UniButtonClick"
    'ユニパネル押下時
    Private Sub UniButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles UniButton.Click, ButtonG0.Click, ButtonG1.Click, ButtonG2.Click, ButtonG3.Click, ButtonG4.Click, ButtonG5.Click, ButtonG6.Click, ButtonG7.Click, ButtonG8.Click, ButtonG9.Click
        ' Late-bound read of the button's Name; PushButton branches on that string alone.
        PushButton(sender.name)
    End Sub

    'ユニパネル以外のボタン押下時
    Private Sub PushButton(ByVal buttonName As String)

        Dim commList() As String
        Dim id, dispNum, errorIndex As Integer
        Dim param(), unicastParam() As String

        ' -1 means no group entry failed. Otherwise it holds the last failing entry index, used to
        ' scroll to it and to keep the form open.
        errorIndex = -1

        'UI無効化
        UniButton.Enabled = False
        ' Controls stay disabled while sending because send pumps messages with
        ' Application.DoEvents, which would otherwise let another click start a second transfer.
        UniOnButton.Enabled = False
        UniOffButton.Enabled = False
        UGroupBox.Enabled = False
        GGroupBox.Enabled = False

        Select Case buttonName

            Case "UniButton"                       'ユニパネル直結
                'ボタン押下視覚効果
                UniButton.BackColor = Color.LightPink
                Me.Refresh()

                ' Direct sends use the global settings: for LAN or TCP the address and port,
                ' labelled "address:port"; for COM the port and its settings. Direction is always
                ' "N". Any other mode sends nothing and shows no message.
                Select Case My.Settings.commMode.ToUpper
                    Case "LAN", "TCP"
                        If Not send(My.Settings.commMode, My.Settings.ipAddress, My.Settings.tcpPort, My.Settings.ipAddress & ":" & My.Settings.tcpPort, "N") Then
                            'ちゃんと送れなかったとき
                            UniButton.BackColor = Color.LightYellow
                            MsgBox(My.Resources.commregistfailure + vbNewLine + My.Resources.panelnonpower, MsgBoxStyle.Critical, My.Resources.failure)
                        Else
                            'ちゃんと送れたとき
                            UniButton.BackColor = Color.LightGreen
                            MsgBox(My.Resources.commregistcomplete, MsgBoxStyle.Information, My.Resources.success)
                        End If

                    Case "COM"
                        If Not send(My.Settings.commMode, My.Settings.commPort, My.Settings.commSetting, My.Settings.commPort, "N") Then
                            'ちゃんと送れなかったとき
                            UniButton.BackColor = Color.LightYellow
                            MsgBox(My.Resources.commregistfailure + vbNewLine + My.Resources.panelnonpower, MsgBoxStyle.Critical, My.Resources.failure)
                        Else
                            'ちゃんと送れたとき
                            UniButton.BackColor = Color.LightGreen
                            MsgBox(My.Resources.commregistcomplete, MsgBoxStyle.Information, My.Resources.success)
                        End If

                End Select


            Case "ButtonG0", "ButtonG1", "ButtonG2", "ButtonG3", "ButtonG4", "ButtonG5", "ButtonG6", "ButtonG7", "ButtonG8", "ButtonG9"                  'グループごと送信
                ' "ButtonG7".Substring(7) gives "7", converted implicitly to the Integer group
                ' number.
                dispNum = buttonName.Substring(7)
                GGroupBox.Controls("ButtonG" + CStr(dispNum)).BackColor = Color.LightPink

                Me.Refresh()

                '通信リスト取得
                commList = Split(My.Settings.commList, vbNewLine)

                'GDispチェックの入ったコントロールを検索、該当すれば送信
                For id = 0 To UBound(commList)
                    param = Split(commList(id), ";")
                    ' Group membership flags sit at fields 5 to 14: group 0 reads field 5 and
                    ' group 9 reads field 14. Only the exact text "True" counts.
                    If param(5 + dispNum) = "True" Then

                        ' RSS entries are skipped silently and never counted as failures.
                        If Not isRss(id) Then

                            Dim p As New Point
                            p.X = 0
                            ' Scrolls so the row being sent is in view. For entry 10, Y = 310 −
                            ' 155 − 20 = 135; small indexes give negative values, which leave the
                            ' panel at its top.
                            p.Y = id * 31 - 155 - 20
                            UniPanel.AutoScrollPosition() = p

                            MUniButton(id).BackColor = Color.LightPink
                            Me.Refresh()
                            ' Per-entry fields: 1 is the direction, 2 the interface mode, and 3
                            ' and 4 the address and port, or the COM port and its settings, as
                            ' send expects.
                            If Not send(param(2), param(3), param(4), MUniButton(id).Text, param(1)) Then
                                '送信できなかったとき
                                MUniButton(id).BackColor = Color.LightYellow
                                ' Only the last failure is kept, so the later scroll shows the
                                ' lowest failing row.
                                errorIndex = id
                            Else
                                '送信できたとき
                                MUniButton(id).BackColor = Color.LightGreen
                            End If

                        End If

                        Me.Refresh()
                    End If
                Next

                '送信できなかったパネルがあった場合
                If errorIndex <> -1 Then
                    Dim p As New Point
                    p.X = 0
                    p.Y = errorIndex * 31 - 155 - 20
                    UniPanel.AutoScrollPosition() = p


                    MsgBox(My.Resources.notdelivered, MsgBoxStyle.Critical, My.Resources.notice)
                End If

            Case Else                               '個別送信
                ' Entry rows fall through to here: "Button12".Substring(6) gives entry 12, which
                ' also indexes commList.
                id = buttonName.Substring(6)
                MUniButton(id).BackColor = Color.LightPink
                Me.Refresh()

                '通信リスト取得
                commList = Split(My.Settings.commList, vbNewLine)

                ' Same field layout as the group loop: 1 direction, 2 mode, 3 and 4 connection
                ' values.
                unicastParam = Split(commList(id), ";")

                '送信
                If Not send(unicastParam(2), unicastParam(3), unicastParam(4), MUniButton(id).Text, unicastParam(1)) Then
                    MUniButton(id).BackColor = Color.LightYellow
                    MsgBox(My.Resources.commregistfailure + vbNewLine + My.Resources.panelnonpower, MsgBoxStyle.Critical, My.Resources.failure)
                Else
                    MUniButton(id).BackColor = Color.LightGreen
                End If
                Me.Refresh()
        End Select

        'ボタン閉じる
        Select Case buttonName
            ' Decides what the colours show before closing. The direct case keeps its result
            ' colour. A fully successful group send clears every row and group colour. A failed
            ' group send leaves them, so yellow rows stay visible.
            Case "UniButton"
                '閉じない

            Case "ButtonG0", "ButtonG1", "ButtonG2", "ButtonG3", "ButtonG4", "ButtonG5", "ButtonG6", "ButtonG7", "ButtonG8", "ButtonG9"
                If errorIndex = -1 Then
                    '閉じない
                    For ii As Integer = 0 To UBound(MUniButton)
                        MUniButton(ii).BackColor = Color.Transparent
                    Next
                    For ii As Integer = 0 To 9
                        GGroupBox.Controls("ButtonG" + CStr(ii)).BackColor = Color.Transparent
                    Next
                Else
                    '閉じる
                End If
            Case Else
                '閉じる
                For ii As Integer = 0 To UBound(MUniButton)
                    MUniButton(ii).BackColor = Color.Transparent
                Next

        End Select

        'プログレスバーリセット
        ProgressBar.Value = 0
        'UI有効化
        UniButton.Enabled = True
        ' After re-enabling, the form closes only when the send did not come from a drop and no
        ' group entry failed. Otherwise dropf is cleared, so the next ordinary click closes as
        ' usual.
        UniOnButton.Enabled = True
        UniOffButton.Enabled = True
        UGroupBox.Enabled = True
        GGroupBox.Enabled = True


        'フォームを閉じる
        If Not dropf And errorIndex = -1 Then Me.Close() Else dropf = False


    End Sub

#End Region

#Region "MCB028"

    ''' <summary>
    ''' Sends one full display update. It sets up and opens the MCB connection, then sends break,
    ''' start data, loop data and the execute command, and closes it. Returns True only if the
    ''' connection opened.
    ''' </summary>
    Function send(ByVal ifMode As String, ByVal ifParam1 As String, ByVal ifParam2 As String, ByVal disp As String, ByVal direction As String) As Boolean
        Dim startDatData() As Byte
        Dim datfs As FileStream

        Form1.DummyButton.Focus()

        'プログレスバー初期化
        StatusLabel.Text = "Sending to " & disp
        ProgressBar.Minimum = 0
        ProgressBar.Maximum = 100
        ProgressBar.Value = 0
        Me.Refresh()

        ' progress is read by progressTimer_Tick. Switching the timer off and then on restarts its
        ' interval for this send.
        progress = 0                                                'プログレスバーの値初期化
        progressTimer.Enabled = False                               'プログレスバーを停止
        progressTimer.Enabled = True                                'プログレスバーを開始

        'モジュール名取得
        MCB.moduleName = "GU" + CStr(displayDotX) + "X32"
        ' The name built just above joins the dot width into "GU…X32"; displayDotX 128 gives
        ' "GU128X32". The same width is stored in moduleDotX.
        MCB.moduleDotX = displayDotX

        '通信設定
        MCB.ifMode = ifMode.ToUpper
        ' LAN or TCP take an address and a port; CInt throws on a port that is not numeric. COM
        ' takes a port name and a settings string. Other modes leave the MCB values from the
        ' previous call unchanged.
        Select Case ifMode.ToUpper
            Case "TCP", "LAN"
                MCB.ipAddress = ifParam1
                MCB.tcpPort = CInt(ifParam2)
            Case "COM"
                MCB.commPort = ifParam1
                MCB.commSettings = ifParam2
        End Select
        ' Cleared on every call so no module address carries over from earlier use of MCB.
        MCB.moduleAdd = ""


        '送信
        If MCB.ifOpen() = 0 Then            '通信OPEN OK

            ' The order is break, start data, loop data, execute, close; onOffSend uses the same
            ' order without loop data.
            brSend()                                            'ブレイク信号送信
            progress = 5
            ' Lets the timer tick and repaint the bar at 5 before the longer transfers.
            Application.DoEvents()

            If startDatDropped Then
                ' A dropped START.DAT is read into a large buffer, then trimmed with ReDim
                ' Preserve to the file length, so startDatSend receives exactly the file's bytes.
                startDatData = New Byte(0 To 16777216) {}
                datfs = New FileStream(startDatPath, FileMode.Open, FileAccess.Read)
                datfs.Read(startDatData, 0, CInt(datfs.Length))
                ReDim Preserve startDatData(0 To CInt(datfs.Length - 1))
                datfs.Close()
                startDatSend(startDatData)

            Else
                ' Otherwise start data is built from the current data with this entry's direction
                ' value.
                startDatSend(MCB028.toStartDat(startDatMake(direction)))                'start.dat送信
            End If

            ' Loop data is always built from the current data. After a .zaltevan drop, that is the
            ' dropped file's content loaded just before PushButton.
            loopDatSend(toLoopDat(loopDatMake()))               'loop.dat送信
            exSend()                                            '表示実行命令送信

            MCB.ifClose()

            progressTimer.Enabled = False
            ProgressBar.Value = ProgressBar.Maximum
            StatusLabel.Text = My.Resources.sendcomplete
            Me.Refresh()
            ' Usage is FromRate as a percentage of 262144, rounded to one decimal away from zero:
            ' FromRate 131072 shows 50%.
            Form1.Statusmes.Text = My.Resources.sendcomplete + My.Resources.dataspaceusage & Math.Round(FromRate / 262144 * 100, 1, MidpointRounding.AwayFromZero) & "%"

            ' Changes the working directory back to appDir after a successful send.
            ChDir(appDir)

            send = True
        Else
            ' On a failed open, the bar stays at its current value and the main form's status text
            ' is cleared.
            progressTimer.Enabled = False
            StatusLabel.Text = My.Resources.abortsend
            Me.Refresh()
            Form1.Statusmes.Text = ""
            send = False
        End If

    End Function

#End Region

#Region "OnButtonClick"

    'オンボタン押下時
    Private Sub OnButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UniOnButton.Click, OnButtonG0.Click, OnButtonG1.Click, OnButtonG2.Click, OnButtonG3.Click, OnButtonG4.Click, OnButtonG5.Click, OnButtonG6.Click, OnButtonG7.Click, OnButtonG8.Click, OnButtonG9.Click
        ' Sends the wake command through onOffSend with onOff True, like PushButton but without
        ' skipping RSS entries or scrolling. It always closes the form at the end, even after a
        ' failure.
        Dim commList() As String
        Dim id As Integer
        Dim dispNum As Integer
        Dim param() As String
        Dim isError As Boolean

        'UI無効化
        UniButton.Enabled = False
        UniOnButton.Enabled = False
        UniOffButton.Enabled = False
        UGroupBox.Enabled = False
        GGroupBox.Enabled = False

        Select Case sender.name
            Case "UniOnButton"                      'ユニパネル直結
                'ボタン押下視覚効果
                UniButton.BackColor = Color.LightPink
                Me.Refresh()


                Select Case My.Settings.commMode.ToUpper
                    Case "LAN", "TCP"
                        ' Direct sends pass the configured displayNum and direction "N". The LAN
                        ' and COM branches differ only in which settings fill the two connection
                        ' parameters.
                        If Not onOffSend(My.Settings.commMode, My.Settings.ipAddress, My.Settings.tcpPort, My.Settings.displayNum, "N", True) Then
                            'ちゃんと送れなかったとき
                            UniButton.BackColor = Color.LightYellow
                            MsgBox(My.Resources.sleepcancelfailure + vbNewLine + My.Resources.panelnonpower, MsgBoxStyle.Critical, My.Resources.failure)
                        Else
                            'ちゃんと送れたとき
                            UniButton.BackColor = Color.LightGreen
                            MsgBox(My.Resources.sleepcancelcomplete, MsgBoxStyle.Information, My.Resources.success)
                        End If

                    Case "COM"
                        If Not onOffSend(My.Settings.commMode, My.Settings.commPort, My.Settings.commSetting, My.Settings.displayNum, "N", True) Then
                            'ちゃんと送れなかったとき
                            UniButton.BackColor = Color.LightYellow
                            MsgBox(My.Resources.sleepcancelfailure + vbNewLine + My.Resources.panelnonpower, MsgBoxStyle.Critical, My.Resources.failure)
                        Else
                            'ちゃんと送れたとき
                            UniButton.BackColor = Color.LightGreen
                            MsgBox(My.Resources.sleepcancelcomplete, MsgBoxStyle.Information, My.Resources.success)
                        End If

                End Select

            Case "OnButtonG0", "OnButtonG1", "OnButtonG2", "OnButtonG3", "OnButtonG4", "OnButtonG5", "OnButtonG6", "OnButtonG7", "OnButtonG8", "OnButtonG9"       'グループごと送信
                ' "OnButtonG3".Substring(9) gives group 3, which again reads flag field 5 + 3 = 8.
                dispNum = sender.name.ToString.Substring(9)
                GGroupBox.Controls("OnButtonG" + CStr(dispNum)).BackColor = Color.LightPink

                Me.Refresh()

                '通信リスト取得
                commList = Split(My.Settings.commList, vbNewLine)

                'GDispチェックの入ったコントロールを検索、該当すれば送信
                isError = False
                For id = 0 To UBound(commList)
                    param = Split(commList(id), ";")
                    If param(5 + dispNum) = "True" Then
                        ' The On button turns pink while sending, but the result colour is written
                        ' to the entry's main button.
                        MUniOnButton(id).BackColor = Color.LightPink
                        Me.Refresh()
                        If Not onOffSend(param(2), param(3), param(4), MUniOnButton(id).Text, param(1), True) Then
                            '送信できなかったとき
                            MUniButton(id).BackColor = Color.LightYellow
                            isError = True
                        Else
                            '送信できたとき
                            MUniButton(id).BackColor = Color.LightGreen
                        End If
                        Me.Refresh()
                    End If
                Next
                If isError Then MsgBox(My.Resources.sleepcancelnotdelivered, MsgBoxStyle.Critical, My.Resources.notice)

                ' Colours are cleared before the unconditional close, so failures show only
                ' through the message box.
                For id = 0 To UBound(MUniButton)
                    MUniButton(id).BackColor = Color.Transparent
                Next

            Case Else                               '個別送信
                ' "OnButton5".Substring(8) gives entry 5.
                id = sender.name.ToString.Substring(8)
                MUniButton(id).BackColor = Color.LightPink
                Me.Refresh()

                commList = Split(My.Settings.commList, vbNewLine)
                param = Split(commList(id), ";")
                If Not onOffSend(param(2), param(3), param(4), MUniButton(id).Text, param(1), True) Then
                    MUniButton(id).BackColor = Color.LightYellow
                    MsgBox(My.Resources.sleepcancelfailure + vbNewLine + My.Resources.panelnonpower, MsgBoxStyle.Critical, My.Resources.failure)
                Else
                    MUniButton(id).BackColor = Color.LightGreen
                End If
                Me.Refresh()

                For id = 0 To UBound(MUniButton)
                    MUniButton(id).BackColor = Color.Transparent
                Next
        End Select

        'フォームを閉じる
        Me.Close()

    End Sub

#End Region

#Region "OffButtonClick"

    'オフボタン押下時
    Private Sub OffButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UniOffButton.Click, OffButtonG0.Click, OffButtonG1.Click, OffButtonG2.Click, OffButtonG3.Click, OffButtonG4.Click, OffButtonG5.Click, OffButtonG6.Click, OffButtonG7.Click, OffButtonG8.Click, OffButtonG9.Click
        ' Mirror of OnButton_Click with onOff False and the sleep messages: same direct, group and
        ' single-entry cases, and the same unconditional close.
        Dim commList() As String
        Dim id As Integer
        Dim dispNum As Integer
        Dim param() As String
        Dim isError As Boolean

        'UI無効化
        UniButton.Enabled = False
        UniOnButton.Enabled = False
        UniOffButton.Enabled = False
        UGroupBox.Enabled = False
        GGroupBox.Enabled = False

        Select Case sender.name
            Case "UniOffButton"                      'ユニパネル直結
                'ボタン押下視覚効果
                UniButton.BackColor = Color.LightPink
                Me.Refresh()

                Select Case My.Settings.commMode.ToUpper
                    Case "LAN", "TCP"
                        If Not onOffSend(My.Settings.commMode, My.Settings.ipAddress, My.Settings.tcpPort, My.Settings.displayNum, "N", False) Then
                            'ちゃんと送れなかったとき
                            UniButton.BackColor = Color.LightYellow
                            MsgBox(My.Resources.sleepmodefailure + vbNewLine + My.Resources.panelnonpower, MsgBoxStyle.Critical, My.Resources.failure)
                        Else
                            'ちゃんと送れたとき
                            UniButton.BackColor = Color.LightGreen
                            MsgBox(My.Resources.sleepmodecomplete, MsgBoxStyle.Information, My.Resources.success)
                        End If

                    Case "COM"
                        If Not onOffSend(My.Settings.commMode, My.Settings.commPort, My.Settings.commSetting, My.Settings.displayNum, "N", False) Then
                            'ちゃんと送れなかったとき
                            UniButton.BackColor = Color.LightYellow
                            MsgBox(My.Resources.sleepmodefailure + vbNewLine + My.Resources.panelnonpower, MsgBoxStyle.Critical, My.Resources.failure)
                        Else
                            'ちゃんと送れたとき
                            UniButton.BackColor = Color.LightGreen
                            MsgBox(My.Resources.sleepmodecomplete, MsgBoxStyle.Information, My.Resources.success)
                        End If
                End Select

            Case "OffButtonG0", "OffButtonG1", "OffButtonG2", "OffButtonG3", "OffButtonG4", "OffButtonG5", "OffButtonG6", "OffButtonG7", "OffButtonG8", "OffButtonG9"       'グループごと送信
                ' "OffButtonG4".Substring(10) gives group 4, so flag field 9 is read.
                dispNum = sender.name.ToString.Substring(10)
                GGroupBox.Controls("OffButtonG" + CStr(dispNum)).BackColor = Color.LightPink

                Me.Refresh()

                '通信リスト取得
                commList = Split(My.Settings.commList, vbNewLine)

                'GDispチェックの入ったコントロールを検索、該当すれば送信
                isError = False
                For id = 0 To UBound(commList)
                    param = Split(commList(id), ";")
                    If param(5 + dispNum) = "True" Then
                        ' Unlike the On handler, the main button itself is highlighted pink here.
                        MUniButton(id).BackColor = Color.LightPink
                        Me.Refresh()
                        If Not onOffSend(param(2), param(3), param(4), MUniButton(id).Text, param(1), False) Then
                            '送信できなかったとき
                            MUniButton(id).BackColor = Color.LightYellow
                            isError = True
                        Else
                            '送信できたとき
                            MUniButton(id).BackColor = Color.LightGreen
                        End If
                        Me.Refresh()
                    End If
                Next
                If isError Then MsgBox(My.Resources.sleepmodenotdelivered, MsgBoxStyle.Critical, My.Resources.notice)

                For id = 0 To UBound(MUniButton)
                    MUniButton(id).BackColor = Color.Transparent
                Next

            Case Else                               '個別送信
                ' "OffButton5".Substring(9) gives entry 5.
                id = sender.name.ToString.Substring(9)
                MUniButton(id).BackColor = Color.LightPink
                Me.Refresh()

                commList = Split(My.Settings.commList, vbNewLine)
                param = Split(commList(id), ";")
                If Not onOffSend(param(2), param(3), param(4), MUniButton(id).Text, param(1), False) Then
                    MUniButton(id).BackColor = Color.LightYellow
                    MsgBox(My.Resources.sleepmodefailure + vbNewLine + My.Resources.panelnonpower, MsgBoxStyle.Critical, My.Resources.failure)
                Else
                    MUniButton(id).BackColor = Color.LightGreen
                End If
                Me.Refresh()

                For id = 0 To UBound(MUniButton)
                    MUniButton(id).BackColor = Color.Transparent
                Next
        End Select

        'フォームを閉じる
        Me.Close()

    End Sub

#End Region

#Region "OnOffButtonFunction"

    'on/off send
    Private Function onOffSend(ByVal ifMode As String, ByVal ifParam1 As String, ByVal ifParam2 As String, ByVal dispNum As String, ByVal direction As String, ByVal onOff As Boolean) As Boolean

        'モジュール名取得
        MCB.moduleName = "GU" + CStr(displayDotX) + "X32"
        MCB.moduleDotX = displayDotX

        '通信設定
        MCB.ifMode = ifMode.ToUpper
        Select Case ifMode.ToUpper
            Case "TCP", "LAN"
                MCB.ipAddress = ifParam1
                ' CInt throws if the port field is not numeric; COM values are taken as given.
                MCB.tcpPort = CInt(ifParam2)
            Case "COM"
                MCB.commPort = ifParam1
                MCB.commSettings = ifParam2
        End Select
        MCB.moduleAdd = ""


        '送信
        If MCB.ifOpen() = 0 Then                    '通信OPEN OK
            brSend()                                '.エアブレイク
            startDatSend(toStartDat(onOffMake(onOff)))                      '.SLEEPx.DATてすと
            exSend()                                '.表示実行
            MCB.ifClose()
            ' Same usage figure as send: FromRate over 262144 as a percentage, one decimal.
            Form1.Statusmes.Text = My.Resources.sendcomplete + My.Resources.dataspaceusage & Math.Round(FromRate / 262144 * 100, 1, MidpointRounding.AwayFromZero) & "%"
            onOffSend = True
        Else
            StatusLabel.Text = My.Resources.abortsend
            Me.Refresh()
            Form1.Statusmes.Text = ""
            onOffSend = False
        End If

    End Function

#End Region

#Region "Dragドロップ"

    ''' <summary>
    ''' Accepts a drag only by the first file: a ".zaltevan" extension in any case, or a file named
    ''' START.DAT in any case because the path is upper-cased. Everything else gets no drop effect.
    ''' </summary>
    Private Sub UniButton_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles UniButton.DragEnter, ButtonG0.DragEnter, ButtonG1.DragEnter, ButtonG2.DragEnter, ButtonG3.DragEnter, ButtonG4.DragEnter, ButtonG5.DragEnter, ButtonG6.DragEnter, ButtonG7.DragEnter, ButtonG8.DragEnter, ButtonG9.DragEnter
        'ファイルがドラッグされている場合
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            'ドラッグされているファイル名（フルパス）を取得
            Dim fullPath() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
            'ファイルの配列をチェックしてドロップ許可かを返す
            If (fullPath.Length > 0) Then
                ' The extension is lower-cased, so ".ZALTEVAN" is accepted too.
                Dim ext As String = IO.Path.GetExtension(fullPath(0)).ToLower
                If ext = ".zaltevan" Then
                    e.Effect = DragDropEffects.Copy
                Else
                    e.Effect = DragDropEffects.None
                End If
                Dim filename As String = IO.Path.GetFileName(fullPath(0).ToUpper)
                ' Checked after the extension, so a START.DAT name turns the effect back to Copy.
                If String.Compare(filename, "START.DAT") = 0 Then e.Effect = DragDropEffects.Copy

            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles only the first dropped file. The drop is sent to the target the button stands for:
    ''' the direct panel, a group, or one entry, since row buttons get this handler too.
    ''' </summary>
    Private Sub UniButton_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles UniButton.DragDrop, ButtonG0.DragDrop, ButtonG1.DragDrop, ButtonG2.DragDrop, ButtonG3.DragDrop, ButtonG4.DragDrop, ButtonG5.DragDrop, ButtonG6.DragDrop, ButtonG7.DragDrop, ButtonG8.DragDrop, ButtonG9.DragDrop
        'ファイルがドロップされた場合
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then

            'ドロップされたファイル名（フルパス）を取得
            Dim fullPath() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())

            'ドロップされたファイル（fullPath(0)）から処理
            If (fullPath.Length > 0) Then

                Dim ext As String = IO.Path.GetExtension(fullPath(0)).ToLower
                Select Case ext
                    Case ".zaltevan"
                        ' pushData and popData surround the send so the data loaded from the
                        ' dropped file is used only for this send, and the earlier data is put
                        ' back afterwards.
                        pushData()
                        loadData(fullPath(0))

                        ' dropf keeps the form open after PushButton. startDatDropped stays False,
                        ' so send builds start and loop data from the loaded file and does not
                        ' read startDatPath.
                        dropf = True
                        startDatDropped = False
                        startDatPath = fullPath(0)
                        PushButton(sender.name)
                        popData()
                End Select

                Dim filename As String = IO.Path.GetFileName(fullPath(0).ToUpper)
                ' A dropped START.DAT is sent as raw bytes in place of built start data; loop data
                ' still comes from the current data.
                If String.Compare(filename, "START.DAT") = 0 Then
                    dropf = True
                    startDatDropped = True
                    startDatPath = fullPath(0)
                    PushButton(sender.name)
                    ' Reset at once so later clicks build start data again.
                    startDatDropped = False
                End If
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Copies the progress value into the bar, capped at Maximum. A value below Minimum makes the
    ''' setter throw, and the empty Catch skips that tick.
    ''' </summary>
    Private Sub progressTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles progressTimer.Tick
        Try
            ProgressBar.Value = Math.Min(progress, ProgressBar.Maximum)
        Catch ex As Exception
        End Try
    End Sub

End Class
