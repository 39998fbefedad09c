Imports System.Reflection

''' <summary>The jobs of the main window and its dialogs, driven as a user would.</summary>
Public Class UiTests

    ''' <summary>
    ''' Saves through the settings service and fails the test with the message that TrySave hands
    ''' back, so a test never goes on from a settings file it did not write.
    ''' </summary>
    Private Shared Sub SaveSettings(settings As AppUserSettings)
        Dim errorMessage As String = Nothing
        Assert.True(UserSettingsService.TrySave(settings, errorMessage), errorMessage)
    End Sub

    <Fact>
    Public Sub Start_RestoresTheSavedStartUrlAndWindowBounds()
        RunUi(Sub()
                  ' RunUi points XDG_DATA_HOME at SettingsHome before each body, so the default
                  ' settings path must fall under that temporary folder; otherwise this test would
                  ' overwrite the real user's settings file.
                  Assert.StartsWith(SettingsHome, UserSettingsService.GetDefaultSettingsPath())
                  SaveSettings(New AppUserSettings() With {.LastStartUrl = "http://127.0.0.1:1/start", .HasWindowBounds = True,
                                                           .WindowLeft = 40, .WindowTop = 30, .WindowWidth = 900, .WindowHeight = 700})
                  Using form As New MainForm()
                      ' The start URL is checked before Show, so it must already be restored by
                      ' the constructor; the bounds are compared only once the window is visible.
                      Assert.Equal("http://127.0.0.1:1/start", form.txtStartUrl.Text)
                      form.Show()
                      PumpUntil(Function() form.Visible)
                      Assert.Equal(New System.Drawing.Rectangle(40, 30, 900, 700), form.Bounds)
                  End Using
              End Sub)
    End Sub

    <Fact>
    Public Sub Exit_SavesTheSettingsOnClose()
        RunUi(Sub()
                  Dim form As New MainForm()
                  form.Show()
                  ' A settings file that cannot be written is reported, not shown as saved.
                  Dim blocker = UserSettingsService.GetDefaultSettingsPath() & ".tmp"
                  ' A directory now occupies the settings path plus .tmp, which this test expects
                  ' to make the save behind the dialog's OK fail.
                  IO.Directory.CreateDirectory(blocker)
                  Dim warned = False
                  ' The inner watcher is registered before OK is pressed, so its timer can tick
                  ' while whatever OK opens is up. It sets warned for the first visible form other
                  ' than the main window and then closes that form.
                  OnNextForm(Of SettingsDialog)(Sub(dialog)
                                                    OnNextForm(Of Form)(Sub(shown) warned = True, form)
                                                    dialog.btnOk.PerformClick()
                                                End Sub)
                  ' The menu click opens the settings dialog. Both watchers fire from timer ticks
                  ' during its message loop, and the outer one closes the dialog after its handler
                  ' returns.
                  ClickItem(form, "詳細設定")
                  ' The directory is removed again here so that the save made on exit can write
                  ' the file.
                  IO.Directory.Delete(blocker)
                  Assert.True(warned)
                  ' A failed save must leave some other status text, not the saved message.
                  Assert.NotEqual("詳細設定を保存しました。", form.bsiStatusMessage.Caption)

                  ' The typed URL is never saved explicitly; it can only reach the file through
                  ' the close path that the exit item starts.
                  form.txtStartUrl.Text = "http://127.0.0.1:2/typed"
                  ClickItem(form, "終了(X)")
                  PumpUntil(Function() form.IsDisposed OrElse Not form.Visible)
                  ' Load reads the file back from disk, so this proves that the close really wrote
                  ' the typed value.
                  Assert.Equal("http://127.0.0.1:2/typed", UserSettingsService.Load().LastStartUrl)
              End Sub)
    End Sub

    <Fact>
    Public Sub TabsAndSearch_NarrowTheGridRows()
        Using site = CrawlTests.BuildSampleSite()
            RunUi(Sub()
                      Using form = CheckedMainForm(site.BaseUrl & "/")
                          form.tabResultFilter.SelectedTabPage = form.tpErrorsOnly
                          ' The expected counts come from the site that CrawlTests.BuildSampleSite
                          ' builds: four error rows, one broken image at /img/missing.png and one
                          ' redirect.
                          Assert.Equal(4, form.gvResults.RowCount)
                          Assert.All(ShownRows(form), Sub(i) Assert.True(i.IsError))
                          form.tabResultFilter.SelectedTabPage = form.tpBrokenImages
                          Assert.Equal("/img/missing.png", New Uri(ShownRows(form).Single().TargetUrl).AbsolutePath)
                          form.tabResultFilter.SelectedTabPage = form.tpRedirects
                          Assert.True(ShownRows(form).Single().IsRedirect)
                          form.tabResultFilter.SelectedTabPage = form.tpAllResults
                          Assert.True(form.gvResults.RowCount > 3)

                          ' The first TextBox inside gridResults is taken as the grid's search
                          ' box. DoEvents lets the typed text reach the view's FindFilterText
                          ' before the rows are counted.
                          Descendants(Of TextBox)(form.gridResults).First().Text = "MISSING"
                          Application.DoEvents()
                          Assert.Equal("MISSING", form.gvResults.FindFilterText)
                          Assert.Equal(2, form.gvResults.RowCount)
                      End Using
                  End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub DetailDialog_ShowsTheFocusedRowAndRechecksIt()
        Using site = CrawlTests.BuildSampleSite()
            RunUi(Sub()
                      Using form = CheckedMainForm(site.BaseUrl & "/")
                          ' ShownRows lists rows by handle from 0 upward, so the list index found
                          ' here is also the grid row handle to focus.
                          Dim handle = ShownRows(form).FindIndex(Function(i) i.TargetUrl.EndsWith("/missing.html", StringComparison.Ordinal))
                          form.gvResults.FocusedRowHandle = handle
                          ' Serving the page from now on gives the recheck a different answer from
                          ' the first crawl.
                          site.Add("/missing.html", "<html><body>back</body></html>")
                          Dim shownUrl As String = Nothing
                          OnNextForm(Of LinkDetailDialog)(Sub(dialog)
                                                              shownUrl = dialog.txtTargetUrl.Text
                                                              dialog.btnRecheck.PerformClick()
                                                              PumpUntil(Function() dialog.lblFeedback.Text.StartsWith("再チェック完了", StringComparison.Ordinal))
                                                          End Sub)
                          ' The private method that opens the detail dialog for the focused row is
                          ' invoked by reflection. The OnNextForm handler reads the URL and waits
                          ' for the recheck feedback before the dialog is closed.
                          GetType(MainForm).GetMethod("ShowSelectedRowDetailDialog", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, Nothing)
                          Assert.Equal(site.BaseUrl & "/missing.html", shownUrl)
                          ' The row count is read only after the dialog has closed, once the
                          ' recheck result has reached the grid.
                          Assert.Equal(3, form.gvResults.RowCount)
                      End Using
                  End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub RecheckRow_ReplacesTheRowAndTheCounts()
        Using site = CrawlTests.BuildSampleSite()
            RunUi(Sub()
                      Using form = CheckedMainForm(site.BaseUrl & "/")
                          ' The all-results tab is chosen first, so the image row stays in view
                          ' after it turns normal and Single below can still find it.
                          form.tabResultFilter.SelectedTabPage = form.tpAllResults
                          Dim handle = ShownRows(form).FindIndex(Function(i) i.TargetUrl.EndsWith("/img/missing.png", StringComparison.Ordinal))
                          form.gvResults.FocusedRowHandle = handle
                          ' The file is now served with an image content type, so the recheck sees
                          ' a working image.
                          site.Add("/img/missing.png", "png", "image/png")
                          ClickItem(form, "選択行を再チェック")
                          PumpUntil(Function() form.bsiStatusMessage.Caption.StartsWith("再チェック完了", StringComparison.Ordinal))
                          Dim rechecked = ShownRows(form).Single(Function(i) i.TargetUrl.EndsWith("/img/missing.png", StringComparison.Ordinal))
                          Assert.Equal("正常", rechecked.StatusLabel)
                          ' Spaces are stripped so that padding in the label text does not matter.
                          Assert.Equal("画像切れ：0", form.lblSumBrokenImages.Text.Replace(" ", ""))
                      End Using
                  End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub Export_CsvOfShownOrAllRowsAndTheHtmlReport()
        Using site = CrawlTests.BuildSampleSite()
            RunUi(Sub()
                      Using form = CheckedMainForm(site.BaseUrl & "/")
                          ' Each call asks the private GetVisibleGridItems again, so the result
                          ' follows whichever tab is selected at that moment.
                          Dim visibleRows = Function() CType(GetType(MainForm).GetMethod("GetVisibleGridItems", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, Nothing), List(Of CheckResultItem))
                          Dim shown = visibleRows()
                          Dim csv = Path.GetTempFileName()
                          ReportExporter.ExportCsv(csv, shown)
                          ' This expects one header line plus one line per data row, which holds
                          ' only while no field contains a line break.
                          Assert.Equal(1 + form.gvResults.DataRowCount, File.ReadAllLines(csv).Length)
                          form.tabResultFilter.SelectedTabPage = form.tpAllResults
                          Dim all = visibleRows()
                          ' The default tab must hide some rows, or the all-rows export would
                          ' prove nothing.
                          Assert.True(all.Count > shown.Count)
                          ReportExporter.ExportCsv(csv, all)
                          Assert.Equal(1 + all.Count, File.ReadAllLines(csv).Length)

                          Dim html = Path.GetTempFileName()
                          ReportExporter.ExportHtmlReport(html, New CrawlOptions() With {.StartUrl = site.BaseUrl & "/"}, Nothing, all)
                          Dim report = File.ReadAllText(html)
                          Assert.Contains(site.BaseUrl & "/missing.html", report)
                          ' The row count of the first view must appear in parentheses somewhere
                          ' in the report.
                          Assert.Contains("(" & shown.Count & ")", report)
                      End Using
                  End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub Clear_EmptiesTheGridAndTheCounts()
        Using site = CrawlTests.BuildSampleSite()
            RunUi(Sub()
                      Using form = CheckedMainForm(site.BaseUrl & "/")
                          ClickItem(form, "結果クリア")
                          Assert.Equal(0, form.gvResults.DataRowCount)
                          Assert.Equal("検査結果をクリアしました。", form.bsiStatusMessage.Caption)
                      End Using
                  End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub Settings_OkIsRefusedWithNoTargetTicked()
        RunUi(Sub()
                  ' The dialog is shown modelessly, so the test can keep driving it after a
                  ' refused OK.
                  Using dialog As New SettingsDialog(New AppUserSettings())
                      dialog.Show()
                      For Each box In {dialog.chkInternalLinks, dialog.chkImages, dialog.chkCssJs, dialog.chkExternalLinks, dialog.chkMixedContent}
                          box.Checked = False
                      Next
                      Dim warned = False
                      ' The watcher skips the dialog itself, so only the refusal message sets
                      ' warned.
                      OnNextForm(Of Form)(Sub(shown) warned = True, dialog)
                      dialog.btnOk.PerformClick()
                      Assert.True(warned)
                      Assert.True(dialog.Visible)
                      ' A refused OK leaves the dialog open and its DialogResult unset.
                      Assert.Equal(DialogResult.None, dialog.DialogResult)

                      dialog.chkImages.Checked = True
                      ' spnMaxPages holds exactly one TextBox, and typing into it stands for the
                      ' user entering a page limit.
                      Descendants(Of TextBox)(dialog.spnMaxPages).Single().Text = "3"
                      dialog.btnOk.PerformClick()
                      Assert.Equal(DialogResult.OK, dialog.DialogResult)
                      Dim applied As New AppUserSettings()
                      ' ApplyToSettings copies the dialog into a fresh object, so every asserted
                      ' value comes from the dialog's controls alone.
                      dialog.ApplyToSettings(applied)
                      Assert.True(applied.CheckImages)
                      Assert.False(applied.CheckInternalLinksAndAnchors)
                      Assert.Equal(3, applied.MaxPages)
                  End Using
              End Sub)
    End Sub

    <Fact>
    Public Sub About_OpensFromTheHelpMenu()
        RunUi(Sub()
                  Using form As New MainForm()
                      form.Show()
                      Dim opened = False
                      ' opened becomes true only when the About window's Owner is the main window;
                      ' OnNextForm then closes it.
                      OnNextForm(Of AboutForm)(Sub(about) opened = about.Owner Is form)
                      ClickItem(form, "バージョン情報")
                      ' This assert straight after the click holds only if the About window was
                      ' shown modally, so that the timer tick ran inside its loop.
                      Assert.True(opened)
                  End Using
              End Sub)
    End Sub

End Class
