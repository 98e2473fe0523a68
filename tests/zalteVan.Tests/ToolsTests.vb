''' <summary>
''' Opens each settings form with Show, changes its controls and presses OK or Cancel. It then
''' checks MySettings and how Form1 or SendForm reflects the result. The program is shared with the
''' other tests, so culture, initialized and appMode are put back at the end. The panel model is
''' left on the 384-dot iPD-011.
''' </summary>
<Collection("app")>
Public Class ToolsTests
    Private Shared Function Shown(ByVal menu As ToolStripMenuItem) As Boolean
        ' Available reports the item's own setting, whereas Visible would read False while the
        ' menu's drop-down is closed.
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
                        ' UniPanel mode with COMDIRECT export.
                        f.OkButton.PerformClick()
                    End Using
                    Assert.Equal("UniPanel", s.appMode)
                    Assert.Equal("COMDIRECT", s.exportMode)
                    Assert.Equal("UniPanel", appMode)
                    ' The drop-down handler decides which export items show: here, panel
                    ' registration instead of the USB export.
                    App.Invoke(App.Form1, "書出しOToolStripMenuItem_DropDownOpening", Nothing, EventArgs.Empty)
                    Assert.False(Shown(App.Form1.USBメモリーへの書出しUToolStripMenuItem))
                    Assert.True(Shown(App.Form1.表示パネルへの通信登録PToolStripMenuItem))
                    Using f As New ModeSettingForm()
                        f.Show()
                        Assert.True(f.UniPanelOption.Checked)
                        f.UsbMemoryOption.Checked = True
                        ' Cancelling after switching to USB memory keeps the saved mode.
                        f.CancelCommandButton.PerformClick()
                    End Using
                    Assert.Equal("UniPanel", s.appMode)
                    Using f As New ModeSettingForm()
                        f.Show()
                        f.UsbMemoryOption.Checked = True
                        f.OkButton.PerformClick()
                    End Using
                    App.Invoke(App.Form1, "書出しOToolStripMenuItem_DropDownOpening", Nothing, EventArgs.Empty)
                    ' With USB memory confirmed, the two items trade places.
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
                        ' Cancel leaves Tag as it was, while OK below sets it to "OK".
                        f.CancelCommandButton.PerformClick()
                        Assert.Equal("", f.Tag)
                    End Using
                    Using f As New LanguageForm()
                        f.Tag = ""
                        f.Show()
                        ' System is offered alongside the named cultures.
                        Assert.Contains("System", f.CultureCombo.Items.Cast(Of String))
                        f.CultureCombo.SelectedItem = "ja-JP"
                        f.OkButton.PerformClick()
                        Assert.Equal("OK", f.Tag)
                    End Using
                    Assert.Equal("ja-JP", s.Culture)
                    ' Saving a new culture clears initialized.
                    Assert.False(s.initialized)
                    ' Back to the test culture, and to the initialized state that the first start
                    ' set.
                    s.Culture = App.Culture
                    s.initialized = True
                End Sub)
    End Sub

    <Fact>
    Public Sub PanelSettingSizesTheModuleFoldersAndPreview()
        App.Run(Sub()
                    ' iPD-004 uses 512 dots and folders ending in _iPD-004; iPD-011 uses 384 dots
                    ' and the plain folders, so the loop ends on 384.
                    For Each m In {New With {.model = "iPD-004", .dots = 512, .suffix = "_iPD-004"}, New With {.model = "iPD-011", .dots = 384, .suffix = ""}}
                        Using f As New panelSettingForm()
                            f.Show()
                            f.deviceCombo.Text = m.model
                            f.okCommandButton.PerformClick()
                        End Using
                        Assert.Equal(m.dots, GU.moduleDotX)
                        Assert.EndsWith("\actfiles" & m.suffix, actDir)
                        Assert.EndsWith("\bmpfiles" & m.suffix, imageDir)
                        ' The preview is redrawn from the typed text, and its width must match the
                        ' module.
                        App.ClickLine(0)
                        App.TypeText(m.model)
                        Using img As New Bitmap(New MemoryStream(App.Preview(0)))
                            Assert.Equal(m.dots, img.Width)
                        End Using
                    Next
                End Sub)
    End Sub

    <Fact>
    Public Sub CommSettingGridAndGroupsBecomeSendButtons()
        App.Run(Sub()
                    Dim s = zalteVan.My.MySettings.Default
                    ' Starts from no panels and no groups.
                    appMode = "MultiPanel"
                    s.commList = ""
                    s.groupName = ""
                    Using f As New CommSettingForm()
                        f.Show()
                        f.CommList.Rows.Add("P1", "V", "TCP", "127.0.0.1", "10001", True, False, False, False, False, False, False, False, False, False)
                        ' A row with only a name gets each column's default.
                        f.CommList.Rows.Add("P2")
                        f.GTextBox2.Text = "all;"
                        f.OkButton.PerformClick()
                    End Using
                    Assert.Equal("P1;V;TCP;127.0.0.1;10001;True" & String.Concat(Enumerable.Repeat(";False", 9)) & vbCrLf &
                                 "P2;H;TCP;1.1.1.1;10000" & String.Concat(Enumerable.Repeat(";false", 10)), s.commList)
                    ' The first group stays empty, and the ; typed in the name is saved as a
                    ' full-width ；, so it cannot split the ;-separated list.
                    Assert.Equal(";all；;;;;;;;;", s.groupName)
                    Using f As New SendForm()
                        f.Show()
                        Assert.Equal("P1", f.UniPanel.Controls("Button0").Text)
                        Assert.Equal("P2", f.UniPanel.Controls("Button1").Text)
                        Assert.Null(f.UniPanel.Controls("Button2"))
                        ' An empty group name hides its button.
                        Assert.False(f.GGroupBox.Controls("ButtonG0").Visible)
                        Assert.True(f.GGroupBox.Controls("ButtonG1").Visible)
                        Assert.Equal("all；", f.GGroupBox.Controls("ButtonG1").Text)
                    End Using
                    Using f As New CommSettingForm()
                        f.Show()
                        ' The saved flags come back as boxes, checked or not.
                        Assert.Equal(True, f.CommList.Rows(0).Cells(5).Value)
                        Assert.Equal(False, f.CommList.Rows(1).Cells(5).Value)
                        ' An exported list dropped on the grid, which the export offers to copy.
                        Dim itl = tmpDir & "\zalteVanCommList.itl"
                        File.WriteAllText(itl, "P3;N;TCP;127.0.0.1;10002;False;True;False;False;False;False;False;False;False;False")
                        Dim drag As New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {itl}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.None)
                        ' DragEnter must set Effect to Copy for the .itl file.
                        App.Invoke(f, "commList_DragEnter", f.CommList, drag)
                        Assert.Equal(DragDropEffects.Copy, drag.Effect And drag.AllowedEffect)
                        App.Invoke(f, "commList_DragDrop", f.CommList, drag)
                        ' The dropped list adds P3 as row 2, with its second flag checked.
                        Assert.Equal("P3", f.CommList.Rows(2).Cells(0).Value)
                        Assert.Equal(True, f.CommList.Rows(2).Cells(6).Value)
                    End Using
                    ' Restores the mode from the saved settings.
                    appMode = s.appMode
                End Sub)
    End Sub

    <Fact>
    Public Sub InitialImportRestoresActionsAndChimeChangesStartDat()
        App.Run(Sub()
                    Dim laf = actDir & "\line\静止.laf"
                    ' Removes one action so the import has something to restore.
                    File.Delete(laf)
                    App.Invoke(App.Form1, "初期インポートIToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                    Assert.True(File.Exists(laf))
                    OutputTests.TwoLineDocument()
                    Dim quiet = startDatMake("")
                    ' Each click toggles chimeMode, first on and then off. START.DAT differs from
                    ' the quiet one only while the chime is on.
                    For Each chime In {True, False}
                        ' The menu's drop-down handler runs first, as it would when a user opens
                        ' the menu.
                        App.Invoke(App.Form1, "ツールToolStripMenuItem_DropDownOpening", Nothing, EventArgs.Empty)
                        App.Invoke(App.Form1, "NewMessageChimeToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                        Assert.Equal(chime, zalteVan.My.MySettings.Default.chimeMode)
                        Assert.Equal(Not chime, quiet.SequenceEqual(startDatMake("")))
                    Next
                End Sub)
    End Sub
End Class
