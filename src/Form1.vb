' Manages a list of HTTP downloads in a Windows form, one list row per file, with a progress bar
' laid over each row. Adding asks for a URL and a file name, reads the file's length from the
' server and appends a row; Start runs DownloadFile on its own thread, which resumes a partial
' file with a byte range and reports progress back through Invoke. Progress bars and running
' threads live in two hashtables keyed by row position, and the running-thread table sets the
' Start/Stop button text. The list is written to settings.dat beside the executable when the
' program exits and read back on load, after which the bars are rebuilt; closing the window by
' hand only hides it to the tray icon.
Imports System.Net
Imports System.Threading
Imports System.IO

Public Class Form1
    ''' <summary>
    ''' Turns on double buffering in the constructor, which cuts flicker when a list is redrawn
    ''' often.
    ''' </summary>
    Public Class ListViewX
        Inherits System.Windows.Forms.ListView
        Public Sub New()
            MyBase.New()
            DoubleBuffered = True
        End Sub
    End Class
    ''' <summary>
    ''' DownloadAdd appends the file name straight to this, so it must end with a backslash;
    ''' Form1_Load creates the folder if missing.
    ''' </summary>
    Dim fpath As String = "C:\Downloads\" 'save location
    Dim dthread As Thread 'Variable for download thread.
    ''' <summary>
    ''' StartStop sets these two just before starting a thread, and DownloadFile copies them as its
    ''' first step.
    ''' </summary>
    Public sdURL As String = "" 'url of file
    Public sdFilename As String = "" 'name of file savd
    ''' <summary>
    ''' Keys run 0 to n-1 because each bar is added under the current Count, so a key equals its
    ''' row's Index.
    ''' </summary>
    Dim cbar As New Hashtable 'hashtable for our progress bar controls
    Dim ccount As Integer = 0 'count of progress bar controls
    ''' <summary>
    ''' A key here means that row's download is treated as running.
    ''' </summary>
    Dim rthread As New Hashtable 'hasthable for download threads

    Private Sub Form1_Activated(sender As Object, e As EventArgs) Handles Me.Activated
    End Sub

    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' A user close only hides the form and cancels; any other close reason saves the list.
        If e.CloseReason = CloseReason.UserClosing Then
            Me.Hide()
            e.Cancel = True
        Else
            SaveForm()
        End If
    End Sub
    ''' <summary>
    ''' Layout: an Int32 row count, then for each row an Int32 subitem count followed by each
    ''' subitem's text as a length-prefixed string. One row with 5 subitems writes 1, 5, then five
    ''' strings.
    ''' </summary>
    Sub SaveForm()
        Try
            Dim sfile As New FileStream(AppDomain.CurrentDomain.BaseDirectory + "settings.dat", FileMode.Create, FileAccess.Write)
            Dim sf As New BinaryWriter(sfile)
            sf.Write(ListView1.Items.Count)
            For Each lst As ListViewItem In ListView1.Items
                sf.Write(lst.SubItems.Count)
                For Each sitem As ListViewItem.ListViewSubItem In lst.SubItems
                    sf.Write(sitem.Text)
                Next
            Next
            sf.Close()
            ' Hides the tray icon, since saving happens on the way out.
            NotifyIcon1.Visible = False
        Catch ex As Exception
            MsgBox("The download list could not be saved: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the SaveForm layout in the same order: the first string becomes the item text and
    ''' strings 2 to scount become subitems. A missing or truncated file lands in Catch, and rows
    ''' read before the failure stay.
    ''' </summary>
    Sub LoadForm()
        Dim sfile As FileStream
        Try
            sfile = New FileStream(AppDomain.CurrentDomain.BaseDirectory + "settings.dat", FileMode.Open, FileAccess.Read)
            Dim lf As New BinaryReader(sfile)
            Dim lcount As Integer = lf.ReadInt32()
            For c As Integer = 1 To lcount
                Dim scount As Integer = lf.ReadInt32()
                Dim litem As New ListViewItem(lf.ReadString())
                For s As Integer = 2 To scount
                    litem.SubItems.Add(lf.ReadString())
                Next
                ListView1.Items.Add(litem)
            Next
            sfile.Close()
        Catch ex As Exception
            ' sfile is Nothing when the open itself failed.
            If sfile IsNot Nothing Then sfile.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The bar takes the row's top and height with a fixed width of 50, and any column above 0 puts
    ''' it at X = 248. Its position is set once, here.
    ''' </summary>
    Function ListView_AddProgressBar(ByRef pListView As ListView, ByVal ListViewItemIndex As Integer, ByVal ColumnIndex As Integer) As ProgressBar
        Dim ProgressBar As ProgressBar = New ProgressBar
        Dim rBounds As Rectangle = pListView.Items(ListViewItemIndex).Bounds
        rBounds.Width = 50
        If ColumnIndex > 0 Then rBounds.X = 248
        ProgressBar.Parent = pListView
        ProgressBar.SetBounds(rBounds.X, rBounds.Y, rBounds.Width, rBounds.Height)
        ProgressBar.Visible = True
        Return ProgressBar
    End Function




    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Download threads update the list, bars and button through Invoke, on this thread.
        CheckForIllegalCrossThreadCalls = False
        ToolStripProgressBar1.Visible = False
        ' With scrolling off, bars placed at fixed row positions stay over their rows.
        ListView1.Scrollable = False
        If Directory.Exists(fpath) = False Then
            MkDir(fpath)
        End If
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        ' LoadForm must run first so refreshbars finds the rows to add one bar each.
        LoadForm()
        refreshbars()
    End Sub
    ''' <summary>
    ''' Runs on a worker thread with the row as its argument. URL and path are copied at once
    ''' because a later Start rewrites the shared fields.
    ''' </summary>
    Sub DownloadFile(ByVal sdList As ListViewItem)
        'check if the url is valid
        Dim dindex As Integer = sdList.Index
        Dim dURL As String = sdURL
        Dim dfile As String = sdFilename
        Dim dpbar As ProgressBar
        ' dpbar stays Nothing when no bar exists under this row's index.
        If cbar.Contains(dindex) Then
            dpbar = cbar(dindex)
        End If
        If dURL = "" Or dfile = "" Then
            Exit Sub
        End If
        Dim dfsize As Long = 0
        Dim stream_write As FileStream
        Dim stream_read As Stream
        Try
            'Check if the file to be saved exists
            If IO.File.Exists(dfile) Then
                stream_write = New FileStream(dfile, FileMode.Append, FileAccess.Write, FileShare.None)
                Dim info As New FileInfo(dfile)
                dfsize = info.Length
            Else
                stream_write = New FileStream(dfile, FileMode.Create, FileAccess.Write, FileShare.None)
            End If
            ' A VB array bound is the upper index, so this holds 131073 bytes; reads ask for
            ' 131072.
            Dim buffer(131072) As Byte
            Dim rval As Integer
            'read file details
            Dim sr As HttpWebRequest = WebRequest.Create(dURL)
            If dfsize <> 0 Then
                sr.AddRange(dfsize)
            End If
            Dim ssr As HttpWebResponse = sr.GetResponse
            ' A server that ignores the range sends the whole file, which replaces the partial one.
            If dfsize <> 0 And ssr.StatusCode <> HttpStatusCode.PartialContent Then
                stream_write.Close()
                stream_write = New FileStream(dfile, FileMode.Create, FileAccess.Write, FileShare.None)
            End If
            Dim dfileK, percent As Object
            stream_read = ssr.GetResponseStream
            Invoke(Sub() dpbar.Maximum = 100)
            Do
                ' Read returns 0 at end of stream, which ends the loop; that last pass writes zero
                ' bytes.
                rval = stream_read.Read(buffer, 0, 131072)
                stream_write.Write(buffer, 0, rval)
                Dim info As New FileInfo(dfile)
                ' KB come from the file on disk, so a resumed part counts: 1572864 bytes gives
                ' 1536.
                dfileK = Math.Round(info.Length / 1024)
                Invoke(Sub()
                           ' The UI is touched only when the KB figure changes, which limits the
                           ' work sent through Invoke.
                           If sdList.SubItems(2).Text <> dfileK.ToString Then
                               sdList.SubItems(2).Text = dfileK
                               ' Percent is 100 divided by total KB, times downloaded KB, to one
                               ' decimal: 100 / 2048 * 512 = 25. A total of 0 KB (the server sent
                               ' no length) gives no percent.
                               If Val(sdList.SubItems(1).Text) <> 0 Then
                                   percent = Math.Round(100 / Val(sdList.SubItems(1).Text) * Val(sdList.SubItems(2).Text), 1)
                                   sdList.SubItems(4).Text = percent & " %"
                                   dpbar.Value = Int(percent)
                               End If
                           End If
                       End Sub)
            Loop While Not rval = 0
            ' The bar is set full at the end whatever the last percent was.
            Invoke(Sub() dpbar.Value = dpbar.Maximum)
            stream_read.Close()
            stream_write.Close()
            Invoke(Sub()
                       ToolStripButton3.Text = "Start"

                       ' Recomputed after the streams close, so the size counts every flushed
                       ' byte.
                       sdList.SubItems(2).Text = Math.Round(New FileInfo(dfile).Length / 1024)
                       If Val(sdList.SubItems(1).Text) <> 0 Then
                           sdList.SubItems(4).Text = Math.Round(100 / Val(sdList.SubItems(1).Text) * Val(sdList.SubItems(2).Text), 1) & " %"
                       End If
                       If rthread.Contains(dindex) Then
                           rthread.Remove(dindex)
                       End If
                   End Sub)
            ' Shutdown happens only when the option is checked and no other row is registered as
            ' running; SaveForm goes through Invoke because it reads the list.
            If ShutdownAfterDownloadToolStripMenuItem.Checked And rthread.Count = 0 Then
                Invoke(Sub() SaveForm())
                Shell("shutdown /s /t 0", AppWinStyle.Hide)
                End
            End If
        Catch
            ' Any failure, including the abort sent by Stop, closes whichever stream was opened
            ' and resets the button and the row's entry.
            If stream_write IsNot Nothing Then stream_write.Close()
            If stream_read IsNot Nothing Then stream_read.Close()
            Invoke(Sub()
                       ToolStripButton3.Text = "Start"
                       If rthread.Contains(dindex) Then
                           rthread.Remove(dindex)
                       End If
                   End Sub)
        End Try
    End Sub


    Private Sub Button1_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        AboutBox1.ShowDialog()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        SaveForm()
        End
    End Sub

    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Keeps the list 18 pixels smaller than the form each way.
        ListView1.Width = Me.Width - 18
        ListView1.Height = Me.Height - 18
    End Sub
    Sub DownloadAdd()
        Dim fname, fparts As Object
        Dim sr As HttpWebRequest
        Dim ssr As HttpWebResponse
        Dim fsize As Object
        Dim dURL As String
        dURL = InputBox("Enter the URL of the file to be downloaded", "Add Download", "")
        'check if the url is valid
        If dURL = "" Or dURL.StartsWith("http://") = False Then
            Exit Sub
        End If
        'retrieve the file name from url
        fparts = Split(dURL, "/")
        ' The default name is the text after the last slash: a URL ending in /files/b.zip offers
        ' b.zip.
        fname = fparts(UBound(fparts))
        fname = InputBox("Download file as", "Enter name of saved file", fname)
        If fname = "" Then
            Exit Sub
        End If

        Try  'try to get details of the online file
            sr = HttpWebRequest.Create(dURL)
            ssr = sr.GetResponse
            If ssr.StatusCode = HttpStatusCode.OK Then
                ' ContentLength is -1 when the server sends no length; Math.Round(-1 / 1024) gives
                ' 0, and a size of 0 makes DownloadFile skip the percent.
                fsize = ssr.ContentLength
                ' Subitem order is 0 URL, 1 size in KB, 2 downloaded KB, 3 save path, 4 percent;
                ' DownloadFile, StartStop and the save file rely on these positions.
                Dim fitem As New ListViewItem(dURL)
                fitem.SubItems.Add(Math.Round(fsize / 1024))
                fitem.SubItems.Add(0)
                fitem.SubItems.Add(fpath & fname)
                fitem.SubItems.Add("")
                ListView1.Items.Add(fitem)
                Dim tmpbar As ProgressBar = ListView_AddProgressBar(ListView1, ListView1.Items.Count - 1, 4)
                ' cbar.Count equals the new row's index while keys stay 0 to n-1.
                cbar.Add(cbar.Count, tmpbar)

            Else
                MsgBox("Server returned " + ssr.StatusCode.ToString)

            End If
            ssr.Close()
        Catch ex As Exception
            MsgBox("Error occured while downloading")
            Exit Sub
        End Try

    End Sub
    Sub refreshbars()
        ' Adds one bar per row, with keys continuing from cbar.Count, so callers clear cbar first
        ' when bars already exist.
        Dim skloop As Integer = 0
        Dim tmpbar As ProgressBar

        For Each itm As ListViewItem In ListView1.Items

            tmpbar = ListView_AddProgressBar(ListView1, skloop, 4)
            cbar.Add(cbar.Count, tmpbar)
            skloop = skloop + 1
        Next
    End Sub
    Sub DownloadRemove()
        Try
            ' With nothing selected this throws before any bar is touched.
            ListView1.SelectedItems(0).Remove()
            ' Removing a row shifts later rows up, so every bar is disposed and the set rebuilt
            ' from row 0 to keep keys equal to row positions.
            For Each key In cbar.Keys
                Dim tmp As ProgressBar = cbar(key)
                tmp.Dispose()
            Next
            cbar.Clear()
            refreshbars()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The button text chooses the action. Start records the new thread under the row's index,
    ''' replacing any earlier entry; Stop aborts a live registered thread, and DownloadFile's Catch
    ''' then closes its streams. With nothing selected, SelectedItems(0) throws and the message is
    ''' shown.
    ''' </summary>
    Sub StartStop()
        Try
            If ListView1.SelectedItems(0).Selected = True Then
                If ToolStripButton3.Text = "Start" Then
                    ToolStripButton3.Text = "Stop"
                    sdURL = ListView1.SelectedItems(0).Text
                    sdFilename = ListView1.SelectedItems(0).SubItems(3).Text
                    Dim sdList As ListViewItem = ListView1.SelectedItems(0)
                    dthread = New Thread(AddressOf DownloadFile)
                    dthread.Start(sdList)
                    If rthread.Contains(sdList.Index) = False Then
                        rthread.Add(sdList.Index, dthread)
                    Else
                        rthread(sdList.Index) = dthread
                    End If
                Else
                    Dim sdList As ListViewItem = ListView1.SelectedItems(0)
                    If rthread.Contains(sdList.Index) Then
                        dthread = rthread(sdList.Index)
                        If dthread.IsAlive Then
                            dthread.Abort()
                            ToolStripButton3.Text = "Start"
                            rthread.Remove(sdList.Index)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("Please select an item to Start or Stop")
        End Try
    End Sub
    Private Sub AddDownloadToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddDownloadToolStripMenuItem.Click
        DownloadAdd()
    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        DownloadAdd()
    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        DownloadRemove()
    End Sub

    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        ' On Error Resume Next
        StartStop()

    End Sub

    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView1.SelectedIndexChanged
        Try
            ' Syncs the button with whether the selected row has a registered thread; an empty
            ' selection throws and is ignored.
            If ListView1.SelectedItems(0).Selected = True Then
                If rthread.Contains(ListView1.SelectedItems(0).Index) Then
                    ToolStripButton3.Text = "Stop"
                Else
                    ToolStripButton3.Text = "Start"
                End If
            End If
        Catch
        End Try

    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        ' Brings back the window that a user close hid.
        Me.Show()
    End Sub

    Private Sub MenuStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles MenuStrip1.ItemClicked

    End Sub
End Class
