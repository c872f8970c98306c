' The tests change the process's working directory, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test drives FormMain on the test's thread in a new temporary working directory, and answers
''' the dialogs that open meanwhile.
''' </summary>
Public Class FormMainTests
   Implements IDisposable

   ''' <summary>
   ''' Each test instance gets its own random directory under the system temp folder, so no files
   ''' from an earlier test are seen. The source and destination folders sit inside it, and only the
   ''' tests that need them create them.
   ''' </summary>
   Private ReadOnly workingDirectory As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
   Private ReadOnly source As String = IO.Path.Combine(workingDirectory, "source")
   Private ReadOnly destination As String = IO.Path.Combine(workingDirectory, "destination")
   Private ReadOnly form As FormMain
   ''' <summary>
   ''' A Windows Forms timer ticks through the message loop of this thread. A modal dialog runs its
   ''' own loop, so answerDialogs still runs while ShowDialog blocks the test thread.
   ''' </summary>
   Private ReadOnly timer As New Timer With {.Interval = 20}
   ' Gives the answer to each dialog that opens; the tests set it.
   Private answer As Func(Of Form, DialogResult) = Function(dialog) DialogResult.OK
   ''' <summary>
   ''' Remembers the dialogs already handled: a dialog stays open until its posted result runs, and
   ''' without this set the next tick would record and answer it again.
   ''' </summary>
   Private ReadOnly answered As New HashSet(Of Form)
   ' The captions of the answered dialogs, and the rows of the last confirmation dialog.
   Private ReadOnly captions As New List(Of String)
   ''' <summary>
   ''' Cleared only when a confirmation dialog opens, so after a sync that shows none, the rows of
   ''' the earlier dialog stay here.
   ''' </summary>
   Private ReadOnly actionRows As New List(Of String)

   ''' <summary>
   ''' The working directory is made current before the form exists, because the form and the tests
   ''' read and write the settings and sync data files by relative name.
   ''' </summary>
   Public Sub New()
      IO.Directory.CreateDirectory(workingDirectory)
      Environment.CurrentDirectory = workingDirectory
      ' The workers' completions come back to this thread through the form's context.
      Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
      form = New FormMain
      ' Started before any test step, so even a dialog opened by the first action gets answered.
      AddHandler timer.Tick, AddressOf answerDialogs
      timer.Start()
   End Sub

   ''' <summary>
   ''' Closing the form writes the settings file into the working directory, which is then deleted.
   ''' The current directory is moved first so it never points at a removed folder.
   ''' </summary>
   Public Sub Dispose() Implements IDisposable.Dispose
      timer.Dispose()
      form.Close()
      form.Dispose()
      Environment.CurrentDirectory = IO.Path.GetTempPath()
      IO.Directory.Delete(workingDirectory, True)
   End Sub

   Private Sub answerDialogs(sender As Object, e As EventArgs)
      ' OpenForms is copied into an array first: answering can close forms, and that would change
      ' the collection while it is being walked.
      Dim forms(Application.OpenForms.Count - 1) As Form
      CType(Application.OpenForms, ICollection).CopyTo(forms, 0)
      For Each dialog As Form In forms
         ' HashSet.Add returns False for a form it already holds, so each dialog is recorded and
         ' answered once; the main form is never answered.
         If dialog IsNot form AndAlso answered.Add(dialog) Then
            captions.Add(dialog.Text)
            Dim confirmation As FormConfirmationDialog = TryCast(dialog, FormConfirmationDialog)
            If confirmation IsNot Nothing Then
               actionRows.Clear()
               For Each row As DataGridViewRow In confirmation.DataGridViewSyncActions.Rows
                  ' Joins the first three cells with spaces. A row with "Copy file", the source
                  ' file and the destination file becomes "Copy file <source> <destination>",
                  ' which is the text that the StartsWith checks in the tests match.
                  actionRows.Add(row.Cells(0).Value & " " & row.Cells(1).Value & " " & row.Cells(2).Value)
               Next
            End If
            ' The answer is chosen on this thread; only the setting of DialogResult is sent to the
            ' dialog's own thread.
            Dim result As DialogResult = answer(dialog)
            ' A message box of a worker runs on the worker's thread.
            dialog.BeginInvoke(New Action(Sub() dialog.DialogResult = result))
         End If
      Next
   End Sub

   ''' <summary>Writes "CALTADEX File Sync.ini" from the lines given, then shows the form, which loads it.</summary>
   Private Sub open(ParamArray lines() As String)
      ' Written by relative name, so it lands in the working directory. The first line is the item
      ' count, then three lines per item: source, destination and checked state.
      IO.File.WriteAllLines("CALTADEX File Sync.ini", lines)
      form.Show()
   End Sub

   ''' <summary>
   ''' Application.DoEvents lets this thread handle the worker completions posted through the
   ''' synchronization context, and the timer ticks. Without it the condition could never change. It
   ''' fails after 30 seconds, and the message includes the current status text.
   ''' </summary>
   Private Sub waitUntil(condition As Func(Of Boolean))
      Dim deadline As Date = Date.Now.AddSeconds(30)
      Do Until condition()
         Assert.True(Date.Now < deadline, "timed out at: " & form.ToolStripStatusLabel1.Text)
         Application.DoEvents()
         Threading.Thread.Sleep(5)
      Loop
   End Sub

   ''' <summary>Presses Sync now and waits until every worker is done and the status says "Ready.".</summary>
   Private Sub syncNow()
      form.ButtonSyncNow.PerformClick()
      ' EndsWith accepts both the finished and the aborted status. The workers are checked too, so
      ' the next step never starts while a worker of this sync is still running.
      waitUntil(Function() form.ToolStripStatusLabel1.Text.EndsWith("Ready.") AndAlso Not (form.BackgroundWorker1.IsBusy OrElse form.BackgroundWorker2.IsBusy OrElse form.BackgroundWorker3.IsBusy))
   End Sub

   ''' <summary>Each file with its date and each directory under root, by relative path.</summary>
   Private Shared Function tree(root As String) As List(Of String)
      Dim entries As New List(Of String)
      For Each path As String In IO.Directory.GetFileSystemEntries(root, "*", IO.SearchOption.AllDirectories)
         ' Substring keeps the leading separator, so destination/a/changed.txt gives
         ' "/a/changed.txt" plus its UTC ticks. Trees from different roots then compare by names
         ' and write times, not by contents.
         entries.Add(path.Substring(root.Length) & " " & If(IO.File.Exists(path), IO.File.GetLastWriteTimeUtc(path).Ticks, "directory"))
      Next
      ' Sorting makes the comparison independent of the order in which the entries are listed.
      entries.Sort()
      Return entries
   End Function

   Private Shared Sub writeFile(path As String, text As String, lastWriteTimeUtc As Date)
      IO.File.WriteAllText(path, text)
      ' The time is set after writing, because the write itself sets it to the current time. Fixed
      ' times keep the two trees comparable and make a later change visible.
      IO.File.SetLastWriteTimeUtc(path, lastWriteTimeUtc)
   End Sub

   ''' <summary>Syncs an empty source, then adds a file to it; returns the previous sync data.</summary>
   Private Function syncEmptyFoldersThenAddAFile() As String
      IO.Directory.CreateDirectory(source)
      IO.Directory.CreateDirectory(destination)
      ' The first sync runs over empty folders, so the previous sync data exists before new.txt is
      ' added. The next sync then has exactly one copy to make.
      open("1", source, destination, "True")
      syncNow()
      Dim previousSyncData As String = IO.File.ReadAllText("CALTADEX File Sync; previous sync data.ini")
      writeFile(IO.Path.Combine(source, "new.txt"), "new", New Date(2020, 1, 1))
      Return previousSyncData
   End Function

   Private Function item(index As Integer) As RootSyncItem
      Return form.CheckedListBoxRootSyncSources.Items(index)
   End Function

   <Fact>
   Public Sub StartLoadsTheItemsSortedWithTheirCheckedStates()
      ' The items are written with "/b" before "/a", yet "/a" is read back at index 0: loading
      ' sorts them, and each check state stays with its item.
      open("2", "/b", "/b destination", "True", "/a", "/a destination", "False")
      Assert.Equal("CALTADEX File Sync 1.0.4", form.Text)
      Assert.Equal(2, form.CheckedListBoxRootSyncSources.Items.Count)
      Assert.Equal(New RootSyncItem("/a", "/a destination"), item(0))
      Assert.Equal(New RootSyncItem("/b", "/b destination"), item(1))
      Assert.False(form.CheckedListBoxRootSyncSources.GetItemChecked(0))
      Assert.True(form.CheckedListBoxRootSyncSources.GetItemChecked(1))
      Assert.True(form.ButtonSyncNow.Enabled)
   End Sub

   <Fact>
   Public Sub AddAsksForSourceAndDestinationAndSelectsTheCheckedItem()
      open("1", "/z", "/z destination", "False")
      form.FolderBrowserDialogSource.SelectedPath = source
      form.FolderBrowserDialogDestination.SelectedPath = destination
      form.ButtonAdd.PerformClick()
      ' The two captions come from the source folder browser and then the destination one, both
      ' answered OK with the preset paths.
      Assert.Equal(2, captions.Count)
      ' The new item sorts ahead of "/z" and is checked and selected, so its destination fills the
      ' text box.
      Assert.Equal(New RootSyncItem(source, destination), item(0))
      Assert.True(form.CheckedListBoxRootSyncSources.GetItemChecked(0))
      Assert.Equal(0, form.CheckedListBoxRootSyncSources.SelectedIndex)
      Assert.Equal(destination, form.TextBoxDestination.Text)
   End Sub

   <Fact>
   Public Sub RemoveDropsTheSelectedItem()
      open("2", "/a", "/a destination", "True", "/b", "/b destination", "True")
      form.CheckedListBoxRootSyncSources.SelectedIndex = 0
      form.ButtonRemove.PerformClick()
      Assert.Equal(1, form.CheckedListBoxRootSyncSources.Items.Count)
      Assert.Equal(New RootSyncItem("/b", "/b destination"), item(0))
   End Sub

   <Fact>
   Public Sub CheckAllAndUncheckAllSetEveryItemAndSyncNowFollows()
      open("2", "/a", "/a destination", "False", "/b", "/b destination", "False")
      ' Sync now is enabled only while at least one item is checked, as the Check all and Uncheck
      ' all steps below show.
      Assert.False(form.ButtonSyncNow.Enabled)
      form.ButtonCheckAll.PerformClick()
      Assert.Equal(2, form.CheckedListBoxRootSyncSources.CheckedIndices.Count)
      Assert.True(form.ButtonSyncNow.Enabled)
      form.ButtonUncheckAll.PerformClick()
      Assert.Equal(0, form.CheckedListBoxRootSyncSources.CheckedIndices.Count)
      Assert.False(form.ButtonSyncNow.Enabled)
   End Sub

   <Fact>
   Public Sub OKAndBrowseStoreTheDestinationAndKeepTheCheckState()
      open("2", "/a", "/a destination", "True", "/b", "/b destination", "False")
      form.CheckedListBoxRootSyncSources.SelectedIndex = 0
      Assert.Equal("/a destination", form.TextBoxDestination.Text)
      form.TextBoxDestination.Text = ""
      ' OK is disabled while the destination text is empty.
      Assert.False(form.ButtonOK.Enabled)
      form.TextBoxDestination.Text = "/new destination"
      ' OK and Browse both replace the selected item's destination in place and leave every check
      ' state as it was.
      form.ButtonOK.PerformClick()
      Assert.Equal(New RootSyncItem("/a", "/new destination"), item(0))
      Assert.True(form.CheckedListBoxRootSyncSources.GetItemChecked(0))
      Assert.False(form.CheckedListBoxRootSyncSources.GetItemChecked(1))
      form.FolderBrowserDialogDestination.SelectedPath = destination
      form.ButtonBrowse.PerformClick()
      Assert.Equal(New RootSyncItem("/a", destination), item(0))
      Assert.True(form.CheckedListBoxRootSyncSources.GetItemChecked(0))
   End Sub

   <Fact>
   Public Sub CloseWritesTheListInTheLayoutThatLoadReads()
      open("2", "/a", "/a destination", "True", "/b", "/b destination", "False")
      ' The check states are flipped before closing, so the assertion proves that the saved file
      ' reflects the current states, not the loaded ones.
      form.CheckedListBoxRootSyncSources.SetItemChecked(0, False)
      form.CheckedListBoxRootSyncSources.SetItemChecked(1, True)
      form.Close()
      Assert.Equal({"2", "/a", "/a destination", "False", "/b", "/b destination", "True"}, IO.File.ReadAllLines("CALTADEX File Sync.ini"))
   End Sub

   <Fact>
   Public Sub SyncNowMirrorsTheSourceThenOnlyItsChanges()
      IO.Directory.CreateDirectory(IO.Path.Combine(source, "a", "b"))
      IO.Directory.CreateDirectory(IO.Path.Combine(source, "gone"))
      IO.Directory.CreateDirectory(destination)
      writeFile(IO.Path.Combine(source, "top.txt"), "top", New Date(2020, 1, 1))
      writeFile(IO.Path.Combine(source, "a", "changed.txt"), "old", New Date(2020, 1, 2))
      writeFile(IO.Path.Combine(source, "a", "b", "deleted.txt"), "deleted", New Date(2020, 1, 3))
      open("1", source, destination, "True")
      syncNow()
      Assert.Equal("Synchronization finished. Ready.", form.ToolStripStatusLabel1.Text)
      ' Six rows, the same as the source's three directories (a, a/b and gone) plus its three
      ' files.
      Assert.Equal(6, actionRows.Count)
      Assert.Equal(tree(source), tree(destination))
      Assert.True(IO.File.Exists("CALTADEX File Sync; previous sync data.ini"))

      syncNow()
      ' The second sync, with nothing changed, opens a confirmation dialog with no rows.
      Assert.Empty(actionRows)

      writeFile(IO.Path.Combine(source, "a", "changed.txt"), "new", New Date(2021, 1, 2))
      writeFile(IO.Path.Combine(source, "added.txt"), "added", New Date(2021, 1, 4))
      IO.File.Delete(IO.Path.Combine(source, "a", "b", "deleted.txt"))
      IO.Directory.Delete(IO.Path.Combine(source, "gone"))
      ' This file exists only in the destination. It survives the sync, so the expected tree is
      ' the source's plus this entry.
      writeFile(IO.Path.Combine(destination, "by hand.txt"), "by hand", New Date(2021, 1, 5))
      syncNow()
      ' The four rows are two copies (changed.txt and added.txt), one file deletion and one
      ' directory deletion.
      Assert.Equal(4, actionRows.Count)
      Assert.Equal(2, actionRows.FindAll(Function(row) row.StartsWith("Copy file")).Count)
      Assert.Contains(actionRows, Function(row) row.StartsWith("Delete file") AndAlso row.Contains("deleted.txt"))
      Assert.Contains(actionRows, Function(row) row.StartsWith("Delete directory") AndAlso row.Contains("gone"))
      Dim expected As List(Of String) = tree(source)
      expected.Add("/by hand.txt " & New Date(2021, 1, 5).Ticks)
      expected.Sort()
      Assert.Equal(expected, tree(destination))
      Assert.Equal("new", IO.File.ReadAllText(IO.Path.Combine(destination, "a", "changed.txt")))
      Assert.Equal("Synchronization finished. Ready.", form.ToolStripStatusLabel1.Text)
   End Sub

   <Fact>
   Public Sub CancelInTheConfirmationDialogAbortsTheSync()
      Dim previousSyncData As String = syncEmptyFoldersThenAddAFile()
      ' Only the confirmation dialog is cancelled; every other dialog, such as the abort message,
      ' still gets OK.
      answer = Function(dialog) If(TypeOf dialog Is FormConfirmationDialog, DialogResult.Cancel, DialogResult.OK)
      syncNow()
      Assert.Equal(1, actionRows.Count)
      Assert.StartsWith("Copy file " & source, actionRows(0))
      ' After the cancel nothing is copied, the previous sync data stays unchanged, and an
      ' information dialog is the last one shown.
      Assert.Empty(IO.Directory.GetFileSystemEntries(destination))
      Assert.Equal(previousSyncData, IO.File.ReadAllText("CALTADEX File Sync; previous sync data.ini"))
      Assert.Equal("CALTADEX File Sync 1.0.4 - Information", captions(captions.Count - 1))
      Assert.Equal("Synchronization aborted. Ready.", form.ToolStripStatusLabel1.Text)
   End Sub

   <Fact>
   Public Sub StopCancelsTheSyncWithOneAbortMessage()
      Dim previousSyncData As String = syncEmptyFoldersThenAddAFile()
      ' Clears the dialogs of the first sync, so only the stopped sync's dialogs are counted.
      captions.Clear()
      ' Stop is pressed while "Looking for changes." shows: it is queued on the form's thread ahead
      ' of anything that worker1 can send back from its prepare step.
      AddHandler form.ToolStripStatusLabel1.TextChanged,
         Sub()
            If form.ToolStripStatusLabel1.Text = "Looking for changes." Then form.BeginInvoke(New Action(AddressOf form.ButtonStop.PerformClick))
         End Sub
      syncNow()
      ' Exactly one information dialog means that the stop and the workers' cancellation do not
      ' each report the abort.
      Assert.Equal(1, captions.FindAll(Function(caption) caption.EndsWith(" - Information")).Count)
      Assert.Equal("Synchronization aborted. Ready.", form.ToolStripStatusLabel1.Text)
      Assert.Equal(previousSyncData, IO.File.ReadAllText("CALTADEX File Sync; previous sync data.ini"))
      Assert.Empty(IO.Directory.GetFileSystemEntries(destination))
      Assert.False(form.ButtonStop.Enabled)
   End Sub

   <Fact>
   Public Sub AFolderThatCannotBeReadAsksToRetryAndNoAborts()
      IO.Directory.CreateDirectory(destination)
      ' The source folder is never created, so reading it fails. The error dialog is answered No,
      ' which declines the retry and leads to one information dialog.
      open("1", source, destination, "True")
      answer = Function(dialog) If(dialog.Text.EndsWith(" - Error"), DialogResult.No, DialogResult.OK)
      syncNow()
      Assert.Equal({"CALTADEX File Sync 1.0.4 - Error", "CALTADEX File Sync 1.0.4 - Information"}, captions)
      Assert.Equal("Synchronization aborted. Ready.", form.ToolStripStatusLabel1.Text)
      Assert.Empty(IO.Directory.GetFileSystemEntries(destination))
   End Sub

   <Fact>
   Public Sub SyncNowStaysOffUntilEveryWorkerOfAnAbortedSyncIsDone()
      ' The previous sync data is a pipe, so worker1 loads it only when the test writes to it; the
      ' missing source makes worker2 fail meanwhile.
      IO.Directory.CreateDirectory(destination)
      ' On POSIX systems, opening a named pipe for reading blocks until a writer opens it, so
      ' worker1 waits inside its load.
      Process.Start("mkfifo", """CALTADEX File Sync; previous sync data.ini""").WaitForExit()
      open("1", source, destination, "True")
      answer = Function(dialog) If(dialog.Text.EndsWith(" - Error"), DialogResult.No, DialogResult.OK)
      ' PerformClick is used instead of syncNow, which would wait for worker1; worker1 stays busy
      ' until the pipe is written.
      form.ButtonSyncNow.PerformClick()
      waitUntil(Function() captions.Contains("CALTADEX File Sync 1.0.4 - Information"))
      ' The abort has already been reported, but worker1 is still blocked, and Sync now must stay
      ' disabled until it returns.
      Assert.True(form.BackgroundWorker1.IsBusy)
      Assert.False(form.ButtonSyncNow.Enabled)
      ' Another process writes it, as Mono's sharing check would refuse this one.
      Process.Start("sh", "-c ""echo 0 > 'CALTADEX File Sync; previous sync data.ini'""").WaitForExit()
      ' Once the write releases worker1, the button comes back, and the abort is still reported
      ' only once.
      waitUntil(Function() form.ButtonSyncNow.Enabled)
      Assert.Equal("Synchronization aborted. Ready.", form.ToolStripStatusLabel1.Text)
      Assert.Equal(1, captions.FindAll(Function(caption) caption.EndsWith(" - Information")).Count)
   End Sub

   <Fact>
   Public Sub AStepThatThrowsAbortsTheSync()
      Dim previousSyncData As String = syncEmptyFoldersThenAddAFile()
      ' Saving the current sync data throws where a directory has the file's name.
      IO.Directory.CreateDirectory("CALTADEX File Sync; current sync data.ini")
      syncNow()
      Assert.Equal("Synchronization aborted. Ready.", form.ToolStripStatusLabel1.Text)
      ' The failed step leaves the previous sync data exactly as the first sync wrote it.
      Assert.Equal(previousSyncData, IO.File.ReadAllText("CALTADEX File Sync; previous sync data.ini"))
   End Sub

   <Fact>
   Public Sub AnUncheckedItemKeepsItsSyncDataWhileAnItemIsAddedBeforeIt()
      ' The previous data is found by paths: after "z" moves to index 1 and sits out a sync
      ' unchecked, a file deleted from its source is still known to have been synced.
      Dim z As String = IO.Path.Combine(workingDirectory, "z")
      ' z is created beside source, and "source" sorts before "z", so adding source moves z's item
      ' from index 0 to index 1.
      IO.Directory.CreateDirectory(z)
      IO.Directory.CreateDirectory(source)
      IO.Directory.CreateDirectory(destination)
      writeFile(IO.Path.Combine(z, "file.txt"), "z", New Date(2020, 1, 1))
      open("1", z, destination, "True")
      syncNow()
      form.FolderBrowserDialogSource.SelectedPath = source
      ' The new item gets its own destination, which is created so that it exists.
      form.FolderBrowserDialogDestination.SelectedPath = IO.Path.Combine(workingDirectory, "a destination")
      IO.Directory.CreateDirectory(form.FolderBrowserDialogDestination.SelectedPath)
      form.ButtonAdd.PerformClick()
      ' Index 1 is now z, so this sync covers only the empty source and yields no actions.
      form.CheckedListBoxRootSyncSources.SetItemChecked(1, False)
      syncNow()
      Assert.Empty(actionRows)
      form.ButtonCheckAll.PerformClick()
      IO.File.Delete(IO.Path.Combine(z, "file.txt"))
      ' With z checked again, its deleted file is matched by path against the data from its first
      ' sync, giving one deletion in the destination.
      syncNow()
      Assert.Equal(1, actionRows.Count)
      Assert.StartsWith("Delete file " & destination, actionRows(0))
      Assert.Empty(IO.Directory.GetFileSystemEntries(destination))
   End Sub
End Class
