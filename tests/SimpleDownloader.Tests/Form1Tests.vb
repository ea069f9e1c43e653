''' <summary>
''' Drives Form1 as the program does: its menu and toolbar handlers, with the InputBox and MsgBox
''' dialogs answered by a timer on the test's thread, against bytes served by TestServer.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own server, answer queue
    ''' and forms, and Dispose runs after it.
    ''' </summary>
    Private ReadOnly server As New TestServer
    ''' <summary>
    ''' The list file the form fills its rows from when it opens and that SaveForm writes, as the
    ''' tests below rely on.
    ''' </summary>
    Private ReadOnly settingsFile As String = AppDomain.CurrentDomain.BaseDirectory & "settings.dat"
    ' Typed into the next InputBox, in order; Nothing keeps the box's default text.
    Private ReadOnly replies As New Queue(Of String)
    ' The text of each MsgBox, and the labels of each other dialog, as they were shown.
    Private ReadOnly shown As New List(Of String)
    ''' <summary>
    ''' Every opened form is kept so Dispose can delete the files its rows point at and then dispose
    ''' it.
    ''' </summary>
    Private ReadOnly forms As New List(Of Form1)
    Private WithEvents answerer As Windows.Forms.Timer

    ''' <summary>
    ''' Deleting the list file makes each test start with an empty list unless it writes one itself.
    ''' </summary>
    Public Sub New()
        File.Delete(settingsFile)
    End Sub

    Private Function Open() As Form1
        ' The timer is made on the test thread at the first Open. A Windows Forms timer ticks only
        ' while that thread pumps messages, and a modal dialog runs its own loop, so Answer still
        ' fires while an InputBox or MsgBox is waiting.
        If answerer Is Nothing Then
            answerer = New Windows.Forms.Timer With {.Interval = 50}
            answerer.Start()
        End If
        Dim form As New Form1
        forms.Add(form)
        ' Show, unlike ShowDialog, returns at once and raises Load, so the test continues with a
        ' loaded form.
        form.Show()
        Return form
    End Function

    Private Sub Answer(sender As Object, e As EventArgs) Handles answerer.Tick
        ' ToList takes a snapshot because closing dialogs changes OpenForms during the loop.
        For Each dialog In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso TypeOf f IsNot Form1).ToList()
            ' A form whose type has a non-public instance field named msgbox_text is treated as a
            ' message box: its text is recorded and it is closed without a button press.
            Dim text = dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If text IsNot Nothing Then
                shown.Add(text.GetValue(dialog))
                dialog.Close()
                Continue For
            End If
            ' For other dialogs the label texts are recorded, which is how the About test finds
            ' the title and version.
            shown.AddRange(dialog.Controls.OfType(Of Label).Select(Function(l) l.Text))
            Dim box = dialog.Controls.OfType(Of TextBox).FirstOrDefault()
            ' A reply is used only when the dialog has a text box. Nothing leaves the default, so
            ' Add(form, url, Nothing) types the URL and accepts the suggested name, giving
            ' C:\Downloads\file.bin.
            If box IsNot Nothing AndAlso replies.Count > 0 Then
                Dim reply = replies.Dequeue()
                If reply IsNot Nothing Then box.Text = reply
            End If
            dialog.AcceptButton.PerformClick()
        Next
    End Sub

    Private Sub Add(form As Form1, ParamArray answers As String())
        ' The queue outlives the call, so answers not used by this click's dialogs feed the next
        ' dialog with a text box.
        Array.ForEach(answers, AddressOf replies.Enqueue)
        form.ToolStripButton1.PerformClick()
    End Sub

    Private Shared Function Rows(form As Form1) As String()
        ' Each row becomes one string of its columns joined by "|". For example,
        ' "url|300|0|C:\Downloads\file.bin|" is 300 KB in all (the server's 300 * 1024 bytes), 0
        ' downloaded and no percentage yet.
        Return form.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))).ToArray()
    End Function

    Private Shared Function Bars(form As Form1) As ProgressBar()
        Return form.ListView1.Controls.OfType(Of ProgressBar).ToArray()
    End Function

    ''' <summary>
    ''' The old selection is cleared first so only the given row ends up selected.
    ''' </summary>
    Private Shared Sub SelectRow(form As Form1, index As Integer)
        form.ListView1.SelectedItems.Clear()
        form.ListView1.Items(index).Selected = True
    End Sub

    Private Shared Sub WaitFor(condition As Func(Of Boolean))
        ' The 30-second limit makes the test fail instead of hanging. DoEvents lets the form's
        ' handlers and the answer timer run on this thread while it waits.
        Dim limit = DateTime.Now.AddSeconds(30)
        Do Until condition()
            Assert.True(DateTime.Now < limit, "timed out")
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
    End Sub

    Private Shared Function Closed(path As String) As Boolean
        Try
            ' Opening with FileShare.None succeeds only when nothing else holds the file; any
            ' failure counts as still open.
            File.Open(path, FileMode.Open, FileAccess.Read, FileShare.None).Close()
            Return True
        Catch
            Return False
        End Try
    End Function

    <Fact>
    Public Sub StartLoadsTheSavedListWithABarOnEachRow()
        ' The list format is an Int32 row count, then for each row an Int32 field count (5) and
        ' five length-prefixed strings.
        Using writer As New BinaryWriter(File.Create(settingsFile))
            writer.Write(2)
            For Each row In {"http://a/x.bin", "http://b/y.bin"}
                writer.Write(5)
                Array.ForEach({row, "4", "2", "C:\Downloads\x", "50 %"}, AddressOf writer.Write)
            Next
        End Using
        Dim form = Open()
        Assert.Equal("Simple Downloader", form.Text)
        Assert.Equal({"http://a/x.bin|4|2|C:\Downloads\x|50 %", "http://b/y.bin|4|2|C:\Downloads\x|50 %"}, Rows(form))
        Assert.Equal(2, Bars(form).Length)
        Assert.True(Directory.Exists("C:\Downloads\"))
    End Sub

    <Fact>
    Public Sub AddAsksForUrlAndNameAndAddsARowForAnAnsweringServer()
        Dim form = Open()
        ' Two answers: the URL, then Nothing to keep the default file name.
        Add(form, server.Url("file.bin"), Nothing)
        Assert.Equal({server.Url("file.bin") & "|300|0|C:\Downloads\file.bin|"}, Rows(form))
        Assert.Single(Bars(form))

        ' An empty URL, an ftp URL and the server root each leave the list unchanged, and none
        ' shows an error message.
        Add(form, "")
        Add(form, "ftp://127.0.0.1/file.bin")
        Add(form, server.Url(""), Nothing)
        Assert.Equal(1, form.ListView1.Items.Count)
        Assert.Empty(shown.Where(Function(s) s.StartsWith("Error")))

        ' The server answers 404 for paths not ending in .bin, so this shows the error and adds no
        ' row.
        Add(form, server.Url("missing.txt"), Nothing)
        Assert.Equal(1, form.ListView1.Items.Count)
        Assert.Contains("Error occured while downloading", shown)
    End Sub

    <Fact>
    Public Sub StartDownloadsTheSelectedRowWhole()
        Dim form = Open()
        Add(form, server.Url("file.bin"), "first.bin")
        Add(form, server.Url("file.bin"), "second.bin")
        SelectRow(form, 1)
        Dim threads As New List(Of Integer)
        ' Records the thread of every text change on the button, to show that all of them happen
        ' on the test thread.
        AddHandler form.ToolStripButton3.TextChanged, Sub() threads.Add(Thread.CurrentThread.ManagedThreadId)
        form.ToolStripButton3.PerformClick()
        WaitFor(Function() form.ToolStripButton3.Text = "Start")
        Assert.Equal({Thread.CurrentThread.ManagedThreadId}, threads.Distinct())
        Assert.Equal(server.Data, File.ReadAllBytes("C:\Downloads\second.bin"))
        ' Only the selected row advanced: 300 of 300 KB and 100 %.
        Assert.Equal({server.Url("file.bin") & "|300|0|C:\Downloads\first.bin|", server.Url("file.bin") & "|300|300|C:\Downloads\second.bin|100 %"}, Rows(form))
        ' Sorted because the test does not tie each bar to a row.
        Assert.Equal({0, 100}, Bars(form).Select(Function(b) b.Value).OrderBy(Function(v) v))

        ' With no length sent the total is 0 KB, and the download still runs to the end.
        Add(form, server.Url("chunked.bin"), Nothing)
        SelectRow(form, 2)
        form.ToolStripButton3.PerformClick()
        WaitFor(Function() form.ToolStripButton3.Text = "Start")
        Assert.Equal(server.Data, File.ReadAllBytes("C:\Downloads\chunked.bin"))

        form.ListView1.SelectedItems.Clear()
        form.ToolStripButton3.PerformClick()
        Assert.Contains("Please select an item to Start or Stop", shown)
    End Sub

    <Fact>
    Public Sub StopKeepsThePartialFileAndStartResumesItWithARange()
        Dim form = Open()
        Add(form, server.Url("stall.bin"), Nothing)
        SelectRow(form, 0)
        form.ToolStripButton3.PerformClick()
        ' stall.bin sends a third of 300 KB, so the downloaded column stops at "100" while the
        ' server waits.
        WaitFor(Function() form.ListView1.Items(0).SubItems(2).Text = "100")
        Assert.Equal("Stop", form.ToolStripButton3.Text)
        form.ToolStripButton3.PerformClick()
        Assert.Equal("Start", form.ToolStripButton3.Text)
        WaitFor(Function() Closed("C:\Downloads\stall.bin"))
        ' The partial file keeps exactly those 102400 bytes after Stop.
        Assert.Equal(server.Data.Length \ 3, New FileInfo("C:\Downloads\stall.bin").Length)

        form.ToolStripButton3.PerformClick()
        WaitFor(Function() form.ListView1.Items(0).SubItems(4).Text = "100 %" AndAlso Closed("C:\Downloads\stall.bin"))
        ' Resuming asks only for the rest, "bytes=102400-", and the joined file equals the
        ' server's data.
        Assert.Equal({"bytes=" & server.Data.Length \ 3 & "-"}, server.Ranges)
        Assert.Equal(server.Data, File.ReadAllBytes("C:\Downloads\stall.bin"))

        ' A server that ignores the range sends the whole file again.
        Add(form, server.Url("whole.bin"), Nothing)
        ' 1000 bytes are already on disk. whole.bin ignores the range, and the final file must
        ' still equal Data, not those bytes plus a second full copy.
        File.WriteAllBytes("C:\Downloads\whole.bin", server.Data.Take(1000).ToArray())
        SelectRow(form, 1)
        form.ToolStripButton3.PerformClick()
        WaitFor(Function() form.ListView1.Items(1).SubItems(4).Text <> "" AndAlso Closed("C:\Downloads\whole.bin"))
        Assert.Equal(server.Data, File.ReadAllBytes("C:\Downloads\whole.bin"))
    End Sub

    <Fact>
    Public Sub ButtonShowsStopOnlyForARunningRow()
        Dim form = Open()
        Add(form, server.Url("stall.bin"), Nothing)
        Add(form, server.Url("file.bin"), Nothing)
        SelectRow(form, 0)
        form.ToolStripButton3.PerformClick()
        WaitFor(Function() form.ListView1.Items(0).SubItems(2).Text = "100")
        SelectRow(form, 1)
        Assert.Equal("Start", form.ToolStripButton3.Text)
        SelectRow(form, 0)
        Assert.Equal("Stop", form.ToolStripButton3.Text)

        ' A row saved to the file that the running download holds fails alone.
        Add(form, server.Url("file.bin"), "stall.bin")
        ' Row 2 reports 0 downloaded while row 0 keeps running, so its button still reads Stop.
        SelectRow(form, 2)
        form.ToolStripButton3.PerformClick()
        WaitFor(Function() form.ToolStripButton3.Text = "Start")
        Assert.Equal("0", form.ListView1.Items(2).SubItems(2).Text)
        SelectRow(form, 0)
        Assert.Equal("Stop", form.ToolStripButton3.Text)
        ' Stopping releases the file so Dispose can delete it.
        form.ToolStripButton3.PerformClick()
        WaitFor(Function() Closed("C:\Downloads\stall.bin"))
    End Sub

    <Fact>
    Public Sub RemoveDropsTheSelectedRowAndRebuildsTheBars()
        Dim form = Open()
        Add(form, server.Url("file.bin"), "a.bin")
        Add(form, server.Url("file.bin"), "b.bin")
        ' With nothing selected, Remove changes neither the rows nor the bars.
        form.ToolStripButton2.PerformClick()
        Assert.Equal(2, form.ListView1.Items.Count)
        Assert.Equal(2, Bars(form).Length)
        SelectRow(form, 0)
        form.ToolStripButton2.PerformClick()
        Assert.Equal({server.Url("file.bin") & "|300|0|C:\Downloads\b.bin|"}, Rows(form))
        Assert.Single(Bars(form))
    End Sub

    <Fact>
    Public Sub SavedListComesBackAtTheNextStart()
        Dim form = Open()
        Add(form, server.Url("file.bin"), Nothing)
        Add(form, server.Url("file.bin"), "other.bin")
        ' The new form must show the same rows, and one bar for each of them.
        form.SaveForm()
        Dim again = Open()
        Assert.Equal(Rows(form), Rows(again))
        Assert.Equal(2, Bars(again).Length)

        ' A list that can't be written is reported.
        File.Delete(settingsFile)
        ' A directory at the list's path makes writing the file fail.
        Directory.CreateDirectory(settingsFile)
        form.SaveForm()
        Directory.Delete(settingsFile)
        Assert.Contains(shown, Function(s) s.StartsWith("The download list could not be saved"))
    End Sub

    <Fact>
    Public Sub UserCloseHidesTheWindow()
        Dim form = Open()
        ' Closing only hides the window; the form stays undisposed.
        form.Close()
        Assert.False(form.Visible)
        Assert.False(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub AboutShowsTitleAndVersionAndClosesByOk()
        Dim form = Open()
        form.AboutToolStripMenuItem.PerformClick()
        Assert.Contains("SimpleDownloader", shown)
        Assert.Contains(shown, Function(s) s.StartsWith("Version 1."))
        ' After recording its labels, the timer closed the About box with its accept button,
        ' leaving no dialog visible.
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) f.Visible AndAlso TypeOf f IsNot Form1)
    End Sub

    <Fact>
    Public Sub ListFollowsTheWindowSize()
        Dim form = Open()
        form.Size = New Drawing.Size(900, 500)
        ' The list keeps an 18-pixel margin in each dimension of the window.
        Assert.Equal(900 - 18, form.ListView1.Width)
        Assert.Equal(500 - 18, form.ListView1.Height)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The timer stops first so no tick touches forms being disposed. Disposing the server
        ' releases any stalled response.
        answerer?.Stop()
        For Each form In forms
            For Each row As ListViewItem In form.ListView1.Items
                File.Delete(row.SubItems(3).Text)
            Next
            form.Dispose()
        Next
        server.Dispose()
        File.Delete(settingsFile)
    End Sub
End Class
