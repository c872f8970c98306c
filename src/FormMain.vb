' Keeps a list of source and destination folder pairs, stored in a settings file, and mirrors each
' checked source into its destination in stages run on three background workers. Sync now starts
' three tasks in parallel: loading the data of the previous sync, listing the sources and listing
' the destinations. Each worker's completion calls continueSync, which reads the stage flags to
' start the next stage: building and confirming the action list, then performing the actions while
' saving the new sync data, and finally making the saved data the previous data. The stage arrays
' are form fields indexed by a pair's position in the list, and the workers share them across
' stages. A cancelled or failed worker sends continueSync into its abort path, which cancels the
' other workers and resets every flag. Option Compare Text makes the = and <> string comparisons
' and the Select Case matches here case-insensitive, while Array.Sort and Array.BinarySearch keep
' their own comparer.
Option Compare Text

Public Class FormMain
   ''' <summary>
   ''' Read by configureControls. In the abort path it stays True until the last busy worker has
   ''' completed.
   ''' </summary>
   Dim synchronizing As Boolean = False 'The time between pressing the sync now button and suceeding with current sync or pressing the stop button.
   ''' <summary>
   ''' Set inside a worker's DoWork when the user answers No to a retry or cancels the confirmation.
   ''' The worker then exits without setting e.Cancel, so continueSync learns of the failure only
   ''' through these flags. They are reset only in the abort path.
   ''' </summary>
   Dim backgroundWorker1Failed As Boolean = False
   Dim backgroundWorker2Failed As Boolean = False
   Dim backgroundWorker3Failed As Boolean = False
   ''' <summary>
   ''' Once set, every later completion in the same run also goes to the abort path, even a
   ''' completion that was neither cancelled nor failed.
   ''' </summary>
   Dim abortMessageAlreadyShown As Boolean = False
   'The next seven variables serve to find out when the consecutive sync steps are completed and to start the next ones then. Also needed for synch abort. Always all false when not synchronizing.
   Dim nothingDone As Boolean = False
   Dim previousSyncDataLoaded As Boolean = False
   Dim sourceSyncFilesGot As Boolean = False
   Dim destinationSyncFilesGot As Boolean = False
   Dim actionListPrepared As Boolean = False
   Dim syncActionsPerformed As Boolean = False
   Dim currentSyncDataSaved As Boolean = False
   'Sync data from previous sync
   Dim previousRootSyncItems() As RootSyncItem
   Dim previousSyncFiles()() As String
   Dim previousSyncFileDates()() As Long
   Dim previousSyncDirectories()() As String
   'Sync data collected from synchronization source
   Dim currentSourceSyncFiles()() As String
   Dim currentSourceSyncFileDates()() As Long
   Dim currentSourceSyncDirectories()() As String
   'Sync data collected from syncronization destination
   Dim currentDestinationSyncFiles()() As String
   Dim currentDestinationSyncFileDates()() As Long
   Dim currentDestinationSyncDirectories()() As String
   'Filled up with data collected from synchronization source
   Dim syncActions As List(Of SyncAction)
   ''' <summary>
   ''' One list per list position, written by save current sync data: the source's data for a
   ''' checked pair, the previous data for an unchecked one.
   ''' </summary>
   Dim currentSyncFiles() As List(Of String)
   Dim currentSyncFileDates() As List(Of Long)
   Dim currentSyncDirectories() As List(Of String)
   'Indexed by the action codes of SyncAction
   Dim syncActionNames() As String = {"Copy file", "Create directory", "Delete file", "Delete directory"}
   ''' <summary>
   ''' BackgroundWorker1_DoWork has no Handles clause, so it is attached here; without this line
   ''' worker1 would do nothing when started.
   ''' </summary>
   Public Sub New()
      InitializeComponent()
      AddHandler BackgroundWorker1.DoWork, AddressOf BackgroundWorker1_DoWork
   End Sub
   ''' <summary>
   ''' Restores the folder pairs and their check states from the settings file if one exists, then
   ''' sets the controls' enabled states.
   ''' </summary>
   Private Sub FormMain_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
      If IO.File.Exists("CALTADEX File Sync.ini") Then
         Dim reader As New IO.StreamReader("CALTADEX File Sync.ini")
         ' The file holds the pair count, then three lines per pair: source path, destination path
         ' and "True" or "False" for the check state.
         Dim count As Integer = CInt(reader.ReadLine)
         For i As Integer = 0 To count - 1
            Dim sourcePath As String = reader.ReadLine
            Dim destinationPath As String = reader.ReadLine
            Dim checked As Boolean = CBool(reader.ReadLine)
            CheckedListBoxRootSyncSources.Items.Add(New RootSyncItem(sourcePath, destinationPath), checked)
         Next
         reader.Close()
      End If
      configureControls()
   End Sub
   ''' <summary>
   ''' Always rewrites the settings file in the layout that FormMain_Load reads, overwriting any
   ''' earlier one.
   ''' </summary>
   Private Sub FormMain_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
      Dim sourceItem As RootSyncItem
      Dim count As Integer = CheckedListBoxRootSyncSources.Items.Count
      Dim writer As New IO.StreamWriter("CALTADEX File Sync.ini")
      writer.WriteLine(count)
      For i As Integer = 0 To count - 1
         sourceItem = CheckedListBoxRootSyncSources.Items(i)
         writer.WriteLine(sourceItem.sourcePath)
         writer.WriteLine(sourceItem.destinationPath)
         ' WriteLine of a Boolean writes "True" or "False", which CBool reads back on load.
         writer.WriteLine(CheckedListBoxRootSyncSources.GetItemChecked(i))
      Next
      writer.Close()
   End Sub
   ''' <summary>
   ''' Filling the destination box also raises TextChanged, which calls configureControls as well.
   ''' </summary>
   Private Sub CheckedListBoxRootSyncSources_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CheckedListBoxRootSyncSources.SelectedIndexChanged
      Dim index As Integer = CheckedListBoxRootSyncSources.SelectedIndex
      If index >= 0 Then
         Dim item As RootSyncItem = CheckedListBoxRootSyncSources.SelectedItem
         TextBoxDestination.Text = item.destinationPath
      Else
         TextBoxDestination.Text = ""
      End If
      configureControls()
   End Sub
   ''' <summary>
   ''' Asks for the source first, then the destination. Cancelling either dialog adds nothing.
   ''' </summary>
   Private Sub ButtonAdd_Click(sender As System.Object, e As System.EventArgs) Handles ButtonAdd.Click
      If FolderBrowserDialogSource.ShowDialog = System.Windows.Forms.DialogResult.OK Then
         If FolderBrowserDialogDestination.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Dim sourceItem As New RootSyncItem(FolderBrowserDialogSource.SelectedPath, FolderBrowserDialogDestination.SelectedPath)
            CheckedListBoxRootSyncSources.Items.Add(sourceItem, True)
            ' Selecting the new pair raises SelectedIndexChanged, which shows its destination.
            CheckedListBoxRootSyncSources.SelectedItem = sourceItem
         End If
      End If
   End Sub
   ''' <summary>
   ''' configureControls enables this button only while a pair is selected, so SelectedIndex is at
   ''' least 0 here.
   ''' </summary>
   Private Sub ButtonRemove_Click(sender As System.Object, e As System.EventArgs) Handles ButtonRemove.Click
      CheckedListBoxRootSyncSources.Items.RemoveAt(CheckedListBoxRootSyncSources.SelectedIndex)
   End Sub
   ''' <summary>
   ''' configureControls is called afterwards so that Sync now follows the new check states.
   ''' </summary>
   Private Sub ButtonCheckAll_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCheckAll.Click
      Dim count As Integer = CheckedListBoxRootSyncSources.Items.Count
      For i As Integer = 0 To count - 1
         CheckedListBoxRootSyncSources.SetItemChecked(i, True)
      Next
      configureControls()
   End Sub
   Private Sub ButtonUncheckAll_Click(sender As System.Object, e As System.EventArgs) Handles ButtonUncheckAll.Click
      Dim count As Integer = CheckedListBoxRootSyncSources.Items.Count
      For i As Integer = 0 To count - 1
         CheckedListBoxRootSyncSources.SetItemChecked(i, False)
      Next
      configureControls()
   End Sub
   ''' <summary>
   ''' Keeps ButtonOK disabled while the destination box is empty.
   ''' </summary>
   Private Sub TextBoxDestination_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxDestination.TextChanged
      configureControls()
   End Sub
   ''' <summary>
   ''' ButtonOK is enabled only with a selection and a non-empty destination, so index is valid.
   ''' </summary>
   Private Sub ButtonOK_Click(sender As System.Object, e As System.EventArgs) Handles ButtonOK.Click
      Dim index As Integer = CheckedListBoxRootSyncSources.SelectedIndex
      Dim item As RootSyncItem = CheckedListBoxRootSyncSources.Items(index)
      ' Writing the item back into its slot makes the list show the changed destination. Mono's
      ' list drops the slot's check state then, so it is set again.
      Dim checked As Boolean = CheckedListBoxRootSyncSources.GetItemChecked(index)
      item.destinationPath = TextBoxDestination.Text
      CheckedListBoxRootSyncSources.Items(index) = item
      CheckedListBoxRootSyncSources.SetItemChecked(index, checked)
   End Sub
   ''' <summary>
   ''' Same write-back as ButtonOK_Click, but with the folder chosen in the dialog, keeping the
   ''' pair's check state.
   ''' </summary>
   Private Sub ButtonBrowse_Click(sender As System.Object, e As System.EventArgs) Handles ButtonBrowse.Click
      If FolderBrowserDialogDestination.ShowDialog = System.Windows.Forms.DialogResult.OK Then
         Dim index As Integer = CheckedListBoxRootSyncSources.SelectedIndex
         Dim item As RootSyncItem = CheckedListBoxRootSyncSources.Items(index)
         Dim checked As Boolean = CheckedListBoxRootSyncSources.GetItemChecked(index)
         item.destinationPath = FolderBrowserDialogDestination.SelectedPath
         CheckedListBoxRootSyncSources.Items(index) = item
         CheckedListBoxRootSyncSources.SetItemChecked(index, checked)
      End If
   End Sub
   ''' <summary>
   ''' nothingDone steers continueSync into its first stage. The abort flag must be cleared first,
   ''' or continueSync would take the abort path at once.
   ''' </summary>
   Private Sub ButtonSyncNow_Click(sender As System.Object, e As System.EventArgs) Handles ButtonSyncNow.Click
      nothingDone = True
      abortMessageAlreadyShown = False
      continueSync(False)
   End Sub
   ''' <summary>
   ''' Each busy worker stops at its next CancellationPending check and completes as cancelled,
   ''' which reaches the abort path of continueSync.
   ''' </summary>
   Private Sub ButtonStop_Click(sender As System.Object, e As System.EventArgs) Handles ButtonStop.Click
      ToolStripStatusLabel1.Text = "Stopping. Please wait."
      BackgroundWorker1.CancelAsync()
      BackgroundWorker2.CancelAsync()
      BackgroundWorker3.CancelAsync()
   End Sub
   Private Sub LinkLabelWWW_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelWWW.LinkClicked
      Process.Start("http://www.softwareauthor.example")
   End Sub
   ''' <summary>
   ''' Called once by Sync now and once by each worker completion; abort is True when that
   ''' completion was cancelled or raised an error. It acts as a state machine. The first match
   ''' among the stage conditions starts the next stage. A completion that satisfies no condition,
   ''' such as the first of the three collecting workers, does nothing and waits for the others.
   ''' </summary>
   Private Sub continueSync(abort As Boolean)
      If abort OrElse abortMessageAlreadyShown OrElse backgroundWorker1Failed OrElse backgroundWorker2Failed OrElse backgroundWorker3Failed Then
         ' One failed or cancelled worker aborts the sync, so the others are cancelled too. After
         ' that every completion of the run lands here, and this flag keeps the message to one per
         ' run; Sync now clears it again.
         BackgroundWorker1.CancelAsync()
         BackgroundWorker2.CancelAsync()
         BackgroundWorker3.CancelAsync()
         If Not abortMessageAlreadyShown Then
            abortMessageAlreadyShown = True
            MessageBox.Show("Synchronization aborted.", Me.Text + " - Information", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
         End If
         'Reset progress flags.
         nothingDone = False
         previousSyncDataLoaded = False
         sourceSyncFilesGot = False
         destinationSyncFilesGot = False
         actionListPrepared = False
         syncActionsPerformed = False
         currentSyncDataSaved = False
         'Reset sync status flags. The sync ends when the last busy worker has completed.
         synchronizing = BackgroundWorker1.IsBusy OrElse BackgroundWorker2.IsBusy OrElse BackgroundWorker3.IsBusy
         backgroundWorker1Failed = False
         backgroundWorker2Failed = False
         backgroundWorker3Failed = False
         ' For example, if Stop was pressed while worker2 and worker3 were busy, worker2's
         ' completion leaves synchronizing True and shows "Stopping"; worker3's completion then
         ' sets it False and shows the aborted message.
         ToolStripProgressBar1.Value = 0
         ToolStripProgressBar2.Value = 0
         ToolStripProgressBar3.Value = 0
         configureControls()
         ToolStripStatusLabel1.Text = If(synchronizing, "Stopping. Please wait.", "Synchronization aborted. Ready.")
      Else
         If nothingDone Then
            nothingDone = False
            ToolStripStatusLabel1.Text = "Collecting data."
            synchronizing = True
            configureControls()
            ' The load of previous data runs while the sources and destinations are listed, since
            ' none of the three needs the others' results.
            BackgroundWorker1.RunWorkerAsync("load previous sync data")
            BackgroundWorker2.RunWorkerAsync("get source sync files")
            BackgroundWorker3.RunWorkerAsync("get destination sync files")
         ElseIf previousSyncDataLoaded AndAlso sourceSyncFilesGot AndAlso destinationSyncFilesGot AndAlso Not (BackgroundWorker1.IsBusy OrElse BackgroundWorker2.IsBusy OrElse BackgroundWorker3.IsBusy) Then
            ' The flags are set inside DoWork, before a worker's completion arrives, so this stage
            ' also waits until no worker is busy; worker1 is started again here.
            previousSyncDataLoaded = False
            sourceSyncFilesGot = False
            destinationSyncFilesGot = False
            ToolStripStatusLabel1.Text = "Looking for changes."
            BackgroundWorker1.RunWorkerAsync("prepare action list")
         ElseIf actionListPrepared Then
            actionListPrepared = False
            ToolStripStatusLabel1.Text = "Performing actions."
            BackgroundWorker1.RunWorkerAsync("perform actions")
            ' Saving needs only the currentSync lists built while preparing, not the results of
            ' the actions, so it runs alongside them.
            BackgroundWorker2.RunWorkerAsync("save current sync data")
         ElseIf syncActionsPerformed AndAlso currentSyncDataSaved Then
            syncActionsPerformed = False
            currentSyncDataSaved = False
            ' File.Move does not overwrite an existing target, so the old file is deleted first.
            If IO.File.Exists("CALTADEX File Sync; previous sync data.ini") Then
               IO.File.Delete("CALTADEX File Sync; previous sync data.ini")
            End If
            IO.File.Move("CALTADEX File Sync; current sync data.ini", "CALTADEX File Sync; previous sync data.ini")
            synchronizing = False
            ToolStripProgressBar1.Value = 0
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar3.Value = 0
            configureControls()
            ToolStripStatusLabel1.Text = "Synchronization finished. Ready."
         End If
      End If
   End Sub
   ''' <summary>
   ''' Sets which controls are usable from the list's contents, the selection and whether a sync is
   ''' running.
   ''' </summary>
   Private Sub configureControls()
      Dim hasItems, itemIsSelected, hasCheckedItems As Boolean
      hasItems = CheckedListBoxRootSyncSources.Items.Count > 0
      itemIsSelected = CheckedListBoxRootSyncSources.SelectedIndex >= 0
      hasCheckedItems = CheckedListBoxRootSyncSources.CheckedIndices.Count > 0
      'GroupBox
      GroupBoxRootSyncItems.Enabled = Not synchronizing
      'Buttons
      ButtonRemove.Enabled = itemIsSelected
      ButtonCheckAll.Enabled = hasItems
      ButtonUncheckAll.Enabled = hasItems
      LabelDestination.Enabled = itemIsSelected
      TextBoxDestination.Enabled = itemIsSelected
      ButtonOK.Enabled = itemIsSelected AndAlso TextBoxDestination.Text <> ""
      ButtonBrowse.Enabled = itemIsSelected
      ButtonSyncNow.Enabled = hasCheckedItems AndAlso Not synchronizing
      ButtonStop.Enabled = synchronizing
   End Sub
   ''' <summary>
   ''' Worker1 serves the load, prepare and perform steps chosen by the argument that continueSync
   ''' passes, in the same way as worker2 and worker3.
   ''' </summary>
   Private Sub BackgroundWorker1_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs)
      ' Resets the progress bar at the start of each task.
      BackgroundWorker1.ReportProgress(0)
      ' Under Option Compare Text these string cases match without regard to case.
      Select Case CStr(e.Argument)
         Case "load previous sync data"
            ' The layout is the one that worker2's "save current sync data" writes. Before the
            ' first sync there is no such file and no previous data.
            ReDim previousRootSyncItems(-1)
            ReDim previousSyncFiles(-1)
            ReDim previousSyncFileDates(-1)
            ReDim previousSyncDirectories(-1)
            ' No file means the loop never runs and the empty arrays stand.
            Dim stillTrying As Boolean = IO.File.Exists("CALTADEX File Sync; previous sync data.ini")
            Do While stillTrying
               Try
                  Using reader As New IO.StreamReader("CALTADEX File Sync; previous sync data.ini")
                     ' Layout: pair count, then per pair the source and destination paths, a file
                     ' count, that many pairs of name and date lines, a directory count and that
                     ' many directory lines.
                     Dim itemCount As Integer = CInt(reader.ReadLine)
                     ReDim previousRootSyncItems(itemCount - 1)
                     ReDim previousSyncFiles(itemCount - 1)
                     ReDim previousSyncFileDates(itemCount - 1)
                     ReDim previousSyncDirectories(itemCount - 1)
                     Dim itemIndex As Integer = 0
                     Do While (itemIndex < itemCount) AndAlso Not BackgroundWorker1.CancellationPending
                        ' The stored paths end in "\".
                        previousRootSyncItems(itemIndex) = New RootSyncItem(reader.ReadLine, reader.ReadLine)
                        Dim fileCount As Integer = CInt(reader.ReadLine)
                        ' A count of 0 gives ReDim(-1), an empty array.
                        ReDim previousSyncFiles(itemIndex)(fileCount - 1)
                        ReDim previousSyncFileDates(itemIndex)(fileCount - 1)
                        Dim fileIndex As Integer = 0
                        Do While (fileIndex < fileCount) AndAlso Not BackgroundWorker1.CancellationPending
                           previousSyncFiles(itemIndex)(fileIndex) = reader.ReadLine
                           previousSyncFileDates(itemIndex)(fileIndex) = CLng(reader.ReadLine)
                           fileIndex += 1
                        Loop
                        Dim directoryCount As Integer = CInt(reader.ReadLine)
                        ReDim previousSyncDirectories(itemIndex)(directoryCount - 1)
                        Dim directoryIndex As Integer = 0
                        Do While (directoryIndex < directoryCount) AndAlso Not BackgroundWorker1.CancellationPending
                           previousSyncDirectories(itemIndex)(directoryIndex) = reader.ReadLine
                           directoryIndex += 1
                        Loop
                        itemIndex += 1
                        ' With 3 pairs this reports 33, 67 and 100; CInt rounds 33.33 down and
                        ' 66.67 up.
                        BackgroundWorker1.ReportProgress(CInt(itemIndex * 100 / itemCount))
                     Loop
                  End Using
                  stillTrying = False
               Catch ex As Exception
                  stillTrying = MessageBox.Show("Reading previous sync data from" & vbCrLf & "CALTADEX File Sync; previous sync data.ini" & vbCrLf & "failed." & vbCrLf & "Windows threw this exception:" & vbCrLf & ex.Message & vbCrLf & "Retry?", Me.Text & " - Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes
                  backgroundWorker1Failed = Not stillTrying
                  If backgroundWorker1Failed Then Exit Sub
               End Try
            Loop
            ' Not set when cancelled, so a cancelled load never counts as done.
            previousSyncDataLoaded = Not BackgroundWorker1.CancellationPending
         Case "prepare action list"
            ' The list is read by position, matching how worker2 and worker3 filled the current
            ' arrays.
            Dim itemCount As Integer = CheckedListBoxRootSyncSources.Items.Count
            Dim item As RootSyncItem
            syncActions = New List(Of SyncAction)
            ReDim currentSyncFiles(itemCount - 1)
            ReDim currentSyncFileDates(itemCount - 1)
            ReDim currentSyncDirectories(itemCount - 1)
            Dim itemIndex As Integer = 0
            Do While (itemIndex < itemCount) AndAlso Not BackgroundWorker1.CancellationPending
               item = CheckedListBoxRootSyncSources.Items(itemIndex)
               ' The trailing "\" matches the form in which the paths were saved, so a pair
               ' "D:\Docs" to "E:\Backup" is searched for as "D:\Docs\" and "E:\Backup\".
               Dim sourcePath As String = item.sourcePath & "\"
               Dim destinationPath As String = item.destinationPath & "\"
               ' Items can be added and removed between syncs, so the previous data is found by the
               ' item's paths, not by its index.
               Dim previousIndex As Integer = Array.FindIndex(previousRootSyncItems, Function(previous) previous.sourcePath = sourcePath AndAlso previous.destinationPath = destinationPath)
               ' An unchecked pair without previous data keeps these empty lists.
               Dim files() As String = {}
               Dim fileDates() As Long = {}
               Dim directories() As String = {}
               If CheckedListBoxRootSyncSources.GetItemChecked(itemIndex) Then
                  files = currentSourceSyncFiles(itemIndex)
                  fileDates = currentSourceSyncFileDates(itemIndex)
                  directories = currentSourceSyncDirectories(itemIndex)
                  ' The lists are sorted, so a directory is created before the ones inside it.
                  Dim index As Integer = 0
                  Do While (index < directories.Length) AndAlso Not BackgroundWorker1.CancellationPending
                     ' A negative result means the destination lacks that directory. Binary search
                     ' works because worker3 sorted the destination lists.
                     If Array.BinarySearch(currentDestinationSyncDirectories(itemIndex), directories(index)) < 0 Then
                        syncActions.Add(New SyncAction(sourcePath & directories(index), destinationPath & directories(index), SyncAction.actionCreateDirectory))
                     End If
                     index += 1
                  Loop
                  index = 0
                  Do While (index < files.Length) AndAlso Not BackgroundWorker1.CancellationPending
                     Dim destinationIndex As Integer = Array.BinarySearch(currentDestinationSyncFiles(itemIndex), files(index))
                     ' The dates are compared for any difference, not for which is newer. A source
                     ' at 100 ticks and a destination at 90 gives a copy, and so does the reverse;
                     ' equal ticks give no action.
                     If destinationIndex < 0 OrElse currentDestinationSyncFileDates(itemIndex)(destinationIndex) <> fileDates(index) Then
                        syncActions.Add(New SyncAction(sourcePath & files(index), destinationPath & files(index), SyncAction.actionCopyFile))
                     End If
                     index += 1
                  Loop
                  ' With no previous data every previous list is empty, so nothing is deleted for
                  ' a pair syncing for the first time.
                  addDeleteActions(destinationPath, currentDestinationSyncFiles(itemIndex), files, If(previousIndex < 0, New String() {}, previousSyncFiles(previousIndex)), SyncAction.actionDeleteFile)
                  addDeleteActions(destinationPath, currentDestinationSyncDirectories(itemIndex), directories, If(previousIndex < 0, New String() {}, previousSyncDirectories(previousIndex)), SyncAction.actionDeleteDirectory)
               ElseIf previousIndex >= 0 Then
                  ' An unchecked item keeps the data of its last sync.
                  files = previousSyncFiles(previousIndex)
                  fileDates = previousSyncFileDates(previousIndex)
                  directories = previousSyncDirectories(previousIndex)
               End If
               ' The new lists hold the same elements as the arrays, so later changes to them do
               ' not affect the arrays.
               currentSyncFiles(itemIndex) = New List(Of String)(files)
               currentSyncFileDates(itemIndex) = New List(Of Long)(fileDates)
               currentSyncDirectories(itemIndex) = New List(Of String)(directories)
               itemIndex += 1
               ' Reports progress for every pair, checked or not, in the same way as the load.
               BackgroundWorker1.ReportProgress(CInt(itemIndex * 100 / itemCount))
            Loop
            ' The dialog runs on the form's thread, over the main window. Its Cancel aborts the
            ' sync.
            If Not BackgroundWorker1.CancellationPending Then
               ' Me.Invoke returns Object, hence the CBool. A False result exits without setting
               ' e.Cancel, so the failed flag alone tells continueSync to abort.
               backgroundWorker1Failed = Not CBool(Me.Invoke(New Func(Of Boolean)(AddressOf confirmSyncActions)))
               If backgroundWorker1Failed Then Exit Sub
            End If
            ' Not set when cancelled, so a cancelled preparation never counts as done.
            actionListPrepared = Not BackgroundWorker1.CancellationPending
         Case "perform actions"
            ' For each item the list holds the directories to create, then the files to copy,
            ' then the files and the directories to delete, the inner ones first.
            Dim actionCount As Integer = syncActions.Count
            Dim actionIndex As Integer = 0
            Do While (actionIndex < actionCount) AndAlso Not BackgroundWorker1.CancellationPending
               Dim action As SyncAction = syncActions(actionIndex)
               Dim stillTrying As Boolean = True
               ' Each action is retried as long as the user answers Yes; the action index does not
               ' move until the action succeeds or the user gives up.
               Do While stillTrying
                  Try
                     Select Case action.action
                        Case SyncAction.actionCopyFile
                           ' True overwrites an existing destination file, which the copy actions
                           ' for changed dates need.
                           IO.File.Copy(action.sourcePath, action.destinationPath, True)
                        Case SyncAction.actionCreateDirectory
                           IO.Directory.CreateDirectory(action.destinationPath)
                        Case SyncAction.actionDeleteFile
                           ' The delete cases take their path from sourcePath.
                           IO.File.Delete(action.sourcePath)
                        Case SyncAction.actionDeleteDirectory
                           IO.Directory.Delete(action.sourcePath)
                     End Select
                     stillTrying = False
                  Catch ex As Exception
                     ' No stops at this action. The actions already done stay done, and the
                     ' previous data file is not replaced because the final stage is never
                     ' reached.
                     stillTrying = MessageBox.Show(syncActionNames(action.action) & vbCrLf & action.sourcePath & vbCrLf & "failed." & vbCrLf & "Windows threw this exception:" & vbCrLf & ex.Message & vbCrLf & "Retry?", Me.Text & " - Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes
                     backgroundWorker1Failed = Not stillTrying
                     If backgroundWorker1Failed Then Exit Sub
                  End Try
               Loop
               actionIndex += 1
               BackgroundWorker1.ReportProgress(CInt(actionIndex * 100 / actionCount))
            Loop
            ' Not set when cancelled, so a cancelled run never counts as done.
            syncActionsPerformed = Not BackgroundWorker1.CancellationPending
      End Select
      ' Makes the completion report Cancelled, which continueSync treats as an abort.
      e.Cancel = BackgroundWorker1.CancellationPending
   End Sub
   ''' <summary>
   ''' Adds a delete action for each entry that the destination holds, the source no longer has and
   ''' the previous sync recorded; what no sync put there stays. The sorted entries are walked from
   ''' the end, so a directory comes after the ones inside it.
   ''' </summary>
   Private Sub addDeleteActions(destinationPath As String, destinationEntries() As String, sourceEntries() As String, previousEntries() As String, action As Byte)
      Dim index As Integer = destinationEntries.Length - 1
      Do While (index >= 0) AndAlso Not BackgroundWorker1.CancellationPending
         ' Example: previous {a, b}, source {a}, destination {a, b, c}. This gives a delete for b
         ' only; c stays because no sync recorded it. Both searches need sorted inputs.
         If Array.BinarySearch(sourceEntries, destinationEntries(index)) < 0 AndAlso Array.BinarySearch(previousEntries, destinationEntries(index)) >= 0 Then
            syncActions.Add(New SyncAction(destinationPath & destinationEntries(index), action))
         End If
         index -= 1
      Loop
   End Sub
   ''' <summary>
   ''' Shows syncActions in FormConfirmationDialog, one row each, and returns whether they were
   ''' confirmed.
   ''' </summary>
   Private Function confirmSyncActions() As Boolean
      Using dialog As New FormConfirmationDialog
         For Each action As SyncAction In syncActions
            dialog.DataGridViewSyncActions.Rows.Add(syncActionNames(action.action), action.sourcePath, action.destinationPath)
         Next
         ' With the focus in the grid, Enter would move to the next row instead of pressing OK.
         dialog.ActiveControl = dialog.ButtonOK
         ' Any result other than OK, such as closing the window, counts as not confirmed.
         Return dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK
      End Using
   End Function
   ''' <summary>
   ''' Raised on the form's thread, so the bar can be set directly. The values run from 0 to 100.
   ''' </summary>
   Private Sub BackgroundWorker1_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
      ToolStripProgressBar1.Value = e.ProgressPercentage
   End Sub
   Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
      ' A normal completion advances the stages. A cancelled one, or one whose DoWork threw
      ' outside its Try blocks, aborts.
      continueSync(e.Cancelled OrElse e.Error IsNot Nothing)
   End Sub
   ''' <summary>
   ''' Lists the checked sources, or writes the data that the next sync loads as previous data,
   ''' depending on the argument.
   ''' </summary>
   Private Sub BackgroundWorker2_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker2.DoWork
      BackgroundWorker2.ReportProgress(0)
      Select Case CStr(e.Argument)
         Case "get source sync files"
            Dim itemCount As Integer = CheckedListBoxRootSyncSources.Items.Count
            Dim item As RootSyncItem
            ReDim currentSourceSyncFiles(itemCount - 1)
            ReDim currentSourceSyncFileDates(itemCount - 1)
            ReDim currentSourceSyncDirectories(itemCount - 1)
            Dim itemIndex As Integer = 0
            Do While (itemIndex < itemCount) AndAlso Not BackgroundWorker2.CancellationPending
               If CheckedListBoxRootSyncSources.GetItemChecked(itemIndex) Then
                  item = CheckedListBoxRootSyncSources.Items(itemIndex)
                  ' Example: source "C:\Data" becomes "C:\Data\", length 8, which is cut from each
                  ' returned path.
                  Dim sourcePath As String = item.sourcePath & "\"
                  Dim sourcePathLength As Integer = sourcePath.Length
                  Dim stillTrying As Boolean = True
                  Do While stillTrying
                     Try
                        ' The search includes all subdirectories and returns full paths.
                        currentSourceSyncFiles(itemIndex) = IO.Directory.GetFiles(sourcePath, "*", IO.SearchOption.AllDirectories)
                        stillTrying = False
                     Catch ex As Exception
                        stillTrying = MessageBox.Show("Getting files from" & vbCrLf & sourcePath & vbCrLf & "failed." & vbCrLf & "Windows threw this exception:" & vbCrLf & ex.Message & vbCrLf & "Retry?", Me.Text & " - Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes
                        backgroundWorker2Failed = Not stillTrying
                        If backgroundWorker2Failed Then Exit Sub
                     End Try
                  Loop
                  Dim fileCount As Integer = currentSourceSyncFiles(itemIndex).Length
                  Dim fileIndex As Integer = 0
                  Do While (fileIndex < fileCount) AndAlso Not BackgroundWorker2.CancellationPending
                     ' "C:\Data\sub\a.txt" becomes "sub\a.txt".
                     currentSourceSyncFiles(itemIndex)(fileIndex) = currentSourceSyncFiles(itemIndex)(fileIndex).Substring(sourcePathLength)
                     fileIndex += 1
                  Loop
                  ' Sorting comes before reading the dates, so each date is read for the name that
                  ' ends up at its index.
                  Array.Sort(currentSourceSyncFiles(itemIndex))
                  ReDim currentSourceSyncFileDates(itemIndex)(fileCount - 1)
                  fileIndex = 0
                  Do While (fileIndex < fileCount) AndAlso Not BackgroundWorker2.CancellationPending
                     Dim filePath As String = sourcePath & currentSourceSyncFiles(itemIndex)(fileIndex)
                     stillTrying = True
                     Do While stillTrying
                        Try
                           ' UTC ticks do not change with time zone or daylight-saving shifts
                           ' between syncs.
                           currentSourceSyncFileDates(itemIndex)(fileIndex) = IO.File.GetLastWriteTimeUtc(filePath).Ticks
                           stillTrying = False
                        Catch ex As Exception
                           stillTrying = MessageBox.Show("Getting file date from" & vbCrLf & filePath & vbCrLf & "failed." & vbCrLf & "Windows threw this exception:" & vbCrLf & ex.Message & vbCrLf & "Retry?", Me.Text & " - Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes
                           backgroundWorker2Failed = Not stillTrying
                           If backgroundWorker2Failed Then Exit Sub
                        End Try
                     Loop
                     fileIndex += 1
                  Loop
                  stillTrying = True
                  Do While stillTrying
                     Try
                        ' Directories get the same relative, sorted treatment as files, but have
                        ' no dates.
                        currentSourceSyncDirectories(itemIndex) = IO.Directory.GetDirectories(sourcePath, "*", IO.SearchOption.AllDirectories)
                        stillTrying = False
                     Catch ex As Exception
                        stillTrying = MessageBox.Show("Getting directories from" & vbCrLf & sourcePath & vbCrLf & "failed." & vbCrLf & "Windows threw this exception:" & vbCrLf & ex.Message & vbCrLf & "Retry?", Me.Text & " - Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes
                        backgroundWorker2Failed = Not stillTrying
                        If backgroundWorker2Failed Then Exit Sub
                     End Try
                  Loop
                  Dim directoryCount As Integer = currentSourceSyncDirectories(itemIndex).Length
                  Dim directoryIndex As Integer = 0
                  Do While (directoryIndex < directoryCount) AndAlso Not BackgroundWorker2.CancellationPending
                     currentSourceSyncDirectories(itemIndex)(directoryIndex) = currentSourceSyncDirectories(itemIndex)(directoryIndex).Substring(sourcePathLength)
                     directoryIndex += 1
                  Loop
                  Array.Sort(currentSourceSyncDirectories(itemIndex))
               Else
                  ' Unchecked pairs get empty arrays rather than Nothing, so each index stays
                  ' filled.
                  ReDim currentSourceSyncFiles(itemIndex)(-1)
                  ReDim currentSourceSyncFileDates(itemIndex)(-1)
                  ReDim currentSourceSyncDirectories(itemIndex)(-1)
               End If
               itemIndex += 1
               BackgroundWorker2.ReportProgress(CInt(itemIndex * 100 / itemCount))
            Loop
            ' Not set when cancelled, so a cancelled listing never counts as done.
            sourceSyncFilesGot = Not BackgroundWorker2.CancellationPending
         Case "save current sync data"
            ' Writes to the current data file. Only the final stage of continueSync renames it to
            ' the previous data file.
            Dim writer As New IO.StreamWriter("CALTADEX File Sync; current sync data.ini")
            Dim itemCount As Integer = CheckedListBoxRootSyncSources.Items.Count
            ' Same layout that load previous sync data reads.
            writer.WriteLine(itemCount)
            Dim item As RootSyncItem
            Dim itemIndex As Integer = 0
            Dim fileCount, directoryCount, fileIndex, directoryIndex As Integer
            Do While (itemIndex < itemCount) AndAlso Not BackgroundWorker2.CancellationPending
               item = CheckedListBoxRootSyncSources.Items(itemIndex)
               ' Paths are saved with a trailing "\", the form the prepare step compares against.
               writer.WriteLine(item.sourcePath & "\")
               writer.WriteLine(item.destinationPath & "\")
               fileCount = currentSyncFiles(itemIndex).Count
               writer.WriteLine(fileCount)
               fileIndex = 0
               Do While (fileIndex < fileCount) AndAlso Not BackgroundWorker2.CancellationPending
                  writer.WriteLine(currentSyncFiles(itemIndex)(fileIndex))
                  ' The Long date is written as decimal text, which CLng reads back.
                  writer.WriteLine(currentSyncFileDates(itemIndex)(fileIndex))
                  fileIndex += 1
               Loop
               directoryCount = currentSyncDirectories(itemIndex).Count
               writer.WriteLine(directoryCount)
               directoryIndex = 0
               Do While (directoryIndex < directoryCount) AndAlso Not BackgroundWorker2.CancellationPending
                  writer.WriteLine(currentSyncDirectories(itemIndex)(directoryIndex))
                  directoryIndex += 1
               Loop
               itemIndex += 1
               BackgroundWorker2.ReportProgress(CInt(itemIndex * 100 / itemCount))
            Loop
            writer.Close()
            ' Not set when cancelled, so a cancelled save never counts as done.
            currentSyncDataSaved = Not BackgroundWorker2.CancellationPending
      End Select
      e.Cancel = BackgroundWorker2.CancellationPending
   End Sub
   Private Sub BackgroundWorker2_ProgressChanged(sender As System.Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker2.ProgressChanged
      ToolStripProgressBar2.Value = e.ProgressPercentage
   End Sub
   ''' <summary>
   ''' Same routing as worker1's completion.
   ''' </summary>
   Private Sub BackgroundWorker2_RunWorkerCompleted(sender As System.Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker2.RunWorkerCompleted
      continueSync(e.Cancelled OrElse e.Error IsNot Nothing)
   End Sub
   ''' <summary>
   ''' Lists the checked destinations in the same way as worker2 lists the sources, running
   ''' alongside it in the first stage.
   ''' </summary>
   Private Sub BackgroundWorker3_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker3.DoWork
      BackgroundWorker3.ReportProgress(0)
      Select Case CStr(e.Argument)
         Case "get destination sync files"
            Dim itemCount As Integer = CheckedListBoxRootSyncSources.Items.Count
            Dim item As RootSyncItem
            ReDim currentDestinationSyncFiles(itemCount - 1)
            ReDim currentDestinationSyncFileDates(itemCount - 1)
            ReDim currentDestinationSyncDirectories(itemCount - 1)
            Dim itemIndex As Integer = 0
            Do While (itemIndex < itemCount) AndAlso Not BackgroundWorker3.CancellationPending
               If CheckedListBoxRootSyncSources.GetItemChecked(itemIndex) Then
                  item = CheckedListBoxRootSyncSources.Items(itemIndex)
                  ' The destination is cut to names relative to the destination folder, so they
                  ' line up with the source names in the binary searches.
                  Dim destinationPath As String = item.destinationPath & "\"
                  Dim destinationPathLength As Integer = destinationPath.Length
                  Dim stillTrying As Boolean = True
                  Do While stillTrying
                     Try
                        currentDestinationSyncFiles(itemIndex) = IO.Directory.GetFiles(destinationPath, "*", IO.SearchOption.AllDirectories)
                        stillTrying = False
                     Catch ex As Exception
                        stillTrying = MessageBox.Show("Getting files from" & vbCrLf & destinationPath & vbCrLf & "failed." & vbCrLf & "Windows threw this exception:" & vbCrLf & ex.Message & vbCrLf & "Retry?", Me.Text & " - Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes
                        backgroundWorker3Failed = Not stillTrying
                        If backgroundWorker3Failed Then Exit Sub
                     End Try
                  Loop
                  Dim fileCount As Integer = currentDestinationSyncFiles(itemIndex).Length
                  Dim fileIndex As Integer = 0
                  Do While (fileIndex < fileCount) AndAlso Not BackgroundWorker3.CancellationPending
                     currentDestinationSyncFiles(itemIndex)(fileIndex) = currentDestinationSyncFiles(itemIndex)(fileIndex).Substring(destinationPathLength)
                     fileIndex += 1
                  Loop
                  ' Sorted before the dates are read, so the dates stay at the index of their
                  ' names.
                  Array.Sort(currentDestinationSyncFiles(itemIndex))
                  ReDim currentDestinationSyncFileDates(itemIndex)(fileCount - 1)
                  fileIndex = 0
                  Do While (fileIndex < fileCount) AndAlso Not BackgroundWorker3.CancellationPending
                     Dim filePath As String = destinationPath & currentDestinationSyncFiles(itemIndex)(fileIndex)
                     stillTrying = True
                     Do While stillTrying
                        Try
                           currentDestinationSyncFileDates(itemIndex)(fileIndex) = IO.File.GetLastWriteTimeUtc(filePath).Ticks
                           stillTrying = False
                        Catch ex As Exception
                           stillTrying = MessageBox.Show("Getting file date from" & vbCrLf & filePath & vbCrLf & "failed." & vbCrLf & "Windows threw this exception:" & vbCrLf & ex.Message & vbCrLf & "Retry?", Me.Text & " - Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes
                           backgroundWorker3Failed = Not stillTrying
                           If backgroundWorker3Failed Then Exit Sub
                        End Try
                     Loop
                     fileIndex += 1
                  Loop
                  stillTrying = True
                  Do While stillTrying
                     Try
                        currentDestinationSyncDirectories(itemIndex) = IO.Directory.GetDirectories(destinationPath, "*", IO.SearchOption.AllDirectories)
                        stillTrying = False
                     Catch ex As Exception
                        stillTrying = MessageBox.Show("Getting directories from" & vbCrLf & destinationPath & vbCrLf & "failed." & vbCrLf & "Windows threw this exception:" & vbCrLf & ex.Message & vbCrLf & "Retry?", Me.Text & " - Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes
                        backgroundWorker3Failed = Not stillTrying
                        If backgroundWorker3Failed Then Exit Sub
                     End Try
                  Loop
                  Dim directoryCount As Integer = currentDestinationSyncDirectories(itemIndex).Length
                  Dim directoryIndex As Integer = 0
                  Do While (directoryIndex < directoryCount) AndAlso Not BackgroundWorker3.CancellationPending
                     currentDestinationSyncDirectories(itemIndex)(directoryIndex) = currentDestinationSyncDirectories(itemIndex)(directoryIndex).Substring(destinationPathLength)
                     directoryIndex += 1
                  Loop
                  Array.Sort(currentDestinationSyncDirectories(itemIndex))
               Else
                  ' Prepare reads destination arrays only for checked pairs, but every index is
                  ' still filled.
                  ReDim currentDestinationSyncFiles(itemIndex)(-1)
                  ReDim currentDestinationSyncFileDates(itemIndex)(-1)
                  ReDim currentDestinationSyncDirectories(itemIndex)(-1)
               End If
               itemIndex += 1
               BackgroundWorker3.ReportProgress(CInt(itemIndex * 100 / itemCount))
            Loop
            ' Not set when cancelled, so a cancelled listing never counts as done.
            destinationSyncFilesGot = Not BackgroundWorker3.CancellationPending
      End Select
      e.Cancel = BackgroundWorker3.CancellationPending
   End Sub
   Private Sub BackgroundWorker3_ProgressChanged(sender As System.Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker3.ProgressChanged
      ToolStripProgressBar3.Value = e.ProgressPercentage
   End Sub
   ''' <summary>
   ''' Same routing as worker1's completion.
   ''' </summary>
   Private Sub BackgroundWorker3_RunWorkerCompleted(sender As System.Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker3.RunWorkerCompleted
      continueSync(e.Cancelled OrElse e.Error IsNot Nothing)
   End Sub
End Class
