''' <summary>
''' Edits and saves the connection settings, in a single-panel layout, a multi-panel layout, or both
''' when appMode is "Develop". Load fills the controls from My.Settings, and OkButton_Click writes
''' them back and saves. In multi-panel use, each panel is one grid row, stored as one
''' CRLF-separated line of 15 ";"-separated fields in column order. Literal ";" inside a value is
''' turned into the full-width "；". Shift-dragging from the grid background or the form exports the
''' rows in that same format to a temp file. Dropping that file back on the grid appends its rows
''' through addComm.
''' </summary>
Public Class CommSettingForm

    ''' <summary>
    ''' In "Develop" mode both blocks run in order, so the multi-panel block's form size and OK
    ''' button position replace the single-panel ones.
    ''' </summary>
    Private Sub CommSettingForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        'DataGridViewを隠す
        Me.CommList.Visible = False
        Me.GGroupBox.Visible = False
        Me.UniGroupBox.Visible = False

        'アプリケーションモードがユニパネルの場合
        If appMode = "UniPanel" Or appMode = "Develop" Then

            helpLabel.Visible = False
            UniGroupBox.Visible = True
            Me.Size = New Size(489, 226)
            OkButton.Location = New Point(425, 24)

            '使用可能なポートを抽出する
            Dim commPort As String
            ' Ports are listed as they exist when the form opens, and the list is not refreshed
            ' while it stays open.
            For Each commPort In My.Computer.Ports.SerialPortNames
                commPortComboBox.Items.Add(commPort)
            Next

            '前回のIPAddressを入れる
            commPortComboBox.Text = My.Settings.commPort
            commSettingTextBox.Text = My.Settings.commSetting
            ipAddressTextBox.Text = My.Settings.ipAddress
            tcpPortTextBox.Text = My.Settings.tcpPort
            '前回の選択を復元する
            ' Any other stored value leaves both options unchecked, and OK then keeps the stored
            ' mode.
            If My.Settings.commMode = "COM" Then
                ' Setting Checked raises Option_CheckedChanged, which enables the matching COM or
                ' TCP panel.
                ComOption.Checked = True
            ElseIf My.Settings.commMode = "TCP" Then
                TcpOption.Checked = True
            End If

        End If

        'アプリケーションモードがマルチパネルの場合
        If appMode = "MultiPanel" Or appMode = "Develop" Then

            ' In "Develop" mode the help label keeps the hidden state the single-panel block gave
            ' it.
            If appMode = "MultiPanel" Then
                helpLabel.Visible = True
            End If
            '-------------------------------------------------

            '通信リストDataGridView
            '-------------------------------------------------
            '列タイトル
            CommList.Visible = True
            ' BoundsSpecified.Width means only the width changes, and the zero arguments are
            ' ignored. The same holds for X on the group box below.
            CommList.SetBounds(0, 0, 1055, 0, BoundsSpecified.Width)
            GGroupBox.Visible = True
            GGroupBox.SetBounds(429, 0, 0, 0, BoundsSpecified.X)
            Me.Size = New Size(1085, 361)
            OkButton.Location = New Point(1013, 33)
            'タイトル
            Dim titles() As String = { _
            My.Resources.ResourceManager.GetString("panelname"), _
            My.Resources.ResourceManager.GetString("direction"), _
            "I/F", "IpAdd/COM", "TcpPort/Setting", _
            "G1", "G2", "G3", "G4", "G5", "G6", "G7", "G8", "G9", "G10"}
            '横の幅
            Dim widths() As Integer = {160, 40, 60, 100, 100, 40, 40, 40, 40, 40, 40, 40, 40, 40, 40}
            '項目数
            Dim cEnd As Integer = UBound(widths)
            ' cEnd is UBound(widths) = 14, giving 15 columns. titles and widths must keep the same
            ' length and the same order as the saved fields.
            Dim c As Integer, r As Integer

            'ComboBox設定
            Dim directionColumn As New DataGridViewComboBoxColumn()
            ' These are the only values the direction cells offer. DefaultValuesNeeded and the
            ' save fallback both use "H".
            directionColumn.Items.Add("H")
            directionColumn.Items.Add("V")
            directionColumn.Items.Add("N")
            Dim IFColumn As New DataGridViewComboBoxColumn()
            IFColumn.Items.Add("TCP")
            IFColumn.Items.Add("COM")
            'Checkbox設定
            Dim chColumn(9) As DataGridViewCheckBoxColumn
            ' There are ten checkbox columns, one per group G1 to G10, filled from grid column c
            ' at array index c - 5.
            For c = 0 To UBound(chColumn)
                chColumn(c) = New DataGridViewCheckBoxColumn
            Next

            With CommList
                .Columns.Clear()   '列をクリア
                .BackgroundColor = Color.LightGray '背景色を設定
                .RowsDefaultCellStyle.BackColor = Color.Honeydew
                .AlternatingRowsDefaultCellStyle.BackColor = Color.Ivory
                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                With CommList
                    ' The column index c equals the field index in a saved line. Columns 1 and 2
                    ' become combo boxes, 5 to 14 checkboxes, and the rest text columns named
                    ' "col" & c.
                    For c = 0 To cEnd
                        Select Case c
                            Case 1 'ComboBox縦横指定
                                directionColumn.HeaderText = titles(c)
                                .Columns.Add(directionColumn)
                            Case 2 'ComboBox tcp/com指定
                                IFColumn.HeaderText = titles(c)
                                .Columns.Add(IFColumn)
                            Case 5, 6, 7, 8, 9, 10, 11, 12, 13, 14 'Checkbox
                                chColumn(c - 5).HeaderText = titles(c)
                                .Columns.Add(chColumn(c - 5))
                            Case Else
                                .Columns.Add("col" & c.ToString, titles(c))
                        End Select
                        ' Columns(c) is the column just added, because columns are added strictly
                        ' in index order from an empty collection.
                        .Columns(c).Width = widths(c)
                    Next
                End With

                'データロード
                If My.Settings.commList <> "" Then
                    ' Each CRLF-separated line becomes one row. Its ";"-separated fields fill the
                    ' cells in column order.
                    Dim lines() As String = Split(My.Settings.commList, vbCrLf)
                    For r = 0 To UBound(lines)
                        Dim fields() As String = Split(lines(r), ";")
                        ' This pads short lines with Nothing and drops fields past index 14, so
                        ' every cell index up to 14 exists. Example: "P1;H;TCP" leaves fields 3 to
                        ' 14 as Nothing, giving empty text cells and unchecked boxes.
                        ReDim Preserve fields(cEnd)
                        Dim row As DataGridViewRow = New DataGridViewRow()
                        row.CreateCells(CommList)

                        For c = 0 To UBound(fields)
                            ' Only the exact text "True" gives True. "False", lowercase "false",
                            ' Nothing and any other text all give False. OK writes
                            ' Boolean.ToString, which is "True" or "False".
                            If c >= 5 And c <= 14 Then
                                Try
                                    Select Case fields(c)
                                        Case "True"
                                            row.Cells(c).Value = True
                                        Case "False"
                                            row.Cells(c).Value = False
                                        Case Else
                                            row.Cells(c).Value = False
                                    End Select
                                Catch
                                    row.Cells(c).Value = False
                                End Try
                            Else
                                row.Cells(c).Value = fields(c)
                            End If
                        Next

                        ' Added rows go above the grid's blank new-row line.
                        .Rows.Add(row)
                    Next
                End If
            End With
            '-------------------------------------------------

            'グループ設定画面
            '-------------------------------------------------
            Dim groupList As String = My.Settings.groupName
            ' Entry i of the ";"-separated group list goes into GTextBox(i + 1), found by control
            ' name, matching the order OK joins them in.
            Dim groupName() As String = Split(groupList, ";")
            For c = 0 To UBound(groupName)
                GGroupBox.Controls("GTextBox" & (c + 1)).Text = groupName(c)
            Next
            '-------------------------------------------------
        End If


    End Sub

    ''' <summary>
    ''' These values fill a row the user starts typing into the new-row line. OK and the exports
    ''' fall back to the same per-column values when a cell holds no value.
    ''' </summary>
    Private Sub CommList_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles CommList.DefaultValuesNeeded
        e.Row.Cells(0).Value = My.Resources.ResourceManager.GetString("newpanel")
        e.Row.Cells(1).Value = "H"
        e.Row.Cells(2).Value = "TCP"
        e.Row.Cells(3).Value = "1.1.1.1"
        e.Row.Cells(4).Value = "10000"
        e.Row.Cells(5).Value = "false"
        e.Row.Cells(6).Value = "false"
        e.Row.Cells(7).Value = "false"
        e.Row.Cells(8).Value = "false"
        e.Row.Cells(9).Value = "false"
        e.Row.Cells(10).Value = "false"
        e.Row.Cells(11).Value = "false"
        e.Row.Cells(12).Value = "false"
        e.Row.Cells(13).Value = "false"
        e.Row.Cells(14).Value = "false"
    End Sub

    ''' <summary>
    ''' The single-panel fields are copied straight from the controls. If neither option is checked,
    ''' the stored commMode is left as it was.
    ''' </summary>
    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click

        'アプリケーションモードがユニパネルの場合
        If appMode = "UniPanel" Or appMode = "Develop" Then
            My.Settings.commPort = commPortComboBox.Text
            My.Settings.commSetting = commSettingTextBox.Text
            My.Settings.ipAddress = ipAddressTextBox.Text
            My.Settings.tcpPort = tcpPortTextBox.Text
            '今のモードを保存する
            If ComOption.Checked Then
                My.Settings.commMode = "COM"
            End If
            If TcpOption.Checked Then
                My.Settings.commMode = "TCP"
            End If
        End If

        '2011 03/25 グループリスト保存処理追加
        'アプリケーションモードがマルチパネルの場合
        If appMode = "MultiPanel" Or appMode = "Develop" Then

            'グリッドリスト収集
            'パネル名とIP/IFで規定
            Dim lines(CommList.RowCount - 2) As String
            ' n counts the rows actually kept. lines is sized for every filled row and shrunk to n
            ' afterwards.
            Dim n As Integer = 0
            Dim r As Integer = 0
            Dim c As Integer
            ' RowCount includes the blank new-row line at the bottom, so only RowCount - 1 rows
            ' are read. For example, 4 grid rows means 3 panels, indices 0 to 2. With only the new
            ' row, lines is empty and this loop never runs.
            For r = 0 To (CommList.RowCount - 2)
                ' VB compares Nothing as equal to "", so rows whose name is blank or was never set
                ' are left out.
                If CommList.Rows(r).Cells(0).Value <> "" Then
                    Dim l As String = String.Empty
                    For c = 0 To CommList.ColumnCount - 1
                        Try
                            ' Replacing ";" with "；" keeps ";" a pure field separator. A cell
                            ' whose Value is Nothing makes ToString throw, which lands in the
                            ' Catch below.
                            l = l & CommList.Rows(r).Cells(c).Value.ToString.Replace(";", "；").Trim & ";"
                        Catch
                            ' The fallback values per column are the same as in
                            ' CommList_DefaultValuesNeeded.
                            Select Case c
                                Case 1
                                    l &= "H;"
                                Case 2
                                    l &= "TCP;"
                                Case 3
                                    l &= "1.1.1.1;"
                                Case 4
                                    l &= "10000;"
                                Case Else
                                    l &= "false;"
                            End Select
                        End Try
                    Next
                    lines(n) = l.Substring(0, l.Length - 1)
                    n = n + 1
                End If
            Next

            'あればアレイに入れる
            If n >= 1 Then
                ' This shrinks lines so skipped rows leave no empty slots in the join. Example: 3
                ' filled rows with one unnamed give n = 2 and lines(0 to 1).
                ReDim Preserve lines(n - 1)
                My.Settings.commList = String.Join(vbCrLf, lines)
            Else
                My.Settings.commList = ""
            End If

            'グループリスト保存処理
            My.Settings.groupName = _
            GTextBox1.Text.Replace(";", "；") & ";" & _
            GTextBox2.Text.Replace(";", "；") & ";" & _
            GTextBox3.Text.Replace(";", "；") & ";" & _
            GTextBox4.Text.Replace(";", "；") & ";" & _
            GTextBox5.Text.Replace(";", "；") & ";" & _
            GTextBox6.Text.Replace(";", "；") & ";" & _
            GTextBox7.Text.Replace(";", "；") & ";" & _
            GTextBox8.Text.Replace(";", "；") & ";" & _
            GTextBox9.Text.Replace(";", "；") & ";" & _
            GTextBox10.Text.Replace(";", "；")

        End If

        ' Settings are saved in every mode before closing, including the group names joined in
        ' GTextBox1 to GTextBox10 order above.
        My.Settings.Save()
        Me.Close()

    End Sub

    ''' <summary>
    ''' sender is late bound. Comparing its Boolean checked with "True" converts the text. Only the
    ''' option that became checked acts, and the event from the one being unchecked is ignored.
    ''' </summary>
    Private Sub Option_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComOption.CheckedChanged, TcpOption.CheckedChanged
        If sender.checked = "True" Then
            Select Case sender.name
                Case "ComOption"
                    Me.ComPanel.Enabled = True
                    Me.TcpPanel.Enabled = False
                Case "TcpOption"
                    Me.ComPanel.Enabled = False
                    Me.TcpPanel.Enabled = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' A Shift+press on an empty part of the grid drags every named row out as a file, in the same
    ''' line format that OK saves.
    ''' </summary>
    Private Sub CommList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CommList.MouseDown
        If (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then

            'csvに書き込む
            Dim csvLine As String
            Dim lines(CommList.RowCount - 2) As String
            Dim r As Integer = 0
            Dim c As Integer
            For r = 0 To (CommList.RowCount - 2)
                Dim l As String = String.Empty
                For c = 0 To CommList.ColumnCount - 1
                    ' The name test sits inside the column loop, so an unnamed row leaves l empty
                    ' and its slot in lines stays Nothing.
                    If CommList.Rows(r).Cells(0).Value <> "" Then
                        Try
                            l = l & CommList.Rows(r).Cells(c).Value.ToString.Replace(";", "；").Trim & ";"
                        Catch
                            Select Case c
                                Case 1
                                    l &= "H;"
                                Case 2
                                    l &= "TCP;"
                                Case 3
                                    l &= "1.1.1.1;"
                                Case 4
                                    l &= "10000;"
                                Case Else
                                    l &= "false;"
                            End Select
                        End Try
                    End If
                Next
                ' A row without a name adds no line, as OK leaves it out too.
                If l <> "" Then lines(r) = l.Substring(0, l.Length - 1)
            Next
            ' Where drops the Nothing slots of skipped rows. Example: rows P1, an unnamed row, and
            ' P2 give two CRLF-joined lines.
            csvLine = String.Join(vbCrLf, lines.Where(Function(x) x IsNot Nothing))
            'マウスがドラッグされた位置にあるカラムを調べる
            Dim dgv As DataGridView = DirectCast(sender, DataGridView)
            ' HitTest type None means the press was not on a cell or header, so ordinary clicks on
            ' cells still edit normally.
            If dgv.HitTest(e.X, e.Y).Type = DataGridViewHitTestType.None Then
                Dim data As DataObject = New DataObject
                ' The same temp file name is overwritten on each drag. StreamWriter writes UTF-8,
                ' which commList_DragDrop reads back as UTF-8.
                Dim exportFile As String = tmpDir & "\zalteVanCommList.itl"
                Dim sw As IO.StreamWriter = New IO.StreamWriter(exportFile)
                sw.Write(csvLine)
                sw.Close()
                data.SetData(DataFormats.FileDrop, New String() {exportFile})
                ' DoDragDrop returns only when the drag ends, so the file is already complete when
                ' a target reads it.
                DoDragDrop(data, DragDropEffects.Copy)
            End If
        End If
    End Sub
    '-------------------------------------------------
    Private Sub CommSettingForm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' This is the same export started from the form's own surface. The form's MouseDown fires
        ' only for presses outside its child controls, so no hit test is needed.
        If (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then

            'csvに書き込む
            Dim csvLine As String
            Dim lines(CommList.RowCount - 2) As String
            Dim r As Integer = 0
            Dim c As Integer
            For r = 0 To (CommList.RowCount - 2)
                Dim l As String = String.Empty
                For c = 0 To CommList.ColumnCount - 1
                    If CommList.Rows(r).Cells(0).Value <> "" Then
                        Try
                            l = l & CommList.Rows(r).Cells(c).Value.ToString.Replace(";", "；").Trim & ";"
                        Catch
                            Select Case c
                                Case 1
                                    l &= "H;"
                                Case 2
                                    l &= "TCP;"
                                Case 3
                                    l &= "1.1.1.1;"
                                Case 4
                                    l &= "10000;"
                                Case Else
                                    l &= "false;"
                            End Select
                        End Try
                    End If
                Next
                ' A row without a name adds no line, as OK leaves it out too.
                If l <> "" Then lines(r) = l.Substring(0, l.Length - 1)
            Next
            csvLine = String.Join(vbCrLf, lines.Where(Function(x) x IsNot Nothing))

            Dim data As DataObject = New DataObject
            Dim exportFile As String = tmpDir & "\zalteVanCommList.itl"
            Dim sw As IO.StreamWriter = New IO.StreamWriter(exportFile)
            sw.Write(csvLine)
            sw.Close()
            data.SetData(DataFormats.FileDrop, New String() {exportFile})
            DoDragDrop(data, DragDropEffects.Copy)
        End If
    End Sub

    ''' <summary>
    ''' The drop is accepted only when the first dropped file has the export file name. Otherwise
    ''' Effect stays None and the drop is refused.
    ''' </summary>
    Private Sub commList_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles CommList.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim fileName As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())
            If System.IO.Path.GetFileName(fileName(0)) = "zalteVanCommList.itl" Then
                e.Effect = DragDropEffects.Copy
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the first dropped file is read. Its rows are appended after the existing ones.
    ''' </summary>
    Private Sub commList_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles CommList.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim file As String
            Dim name As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())
            file = name(0)
            If System.IO.Path.GetFileName(file) = "zalteVanCommList.itl" Then
                Dim sr As New System.IO.StreamReader(file, System.Text.Encoding.GetEncoding("UTF-8"))
                Dim s As String = sr.ReadToEnd
                sr.Close()
                addComm(s)
            End If
        End If
    End Sub

    Private Sub addComm(ByVal s As String)
        Dim lines() As String = Split(s, vbCrLf)
        Dim r As Integer
        Dim c As Integer
        For r = 0 To UBound(lines)
            Dim fields() As String = Split(lines(r), ";")
            Dim row As DataGridViewRow = New DataGridViewRow()
            row.CreateCells(CommList)
            For c = 0 To UBound(fields)
                ' The same Boolean parsing as in Load: only "True" checks a group box.
                If c >= 5 And c <= 14 Then
                    Try
                        Select Case fields(c)
                            Case "True"
                                row.Cells(c).Value = True
                            Case "False"
                                row.Cells(c).Value = False
                            Case Else
                                row.Cells(c).Value = False
                        End Select
                    Catch
                        row.Cells(c).Value = False
                    End Try
                Else
                    row.Cells(c).Value = fields(c)
                End If
            Next
            CommList.Rows.Add(row)
        Next
    End Sub

End Class
