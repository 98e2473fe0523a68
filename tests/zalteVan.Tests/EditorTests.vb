''' <summary>
''' Drives Form1's editor through the App helpers on the shared UI thread, then checks two things:
''' the document model in icfPanel, and the form state (editDan, editPage, editStep, which frames
''' show, which buttons are enabled). All tests share one running program, so each one first lays
''' out a fresh panel with App.NewPanel, either directly or through OutputTests.TwoLineDocument.
''' Text usually reaches a page or step message the same way: click a line, type, press Enter. The
''' open-file test finishes with backupData, so it leaves no pending change behind.
''' </summary>
<Collection("app")>
Public Class EditorTests
    <Fact>
    Public Sub TypedTextOnAClickedLineChangesItsPreview()
        App.Run(Sub()
                    App.NewPanel(2, 0)
                    Dim before = App.Preview(1)
                    App.ClickLine(1)
                    ' Clicking a page line selects it as editDan and opens the page editor, not
                    ' the step timeline.
                    Assert.Equal(1, editDan)
                    Assert.True(App.Form1.mesTextBox.Visible)
                    Assert.True(App.Form1.PageEditFrame.Visible)
                    ' Enter through ProcessDialogKey commits the box into the current page, which
                    ' is editPage 0 here.
                    App.TypeText("ABC")
                    Assert.Equal("ABC", icfPanel.page(0).message(1).text)
                    Assert.False(before.SequenceEqual(App.Preview(1)))
                End Sub)
    End Sub

    <Fact>
    Public Sub PagesAreAddedSwappedWalkedAndDeleted()
        App.Run(Sub()
                    App.NewPanel(1)
                    App.ClickLine(0)
                    App.TypeText("one")
                    ' pageIncCommand adds a page after the current one and moves to it. On the
                    ' last page, the swap to the right is disabled and the swap to the left is
                    ' enabled.
                    App.Form1.pageIncCommand.PerformClick()
                    Assert.Equal(2, icfPanel.pageNum)
                    Assert.Equal(1, editPage)
                    Assert.Equal(2, App.Form1.pageSlider.Maximum)
                    Assert.False(App.Form1.pageRightCommand.Enabled)
                    Assert.True(App.Form1.pageLeftCommand.Enabled)
                    App.ClickLine(0)
                    App.TypeText("two")
                    ' pageLeftCommand swaps the current page with the one before it and follows
                    ' it, so "two" ends up on page 0 and "one" on page 1.
                    App.Form1.pageLeftCommand.PerformClick()
                    Assert.Equal(0, editPage)
                    Assert.Equal("two", icfPanel.page(0).message(0).text)
                    Assert.Equal("one", icfPanel.page(1).message(0).text)
                    ' pageMoveLeft and pageMoveright only walk between pages; at page 0 there is
                    ' nothing to the left.
                    Assert.False(App.Form1.pageMoveLeftCommand.Enabled)
                    App.Form1.pageMoverightCommand.PerformClick()
                    Assert.Equal(1, editPage)
                    ' Deleting page 1, which holds "one", leaves a single page, and a lone page
                    ' cannot be deleted.
                    App.Form1.pageDecCommand.PerformClick()
                    Assert.Equal(1, icfPanel.pageNum)
                    Assert.Equal("two", icfPanel.page(0).message(0).text)
                    Assert.False(App.Form1.pageDecCommand.Enabled)
                    ' With no line selected the two pages swap all the same, and the text box, whose
                    ' Tag still names page 1, writes nothing into the page that moved there.
                    App.Form1.pageIncCommand.PerformClick()
                    ' Escape drops the line selection.
                    App.Invoke(App.Form1, "ProcessDialogKey", Keys.Escape)
                    App.Form1.pageLeftCommand.PerformClick()
                    Assert.Equal(0, editPage)
                    Assert.Equal("", icfPanel.page(0).message(0).text)
                    Assert.Equal("two", icfPanel.page(1).message(0).text)
                    App.Form1.pageRightCommand.PerformClick()
                    Assert.Equal(1, editPage)
                    Assert.Equal("two", icfPanel.page(0).message(0).text)
                    Assert.Equal("", icfPanel.page(1).message(0).text)
                    ' Adding a page with no line selected moves the later pages without writing the
                    ' box into the page that moved into the slot its Tag still names.
                    App.ClickLine(0)
                    App.TypeText("mid")
                    App.Form1.pageIncCommand.PerformClick()
                    App.ClickLine(0)
                    App.TypeText("three")
                    App.Invoke(App.Form1, "ProcessDialogKey", Keys.Escape)
                    App.Form1.pageMoveLeftCommand.PerformClick()
                    App.Form1.pageMoveLeftCommand.PerformClick()
                    App.Form1.pageIncCommand.PerformClick()
                    Assert.Equal(4, icfPanel.pageNum)
                    Assert.Equal("two", icfPanel.page(0).message(0).text)
                    Assert.Equal("", icfPanel.page(1).message(0).text)
                    Assert.Equal("mid", icfPanel.page(2).message(0).text)
                    Assert.Equal("three", icfPanel.page(3).message(0).text)
                End Sub)
    End Sub

    <Fact>
    Public Sub StepsAreAddedMovedAndDeletedOnAStepLine()
        App.Run(Sub()
                    App.NewPanel(2, 1)
                    App.ClickLine(1)
                    Assert.True(App.Form1.LineTimeLineFrame.Visible)
                    Assert.False(App.Form1.PageTimeLineFrame.Visible)
                    App.TypeText("first")
                    ' Adds a second step and moves to it, so editStep(1) becomes 1; the line is
                    ' clicked again before typing.
                    App.Form1.stepIncCommand.PerformClick()
                    App.ClickLine(1)
                    App.TypeText("second")
                    Assert.Equal(2, icfPanel.line(1).stepNum)
                    Assert.Equal(1, editStep(1))
                    Assert.False(App.Form1.stepRightCommand.Enabled)
                    ' stepLeftCommand swaps the current step with the previous one, as the page
                    ' swap does.
                    App.Form1.stepLeftCommand.PerformClick()
                    Assert.Equal("second", icfPanel.line(1).stepmessage(0).text)
                    Assert.Equal("first", icfPanel.line(1).stepmessage(1).text)
                    App.Invoke(App.Form1, "ProcessDialogKey", Keys.Up)
                    Assert.Equal(0, editDan)
                    Assert.True(App.Form1.PageEditFrame.Visible)
                    App.ClickLine(1)
                    ' After the swap, the step being edited holds "second"; deleting it leaves
                    ' "first" as the only step.
                    App.Form1.stepDecCommand.PerformClick()
                    Assert.Equal(1, icfPanel.line(1).stepNum)
                    Assert.Equal("first", icfPanel.line(1).stepmessage(0).text)
                    ' Escape leaves no line selected, so editDan becomes -1.
                    App.Invoke(App.Form1, "ProcessDialogKey", Keys.Escape)
                    Assert.Equal(-1, editDan)
                End Sub)
    End Sub

    <Fact>
    Public Sub ChosenBitmapAndActionChangeThePreview()
        App.Run(Sub()
                    App.NewPanel(1, 0)
                    App.ClickLine(0)
                    Dim before = App.Preview(0)
                    ' Choosing a bitmap stores its name in the step and hides the font button.
                    App.Form1.lBmpCombo.SelectedItem = "四角"
                    Assert.Equal("四角", icfPanel.line(0).stepmessage(0).bmpFile)
                    Assert.False(App.Form1.lFontCommand.Visible)
                    Assert.False(before.SequenceEqual(App.Preview(0)))
                    ' Choosing an action stores its name, and tmpDir\bg0.gif must then be a byte
                    ' copy of that action's .gif from actDir\line.
                    App.Form1.lineActionCombo.SelectedItem = "左スクロール"
                    Assert.Equal("左スクロール", icfPanel.line(0).stepmessage(0).stepAction)
                    Assert.Equal(File.ReadAllBytes(actDir & "\line\左スクロール.gif"), File.ReadAllBytes(tmpDir & "\bg0.gif"))
                End Sub)
    End Sub

    <Fact>
    Public Sub DroppedActionAndBitmapJoinTheirListsAndOtherFilesDoNot()
        App.Run(Sub()
                    App.NewPanel(1, 0)
                    Dim dir = Path.Combine(Path.GetTempPath(), "zalteVan-drop")
                    Directory.CreateDirectory(dir)
                    ' A .laf with a matching .gif under a new name, plus a .txt that neither list
                    ' should accept.
                    File.Copy(actDir & "\line\静止.laf", Path.Combine(dir, "点滅.laf"), True)
                    File.Copy(actDir & "\line\静止.gif", Path.Combine(dir, "点滅.gif"), True)
                    File.WriteAllText(Path.Combine(dir, "メモ.txt"), "x")
                    ' lafDrop adds the action to the list and copies its .gif in beside the other
                    ' line actions.
                    lafDrop(Path.Combine(dir, "点滅.laf"))
                    Assert.Contains("点滅", App.Form1.lineActionCombo.Items.Cast(Of String))
                    Assert.True(File.Exists(actDir & "\line\点滅.gif"))
                    Dim count = App.Form1.bmpCombo.Items.Count
                    ' A .txt dropped on the bitmap list leaves the item count as it was.
                    bmpDrop(Path.Combine(dir, "メモ.txt"))
                    Assert.Equal(count, App.Form1.bmpCombo.Items.Count)
                    Directory.Delete(dir, True)
                End Sub)
    End Sub

    <Fact>
    Public Sub ViewFormShowsTheSameLines()
        App.Run(Sub()
                    App.NewPanel(1, 0)
                    Using vf As New ViewForm()
                        vf.Show()
                        Using img As New Bitmap(New MemoryStream(App.Preview(0)))
                            Assert.Equal(vf.Controls("mesBrowser0").Height, img.Height)
                        End Using
                        vf.Close()
                    End Using
                End Sub)
    End Sub

    <Fact>
    Public Sub SavedDocumentOpensAsItWasSaved()
        App.Run(Sub()
                    OutputTests.TwoLineDocument()
                    ' A second page with a bitmap makes the saved file carry more than one page
                    ' and a bmpFile.
                    icfPanel.pageNum = 2
                    icfPanel.page(1).message(0).bmpFile = "四角"
                    ' A snapshot, compared after reloading through the panel class's = operator.
                    Dim saved = icfPanel.Clone()
                    Dim file = tmpDir & "\two.zaltevan"
                    saveData(file)
                    ' A new document comes first, so the loaded values cannot simply be what was
                    ' already in memory.
                    App.Invoke(App.Form1, "新規作成NToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                    Assert.True(loadData(file))
                    icfPanel.layout()
                    icfPanel.display()
                    Assert.Equal(New Boolean() {False, True}, icfPanel.linef.Take(2))
                    Assert.True(saved = icfPanel)
                    ' compData finds no difference right after loading.
                    Assert.True(compData())
                    ' A line switched between page and step mode is a change.
                    icfPanel.linef(0) = True
                    Assert.False(compData())
                End Sub)
    End Sub

    <Fact>
    Public Sub OpenAsksToSaveChangesBeforeTheFileDialog()
        App.Run(Sub()
                    App.NewPanel(1)
                    ' backupData sets the baseline, so the typing that follows counts as an
                    ' unsaved change.
                    backupData()
                    App.ClickLine(0)
                    App.TypeText("changed")
                    ' Each modal window that opens is cancelled and its title noted.
                    Dim titles As New List(Of String)
                    ' A Windows Forms timer ticks through the modal dialog's own message loop, so
                    ' it can close each dialog while the open handler waits on it.
                    Using t As New Timer With {.Interval = 200}
                        AddHandler t.Tick, Sub()
                                               For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList()
                                                   titles.Add(f.Text)
                                                   f.DialogResult = DialogResult.Cancel
                                               Next
                                           End Sub
                        t.Start()
                        App.Invoke(App.Form1, "開くOToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                    End Using
                    ' Only the save check appeared. Cancelling it ended the open before any file
                    ' dialog, and the typed text stays.
                    Assert.Equal(New String() {zalteVan.My.Resources.ResourceManager.GetString("check")}, titles)
                    Assert.Equal("changed", icfPanel.page(0).message(0).text)
                    ' Records the changed state as the baseline again, leaving no unsaved change
                    ' in the shared program.
                    backupData()
                End Sub)
    End Sub
End Class
