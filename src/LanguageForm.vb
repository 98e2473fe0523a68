''' <summary>
''' Chooses the culture of the next start: "System" (the machine's) or one the program has texts
''' for. OK stores and saves it and sets Tag to "OK"; Cancel leaves Tag as Form1 set it.
''' </summary>
Public Class LanguageForm

    Private Sub LanguageForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CultureCombo.Items.Add("System")
        CultureCombo.Items.Add("ja-JP")
        CultureCombo.SelectedItem = My.Settings.Culture
        If CultureCombo.SelectedIndex = -1 Then CultureCombo.SelectedIndex = 0
    End Sub

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        If CultureCombo.Text <> My.Settings.Culture Then
            ' Each language keeps its own folders, so the next start imports the initial files there.
            My.Settings.initialized = False
        End If
        My.Settings.Culture = CultureCombo.Text
        My.Settings.Save()
        Me.Tag = "OK"
        Me.Close()
    End Sub

    Private Sub CancelCommandButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelCommandButton.Click
        Me.Close()
    End Sub
End Class
