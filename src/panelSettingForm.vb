''' <summary>
''' Lets the user choose a display device and a line count, then applies that choice across the
''' program. On load the form opens collapsed, with every line checkbox ticked. Changing the line
''' count resizes the frame and the form, and shows only the checkboxes up to the chosen index. OK
''' saves the device, sets the dot size and per-device folders, and reloads line actions and bitmap
''' names. It then resets the panel to one line with every line enabled, and resizes Form1's
''' browsers and text box before redrawing.
''' </summary>
Public Class panelSettingForm
    Private Sub panelSettingForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim idx As Integer
        deviceCombo.Text = My.Settings.displayType
        linesCombo.SelectedIndex = 0
        ' The checkboxes lineCheck0 through lineCheckDANMAX must all exist in scrollFrame, because
        ' a missing name returns Nothing and setting Checked then throws.
        For idx = 0 To DANMAX
            DirectCast(scrollFrame.Controls("lineCheck" + idx.ToString), CheckBox).Checked = True
        Next
        dansuuFrame.Visible = False
        scrollFrame.Visible = False
        Me.Height = 70
    End Sub

    Private Sub linesCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles linesCombo.SelectedIndexChanged
        Dim idx As Integer
        ' Each step of the index adds 30 to the height, so index 2 gives 60 + 60 = 120.
        scrollFrame.Size = New Drawing.Size(122, 60 + 30 * linesCombo.SelectedIndex)
        For idx = 0 To DANMAX
            If idx > linesCombo.SelectedIndex Then
                scrollFrame.Controls("lineCheck" + idx.ToString).Visible = False
            Else
                scrollFrame.Controls("lineCheck" + idx.ToString).Visible = True
            End If
        Next
        ' Only the size is applied, so the form keeps its position; index 2 gives a height of 150
        ' + 90 = 240.
        Me.SetBounds(0, 0, 159, 150 + 30 * (linesCombo.SelectedIndex + 1), Windows.Forms.BoundsSpecified.Size)
        Me.Refresh()
        Application.DoEvents()
    End Sub

    Private Sub okCommandButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okCommandButton.Click
        My.Settings.displayType = deviceCombo.Text
        ' Any other device name leaves displayDotX and displayDotY at their previous values.
        Select Case My.Settings.displayType
            Case "iPD-011"
                displayDotX = 384
                displayDotY = 32
            Case "iPD-004"
                displayDotX = 512
                displayDotY = 32
        End Select
        ' "iPD-011" uses the plain folder, while "iPD-004" gives "\actfiles_iPD-004";
        ' CreateDirectory does nothing if the folder already exists.
        If My.Settings.displayType = "iPD-011" Then
            actDir = homeDir + "\actfiles"
        Else
            actDir = homeDir + "\actfiles_" & My.Settings.displayType
        End If
        System.IO.Directory.CreateDirectory(actDir)
        If My.Settings.displayType = "iPD-011" Then
            imageDir = homeDir + "\bmpfiles"
        Else
            imageDir = homeDir + "\bmpfiles_" & My.Settings.displayType
        End If
        System.IO.Directory.CreateDirectory(imageDir)
        LoadLineAction()
        LoadBmpFileName()
        icfPanel.danNum = 1
        Dim idx As Integer
        For idx = 0 To DANMAX
            icfPanel.linef(idx) = True
        Next
        Me.Close()
        Form1.saveMySettings()
        ' For example, 512 gives "GU512X32"; the height stays 32 whatever displayDotY is.
        GU.moduleName = "GU" & displayDotX.ToString & "X32"
        GU.moduleDotX = displayDotX
        GU.moduleDotY = 32
        For idx = 0 To DANMAX
            ' Each line's browser is placed at offset 16,15 and sized to the module's dot width
            ' and height.
            Form1.panelFrame.Controls("lineFrame" + idx.ToString).Controls("mesBrowser" + idx.ToString).SetBounds(16, 15, GU.moduleDotX, GU.moduleDotY)
            DirectCast(Form1.panelFrame.Controls("lineFrame" + idx.ToString).Controls("mesBrowser" + idx.ToString), ExWebBrowser).Navigate(homeDir + "\dummy.htm")
        Next
        Form1.mesTextBox.AutoSize = False
        Form1.mesTextBox.SetBounds(0, 0, displayDotX, displayDotY, Windows.Forms.BoundsSpecified.Size)
        Form1.panelReset()
        icfPanel.layout()
        icfPanel.display()
    End Sub

End Class
