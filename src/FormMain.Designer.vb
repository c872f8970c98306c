<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMain))
      Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
      Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
      Me.ToolStripProgressBar3 = New System.Windows.Forms.ToolStripProgressBar()
      Me.ToolStripProgressBar2 = New System.Windows.Forms.ToolStripProgressBar()
      Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
      Me.GroupBoxRootSyncItems = New System.Windows.Forms.GroupBox()
      Me.ButtonOK = New System.Windows.Forms.Button()
      Me.ButtonBrowse = New System.Windows.Forms.Button()
      Me.TextBoxDestination = New System.Windows.Forms.TextBox()
      Me.LabelDestination = New System.Windows.Forms.Label()
      Me.ButtonUncheckAll = New System.Windows.Forms.Button()
      Me.ButtonCheckAll = New System.Windows.Forms.Button()
      Me.ButtonRemove = New System.Windows.Forms.Button()
      Me.ButtonAdd = New System.Windows.Forms.Button()
      Me.CheckedListBoxRootSyncSources = New System.Windows.Forms.CheckedListBox()
      Me.ButtonSyncNow = New System.Windows.Forms.Button()
      Me.FolderBrowserDialogSource = New System.Windows.Forms.FolderBrowserDialog()
      Me.FolderBrowserDialogDestination = New System.Windows.Forms.FolderBrowserDialog()
      Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
      Me.ButtonStop = New System.Windows.Forms.Button()
      Me.BackgroundWorker2 = New System.ComponentModel.BackgroundWorker()
      Me.BackgroundWorker3 = New System.ComponentModel.BackgroundWorker()
      Me.LinkLabelWWW = New System.Windows.Forms.LinkLabel()
      Me.StatusStrip1.SuspendLayout()
      Me.GroupBoxRootSyncItems.SuspendLayout()
      Me.SuspendLayout()
      '
      'StatusStrip1
      '
      Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripProgressBar3, Me.ToolStripProgressBar2, Me.ToolStripProgressBar1})
      Me.StatusStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
      Me.StatusStrip1.Location = New System.Drawing.Point(0, 382)
      Me.StatusStrip1.Name = "StatusStrip1"
      Me.StatusStrip1.Size = New System.Drawing.Size(504, 22)
      Me.StatusStrip1.TabIndex = 3
      Me.StatusStrip1.Text = "StatusStrip1"
      '
      'ToolStripStatusLabel1
      '
      Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
      Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(42, 17)
      Me.ToolStripStatusLabel1.Text = "Ready."
      '
      'ToolStripProgressBar3
      '
      Me.ToolStripProgressBar3.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
      Me.ToolStripProgressBar3.Name = "ToolStripProgressBar3"
      Me.ToolStripProgressBar3.Size = New System.Drawing.Size(100, 16)
      '
      'ToolStripProgressBar2
      '
      Me.ToolStripProgressBar2.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
      Me.ToolStripProgressBar2.Name = "ToolStripProgressBar2"
      Me.ToolStripProgressBar2.Size = New System.Drawing.Size(100, 16)
      '
      'ToolStripProgressBar1
      '
      Me.ToolStripProgressBar1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
      Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
      Me.ToolStripProgressBar1.Size = New System.Drawing.Size(100, 16)
      '
      'GroupBoxRootSyncItems
      '
      Me.GroupBoxRootSyncItems.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
      Me.GroupBoxRootSyncItems.Controls.Add(Me.ButtonOK)
      Me.GroupBoxRootSyncItems.Controls.Add(Me.ButtonBrowse)
      Me.GroupBoxRootSyncItems.Controls.Add(Me.TextBoxDestination)
      Me.GroupBoxRootSyncItems.Controls.Add(Me.LabelDestination)
      Me.GroupBoxRootSyncItems.Controls.Add(Me.ButtonUncheckAll)
      Me.GroupBoxRootSyncItems.Controls.Add(Me.ButtonCheckAll)
      Me.GroupBoxRootSyncItems.Controls.Add(Me.ButtonRemove)
      Me.GroupBoxRootSyncItems.Controls.Add(Me.ButtonAdd)
      Me.GroupBoxRootSyncItems.Controls.Add(Me.CheckedListBoxRootSyncSources)
      Me.GroupBoxRootSyncItems.Location = New System.Drawing.Point(12, 12)
      Me.GroupBoxRootSyncItems.Name = "GroupBoxRootSyncItems"
      Me.GroupBoxRootSyncItems.Size = New System.Drawing.Size(480, 338)
      Me.GroupBoxRootSyncItems.TabIndex = 0
      Me.GroupBoxRootSyncItems.TabStop = False
      Me.GroupBoxRootSyncItems.Text = "Root sync items"
      '
      'ButtonOK
      '
      Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.ButtonOK.Enabled = False
      Me.ButtonOK.Location = New System.Drawing.Point(324, 309)
      Me.ButtonOK.Name = "ButtonOK"
      Me.ButtonOK.Size = New System.Drawing.Size(72, 23)
      Me.ButtonOK.TabIndex = 3
      Me.ButtonOK.Text = "OK"
      Me.ButtonOK.UseVisualStyleBackColor = True
      '
      'ButtonBrowse
      '
      Me.ButtonBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.ButtonBrowse.Enabled = False
      Me.ButtonBrowse.Location = New System.Drawing.Point(402, 309)
      Me.ButtonBrowse.Name = "ButtonBrowse"
      Me.ButtonBrowse.Size = New System.Drawing.Size(72, 23)
      Me.ButtonBrowse.TabIndex = 4
      Me.ButtonBrowse.Text = "Browse ..."
      Me.ButtonBrowse.UseVisualStyleBackColor = True
      '
      'TextBoxDestination
      '
      Me.TextBoxDestination.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.TextBoxDestination.Enabled = False
      Me.TextBoxDestination.Location = New System.Drawing.Point(3, 311)
      Me.TextBoxDestination.Name = "TextBoxDestination"
      Me.TextBoxDestination.Size = New System.Drawing.Size(315, 20)
      Me.TextBoxDestination.TabIndex = 2
      '
      'LabelDestination
      '
      Me.LabelDestination.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.LabelDestination.AutoSize = True
      Me.LabelDestination.Enabled = False
      Me.LabelDestination.Location = New System.Drawing.Point(6, 295)
      Me.LabelDestination.Name = "LabelDestination"
      Me.LabelDestination.Size = New System.Drawing.Size(63, 13)
      Me.LabelDestination.TabIndex = 1
      Me.LabelDestination.Text = "Destination:"
      '
      'ButtonUncheckAll
      '
      Me.ButtonUncheckAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.ButtonUncheckAll.Enabled = False
      Me.ButtonUncheckAll.Location = New System.Drawing.Point(240, 269)
      Me.ButtonUncheckAll.Name = "ButtonUncheckAll"
      Me.ButtonUncheckAll.Size = New System.Drawing.Size(72, 23)
      Me.ButtonUncheckAll.TabIndex = 8
      Me.ButtonUncheckAll.Text = "Uncheck all"
      Me.ButtonUncheckAll.UseVisualStyleBackColor = True
      '
      'ButtonCheckAll
      '
      Me.ButtonCheckAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.ButtonCheckAll.Enabled = False
      Me.ButtonCheckAll.Location = New System.Drawing.Point(162, 269)
      Me.ButtonCheckAll.Name = "ButtonCheckAll"
      Me.ButtonCheckAll.Size = New System.Drawing.Size(72, 23)
      Me.ButtonCheckAll.TabIndex = 7
      Me.ButtonCheckAll.Text = "Check all"
      Me.ButtonCheckAll.UseVisualStyleBackColor = True
      '
      'ButtonRemove
      '
      Me.ButtonRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.ButtonRemove.Enabled = False
      Me.ButtonRemove.Location = New System.Drawing.Point(84, 269)
      Me.ButtonRemove.Name = "ButtonRemove"
      Me.ButtonRemove.Size = New System.Drawing.Size(72, 23)
      Me.ButtonRemove.TabIndex = 6
      Me.ButtonRemove.Text = "Remove"
      Me.ButtonRemove.UseVisualStyleBackColor = True
      '
      'ButtonAdd
      '
      Me.ButtonAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.ButtonAdd.Location = New System.Drawing.Point(6, 269)
      Me.ButtonAdd.Name = "ButtonAdd"
      Me.ButtonAdd.Size = New System.Drawing.Size(72, 23)
      Me.ButtonAdd.TabIndex = 5
      Me.ButtonAdd.Text = "Add ..."
      Me.ButtonAdd.UseVisualStyleBackColor = True
      '
      'CheckedListBoxRootSyncSources
      '
      Me.CheckedListBoxRootSyncSources.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
      Me.CheckedListBoxRootSyncSources.FormattingEnabled = True
      Me.CheckedListBoxRootSyncSources.Location = New System.Drawing.Point(6, 19)
      Me.CheckedListBoxRootSyncSources.Name = "CheckedListBoxRootSyncSources"
      Me.CheckedListBoxRootSyncSources.Size = New System.Drawing.Size(468, 244)
      Me.CheckedListBoxRootSyncSources.Sorted = True
      Me.CheckedListBoxRootSyncSources.TabIndex = 0
      '
      'ButtonSyncNow
      '
      Me.ButtonSyncNow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.ButtonSyncNow.Enabled = False
      Me.ButtonSyncNow.Location = New System.Drawing.Point(336, 356)
      Me.ButtonSyncNow.Name = "ButtonSyncNow"
      Me.ButtonSyncNow.Size = New System.Drawing.Size(72, 23)
      Me.ButtonSyncNow.TabIndex = 1
      Me.ButtonSyncNow.Text = "Sync now"
      Me.ButtonSyncNow.UseVisualStyleBackColor = True
      '
      'FolderBrowserDialogSource
      '
      Me.FolderBrowserDialogSource.Description = "Select the sync item soure."
      '
      'FolderBrowserDialogDestination
      '
      Me.FolderBrowserDialogDestination.Description = "Select the sync item destination."
      '
      'BackgroundWorker1
      '
      Me.BackgroundWorker1.WorkerReportsProgress = True
      Me.BackgroundWorker1.WorkerSupportsCancellation = True
      '
      'ButtonStop
      '
      Me.ButtonStop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.ButtonStop.Enabled = False
      Me.ButtonStop.Location = New System.Drawing.Point(414, 356)
      Me.ButtonStop.Name = "ButtonStop"
      Me.ButtonStop.Size = New System.Drawing.Size(72, 23)
      Me.ButtonStop.TabIndex = 2
      Me.ButtonStop.Text = "Stop"
      Me.ButtonStop.UseVisualStyleBackColor = True
      '
      'BackgroundWorker2
      '
      Me.BackgroundWorker2.WorkerReportsProgress = True
      Me.BackgroundWorker2.WorkerSupportsCancellation = True
      '
      'BackgroundWorker3
      '
      Me.BackgroundWorker3.WorkerReportsProgress = True
      Me.BackgroundWorker3.WorkerSupportsCancellation = True
      '
      'LinkLabelWWW
      '
      Me.LinkLabelWWW.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.LinkLabelWWW.AutoSize = True
      Me.LinkLabelWWW.Location = New System.Drawing.Point(12, 361)
      Me.LinkLabelWWW.Name = "LinkLabelWWW"
      Me.LinkLabelWWW.Size = New System.Drawing.Size(120, 13)
      Me.LinkLabelWWW.TabIndex = 4
      Me.LinkLabelWWW.TabStop = True
      Me.LinkLabelWWW.Text = "www.softwareauthor.example"
      '
      'FormMain
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.ClientSize = New System.Drawing.Size(504, 404)
      Me.Controls.Add(Me.LinkLabelWWW)
      Me.Controls.Add(Me.ButtonStop)
      Me.Controls.Add(Me.ButtonSyncNow)
      Me.Controls.Add(Me.GroupBoxRootSyncItems)
      Me.Controls.Add(Me.StatusStrip1)
      Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
      Me.Name = "FormMain"
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
      Me.Text = "CALTADEX File Sync 1.0.4"
      Me.StatusStrip1.ResumeLayout(False)
      Me.StatusStrip1.PerformLayout()
      Me.GroupBoxRootSyncItems.ResumeLayout(False)
      Me.GroupBoxRootSyncItems.PerformLayout()
      Me.ResumeLayout(False)
      Me.PerformLayout()

   End Sub
   Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
   Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
   Friend WithEvents GroupBoxRootSyncItems As System.Windows.Forms.GroupBox
   Friend WithEvents CheckedListBoxRootSyncSources As System.Windows.Forms.CheckedListBox
   Friend WithEvents ButtonAdd As System.Windows.Forms.Button
   Friend WithEvents ButtonCheckAll As System.Windows.Forms.Button
   Friend WithEvents ButtonRemove As System.Windows.Forms.Button
   Friend WithEvents ButtonUncheckAll As System.Windows.Forms.Button
   Friend WithEvents LabelDestination As System.Windows.Forms.Label
   Friend WithEvents ButtonBrowse As System.Windows.Forms.Button
   Friend WithEvents TextBoxDestination As System.Windows.Forms.TextBox
   Friend WithEvents ButtonOK As System.Windows.Forms.Button
   Friend WithEvents ButtonSyncNow As System.Windows.Forms.Button
   Friend WithEvents FolderBrowserDialogSource As System.Windows.Forms.FolderBrowserDialog
   Friend WithEvents FolderBrowserDialogDestination As System.Windows.Forms.FolderBrowserDialog
   Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
   Friend WithEvents ButtonStop As System.Windows.Forms.Button
   Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
   Friend WithEvents ToolStripProgressBar2 As System.Windows.Forms.ToolStripProgressBar
   Friend WithEvents BackgroundWorker2 As System.ComponentModel.BackgroundWorker
   Friend WithEvents BackgroundWorker3 As System.ComponentModel.BackgroundWorker
   Friend WithEvents ToolStripProgressBar3 As System.Windows.Forms.ToolStripProgressBar
   Friend WithEvents LinkLabelWWW As System.Windows.Forms.LinkLabel

End Class
