''' <summary>
''' Checks what the first start under the test culture leaves: a home folder ending in \zaltevan\fi,
''' the imported actions and bitmaps in their combos, initialized set and an untitled title. The
''' panel frame is 53 shorter for each line below eight, so two lines give 448 - 318 = 130.
''' </summary>
<Collection("app")>
Public Class StartTests
    <Fact>
    Public Sub FirstStartMakesFoldersImportsAndLaysOutThePanel()
        App.Run(Sub()
                    Assert.EndsWith("\zaltevan\fi", homeDir)
                    Assert.True(Directory.Exists(tmpDir))
                    Assert.True(File.Exists(actDir & "\line\" & zalteVan.My.Resources.clearback & ".laf"))
                    Assert.True(zalteVan.My.MySettings.Default.initialized)
                    Assert.Contains(zalteVan.My.Resources.clearback, App.Form1.lineActionCombo.Items.Cast(Of String))
                    Assert.Contains(zalteVan.My.Resources.inputtext, App.Form1.lBmpCombo.Items.Cast(Of String))
                    Assert.Equal(448 - 53 * (8 - icfPanel.danNum), App.Form1.panelFrame.Height)
                    Assert.Equal("無題.zaltevan", App.Form1.Text)
                End Sub)
    End Sub
End Class
