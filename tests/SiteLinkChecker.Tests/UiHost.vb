Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a test body on a UI thread of its own, with its settings file in a temporary folder, and
''' drives the program's windows through their Windows Forms controls.
''' </summary>
Public Module UiHost

    Public ReadOnly SettingsHome As String = Path.Combine(Path.GetTempPath(), "slc-tests-" & Guid.NewGuid().ToString("N"))

    ''' <summary>One UI thread for every test: Mono's WinForms posts its continuations to the first one.</summary>
    Private ReadOnly Work As New System.Collections.Concurrent.BlockingCollection(Of Action)()
    Private ReadOnly UiThread As Thread = StartUiThread()

    Private Function StartUiThread() As Thread
        Dim worker As New Thread(Sub()
                                     For Each item In Work.GetConsumingEnumerable()
                                         item()
                                     Next
                                 End Sub) With {.IsBackground = True}
        worker.SetApartmentState(ApartmentState.STA)
        worker.Start()
        Return worker
    End Function

    Public Sub RunUi(body As Action)
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", SettingsHome)
        Dim failure As Exception = Nothing
        Using done As New ManualResetEventSlim()
            Work.Add(Sub()
                         Try
                             SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
                             body()
                         Catch ex As Exception
                             failure = ex
                         Finally
                             done.Set()
                         End Try
                     End Sub)
            done.Wait()
        End Using
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    Public Sub PumpUntil(condition As Func(Of Boolean), Optional seconds As Integer = 30)
        Dim watch = Stopwatch.StartNew()
        While Not condition()
            If watch.Elapsed.TotalSeconds > seconds Then Throw New TimeoutException("The window never reached the expected state.")
            Application.DoEvents()
            Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>When a form of type T opens (a modal one too), hands it to inspect, then closes it.</summary>
    Public Sub OnNextForm(Of T As Form)(inspect As Action(Of T), Optional skip As Form = Nothing)
        Dim poll As New System.Windows.Forms.Timer() With {.Interval = 50}
        AddHandler poll.Tick, Sub()
                                  Dim found = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible AndAlso f IsNot skip)
                                  If found Is Nothing Then Return
                                  poll.Stop()
                                  poll.Dispose()
                                  inspect(found)
                                  found.Close()
                              End Sub
        poll.Start()
    End Sub

    Public Function Descendants(Of T As Control)(root As Control) As IEnumerable(Of T)
        Dim found As New List(Of T)()
        For Each child As Control In root.Controls
            If TypeOf child Is T Then found.Add(DirectCast(child, T))
            found.AddRange(Descendants(Of T)(child))
        Next
        Return found
    End Function

    ''' <summary>Clicks the menu, toolbar or popup entry with this caption, as a user would.</summary>
    Public Sub ClickItem(form As MainForm, caption As String)
        Dim all As New List(Of ToolStripItem)()
        For Each strip In Descendants(Of ToolStrip)(form)
            CollectItems(strip.Items, all)
        Next
        all.First(Function(i) i.Text.Replace("&", "") = caption AndAlso i.Enabled).PerformClick()
    End Sub

    Private Sub CollectItems(items As ToolStripItemCollection, into As List(Of ToolStripItem))
        For Each item As ToolStripItem In items
            into.Add(item)
            Dim dropDown = TryCast(item, ToolStripDropDownItem)
            If dropDown IsNot Nothing Then CollectItems(dropDown.DropDownItems, into)
        Next
    End Sub

    ''' <summary>Opens the main window, types the start URL and runs a check to its end.</summary>
    Public Function CheckedMainForm(startUrl As String) As MainForm
        Dim form As New MainForm()
        form.Show()
        Application.DoEvents()
        form.txtStartUrl.Text = startUrl
        form.btnStart.PerformClick()
        PumpUntil(Function() form.bsiStatusMessage.Caption.StartsWith("検査完了", StringComparison.Ordinal))
        Return form
    End Function

    Public Function ShownRows(form As MainForm) As List(Of CheckResultItem)
        Return Enumerable.Range(0, form.gvResults.RowCount).Select(Function(h) CType(form.gvResults.GetRow(h), CheckResultItem)).ToList()
    End Function

End Module
