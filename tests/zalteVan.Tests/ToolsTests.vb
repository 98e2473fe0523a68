<Collection("app")>
Public Class ToolsTests
    Private Shared Function Shown(ByVal menu As ToolStripMenuItem) As Boolean
        Return menu.Available
    End Function

    <Fact>
    Public Sub ModeSettingDecidesTheExportMenuAndCancelKeepsIt()
        App.Run(Sub()
                    Dim s = zalteVan.My.MySettings.Default
                    Using f As New ModeSettingForm()
                        f.Show()
                        f.UniPanelOption.Checked = True
                        f.ComDirectOption.Checked = True
                        f.OkButton.PerformClick()
                    End Using
                    Assert.Equal("UniPanel", s.appMode)
                    Assert.Equal("COMDIRECT", s.exportMode)
                    Assert.Equal("UniPanel", appMode)
                    App.Invoke(App.Form1, "書出しOToolStripMenuItem_DropDownOpening", Nothing, EventArgs.Empty)
                    Assert.False(Shown(App.Form1.USBメモリーへの書出しUToolStripMenuItem))
                    Assert.True(Shown(App.Form1.表示パネルへの通信登録PToolStripMenuItem))
                    Using f As New ModeSettingForm()
                        f.Show()
                        Assert.True(f.UniPanelOption.Checked)
                        f.UsbMemoryOption.Checked = True
                        f.CancelCommandButton.PerformClick()
                    End Using
                    Assert.Equal("UniPanel", s.appMode)
                    Using f As New ModeSettingForm()
                        f.Show()
                        f.UsbMemoryOption.Checked = True
                        f.OkButton.PerformClick()
                    End Using
                    App.Invoke(App.Form1, "書出しOToolStripMenuItem_DropDownOpening", Nothing, EventArgs.Empty)
                    Assert.True(Shown(App.Form1.USBメモリーへの書出しUToolStripMenuItem))
                    Assert.False(Shown(App.Form1.表示パネルへの通信登録PToolStripMenuItem))
                End Sub)
    End Sub

    <Fact>
    Public Sub LanguageChoiceIsSavedAndConfirmed()
        App.Run(Sub()
                    Dim s = zalteVan.My.MySettings.Default
                    Using f As New LanguageForm()
                        f.Tag = ""
                        f.Show()
                        f.CancelCommandButton.PerformClick()
                        Assert.Equal("", f.Tag)
                    End Using
                    Using f As New LanguageForm()
                        f.Tag = ""
                        f.Show()
                        Assert.Contains("System", f.CultureCombo.Items.Cast(Of String))
                        f.CultureCombo.SelectedItem = "ja-JP"
                        f.OkButton.PerformClick()
                        Assert.Equal("OK", f.Tag)
                    End Using
                    Assert.Equal("ja-JP", s.Culture)
                    Assert.False(s.initialized)
                    s.Culture = App.Culture
                    s.initialized = True
                End Sub)
    End Sub
End Class
