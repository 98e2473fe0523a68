''' <summary>
''' Chooses how the document leaves the program: the export mode (appMode) and, for Export > PC
''' control, the connection (exportMode). OK stores and saves the choice; Cancel changes nothing.
''' </summary>
Public Class ModeSettingForm

    Private Sub ModeSettingForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Select Case My.Settings.appMode
            Case "UniPanel"
                UniPanelOption.Checked = True
            Case "MultiPanel"
                MultiPanelOption.Checked = True
            Case Else
                UsbMemoryOption.Checked = True
        End Select
        If My.Settings.exportMode = "COMDIRECT" Then
            ComDirectOption.Checked = True
        Else
            TcpDirectOption.Checked = True
        End If
    End Sub

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        If UniPanelOption.Checked Then
            My.Settings.appMode = "UniPanel"
        ElseIf MultiPanelOption.Checked Then
            My.Settings.appMode = "MultiPanel"
        Else
            My.Settings.appMode = "UsbMemory"
        End If
        If ComDirectOption.Checked Then
            My.Settings.exportMode = "COMDIRECT"
        Else
            My.Settings.exportMode = "TCPDIRECT"
        End If
        My.Settings.Save()
        ' The Tools and Export menus read appMode each time they open.
        appMode = My.Settings.appMode
        Me.Close()
    End Sub

    Private Sub CancelCommandButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelCommandButton.Click
        Me.Close()
    End Sub
End Class
