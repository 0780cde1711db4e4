<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.gbUserSets = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cbUserStringTypes = New System.Windows.Forms.ComboBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.bbnEditUserStrings = New System.Windows.Forms.Button()
        Me.bbnAddUserString = New System.Windows.Forms.Button()
        Me.bbnDeleteUserString = New System.Windows.Forms.Button()
        Me.lbUserStrings = New System.Windows.Forms.ListBox()
        Me.bbnSave = New System.Windows.Forms.Button()
        Me.bbnExit = New System.Windows.Forms.Button()
        Me.gbFFMPeg = New System.Windows.Forms.GroupBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cbStreamTypes = New System.Windows.Forms.ComboBox()
        Me.cbCommand = New System.Windows.Forms.CheckBox()
        Me.bbnEditOutputSet = New System.Windows.Forms.Button()
        Me.bbnNewOutputSet = New System.Windows.Forms.Button()
        Me.bbnDeleteOutputSet = New System.Windows.Forms.Button()
        Me.lbStream = New System.Windows.Forms.ListBox()
        Me.gbLayout = New System.Windows.Forms.GroupBox()
        Me.lbLayouts = New System.Windows.Forms.ListBox()
        Me.bbnAddLayout = New System.Windows.Forms.Button()
        Me.bbnDeleteLayouts = New System.Windows.Forms.Button()
        Me.bbnEditLayout = New System.Windows.Forms.Button()
        Me.gbPlay = New System.Windows.Forms.GroupBox()
        Me.bbnFavorite = New System.Windows.Forms.Button()
        Me.bbnRunWindows = New System.Windows.Forms.Button()
        Me.gbSubSet = New System.Windows.Forms.GroupBox()
        Me.cbShowItems = New System.Windows.Forms.ComboBox()
        Me.bbnOutput = New System.Windows.Forms.Button()
        Me.lbItems = New System.Windows.Forms.ListBox()
        Me.gbPlayTypes = New System.Windows.Forms.GroupBox()
        Me.rbFavorite = New System.Windows.Forms.RadioButton()
        Me.rbPlayList = New System.Windows.Forms.RadioButton()
        Me.rbFFMPeg = New System.Windows.Forms.RadioButton()
        Me.BBNFFMPegItem = New System.Windows.Forms.Button()
        Me.bbnUserSet = New System.Windows.Forms.Button()
        Me.bbnPlaylists = New System.Windows.Forms.Button()
        Me.bbnRunPlay = New System.Windows.Forms.Button()
        Me.bbnHelp = New System.Windows.Forms.Button()
        Me.gbUserSets.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.gbFFMPeg.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.gbLayout.SuspendLayout()
        Me.gbPlay.SuspendLayout()
        Me.gbSubSet.SuspendLayout()
        Me.gbPlayTypes.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbUserSets
        '
        Me.gbUserSets.Controls.Add(Me.GroupBox2)
        Me.gbUserSets.Controls.Add(Me.GroupBox6)
        Me.gbUserSets.Controls.Add(Me.bbnEditUserStrings)
        Me.gbUserSets.Controls.Add(Me.bbnAddUserString)
        Me.gbUserSets.Controls.Add(Me.bbnDeleteUserString)
        Me.gbUserSets.Controls.Add(Me.lbUserStrings)
        Me.gbUserSets.Location = New System.Drawing.Point(6, 74)
        Me.gbUserSets.Name = "gbUserSets"
        Me.gbUserSets.Size = New System.Drawing.Size(153, 339)
        Me.gbUserSets.TabIndex = 83
        Me.gbUserSets.TabStop = False
        Me.gbUserSets.Text = "User Data Sets"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cbUserStringTypes)
        Me.GroupBox2.Location = New System.Drawing.Point(72, 270)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(80, 39)
        Me.GroupBox2.TabIndex = 87
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Show"
        '
        'cbUserStringTypes
        '
        Me.cbUserStringTypes.FormattingEnabled = True
        Me.cbUserStringTypes.Location = New System.Drawing.Point(8, 14)
        Me.cbUserStringTypes.Name = "cbUserStringTypes"
        Me.cbUserStringTypes.Size = New System.Drawing.Size(70, 21)
        Me.cbUserStringTypes.TabIndex = 87
        '
        'GroupBox6
        '
        Me.GroupBox6.Location = New System.Drawing.Point(231, 7)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(73, 36)
        Me.GroupBox6.TabIndex = 85
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Select"
        '
        'bbnEditUserStrings
        '
        Me.bbnEditUserStrings.Location = New System.Drawing.Point(50, 310)
        Me.bbnEditUserStrings.Name = "bbnEditUserStrings"
        Me.bbnEditUserStrings.Size = New System.Drawing.Size(44, 26)
        Me.bbnEditUserStrings.TabIndex = 78
        Me.bbnEditUserStrings.Text = "Edit"
        Me.bbnEditUserStrings.UseVisualStyleBackColor = True
        '
        'bbnAddUserString
        '
        Me.bbnAddUserString.Location = New System.Drawing.Point(5, 310)
        Me.bbnAddUserString.Name = "bbnAddUserString"
        Me.bbnAddUserString.Size = New System.Drawing.Size(42, 26)
        Me.bbnAddUserString.TabIndex = 77
        Me.bbnAddUserString.Text = "Add"
        Me.bbnAddUserString.UseVisualStyleBackColor = True
        '
        'bbnDeleteUserString
        '
        Me.bbnDeleteUserString.Location = New System.Drawing.Point(97, 311)
        Me.bbnDeleteUserString.Name = "bbnDeleteUserString"
        Me.bbnDeleteUserString.Size = New System.Drawing.Size(50, 26)
        Me.bbnDeleteUserString.TabIndex = 76
        Me.bbnDeleteUserString.Text = "Delete"
        Me.bbnDeleteUserString.UseVisualStyleBackColor = True
        '
        'lbUserStrings
        '
        Me.lbUserStrings.FormattingEnabled = True
        Me.lbUserStrings.Location = New System.Drawing.Point(5, 17)
        Me.lbUserStrings.Name = "lbUserStrings"
        Me.lbUserStrings.Size = New System.Drawing.Size(146, 251)
        Me.lbUserStrings.TabIndex = 39
        '
        'bbnSave
        '
        Me.bbnSave.Enabled = False
        Me.bbnSave.Location = New System.Drawing.Point(59, 417)
        Me.bbnSave.Name = "bbnSave"
        Me.bbnSave.Size = New System.Drawing.Size(42, 26)
        Me.bbnSave.TabIndex = 87
        Me.bbnSave.Text = "Save"
        Me.bbnSave.UseVisualStyleBackColor = True
        '
        'bbnExit
        '
        Me.bbnExit.Location = New System.Drawing.Point(107, 417)
        Me.bbnExit.Name = "bbnExit"
        Me.bbnExit.Size = New System.Drawing.Size(46, 26)
        Me.bbnExit.TabIndex = 86
        Me.bbnExit.Text = "Done"
        Me.bbnExit.UseVisualStyleBackColor = True
        '
        'gbFFMPeg
        '
        Me.gbFFMPeg.Controls.Add(Me.GroupBox1)
        Me.gbFFMPeg.Controls.Add(Me.cbCommand)
        Me.gbFFMPeg.Controls.Add(Me.bbnEditOutputSet)
        Me.gbFFMPeg.Controls.Add(Me.bbnNewOutputSet)
        Me.gbFFMPeg.Controls.Add(Me.bbnDeleteOutputSet)
        Me.gbFFMPeg.Controls.Add(Me.lbStream)
        Me.gbFFMPeg.Location = New System.Drawing.Point(6, 74)
        Me.gbFFMPeg.Name = "gbFFMPeg"
        Me.gbFFMPeg.Size = New System.Drawing.Size(153, 339)
        Me.gbFFMPeg.TabIndex = 84
        Me.gbFFMPeg.TabStop = False
        Me.gbFFMPeg.Text = "Scripts"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbStreamTypes)
        Me.GroupBox1.Location = New System.Drawing.Point(61, 270)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(91, 39)
        Me.GroupBox1.TabIndex = 87
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Show"
        '
        'cbStreamTypes
        '
        Me.cbStreamTypes.FormattingEnabled = True
        Me.cbStreamTypes.Location = New System.Drawing.Point(3, 14)
        Me.cbStreamTypes.Name = "cbStreamTypes"
        Me.cbStreamTypes.Size = New System.Drawing.Size(87, 21)
        Me.cbStreamTypes.TabIndex = 1
        '
        'cbCommand
        '
        Me.cbCommand.AutoSize = True
        Me.cbCommand.Location = New System.Drawing.Point(31, 208)
        Me.cbCommand.Name = "cbCommand"
        Me.cbCommand.Size = New System.Drawing.Size(64, 17)
        Me.cbCommand.TabIndex = 86
        Me.cbCommand.Text = "Use List"
        Me.cbCommand.UseVisualStyleBackColor = True
        Me.cbCommand.Visible = False
        '
        'bbnEditOutputSet
        '
        Me.bbnEditOutputSet.Location = New System.Drawing.Point(51, 311)
        Me.bbnEditOutputSet.Name = "bbnEditOutputSet"
        Me.bbnEditOutputSet.Size = New System.Drawing.Size(38, 26)
        Me.bbnEditOutputSet.TabIndex = 85
        Me.bbnEditOutputSet.Text = "Edit"
        Me.bbnEditOutputSet.UseVisualStyleBackColor = True
        '
        'bbnNewOutputSet
        '
        Me.bbnNewOutputSet.Location = New System.Drawing.Point(5, 311)
        Me.bbnNewOutputSet.Name = "bbnNewOutputSet"
        Me.bbnNewOutputSet.Size = New System.Drawing.Size(42, 26)
        Me.bbnNewOutputSet.TabIndex = 84
        Me.bbnNewOutputSet.Text = "Add"
        Me.bbnNewOutputSet.UseVisualStyleBackColor = True
        '
        'bbnDeleteOutputSet
        '
        Me.bbnDeleteOutputSet.Location = New System.Drawing.Point(93, 311)
        Me.bbnDeleteOutputSet.Name = "bbnDeleteOutputSet"
        Me.bbnDeleteOutputSet.Size = New System.Drawing.Size(50, 26)
        Me.bbnDeleteOutputSet.TabIndex = 83
        Me.bbnDeleteOutputSet.Text = "Delete"
        Me.bbnDeleteOutputSet.UseVisualStyleBackColor = True
        '
        'lbStream
        '
        Me.lbStream.FormattingEnabled = True
        Me.lbStream.Location = New System.Drawing.Point(8, 15)
        Me.lbStream.Name = "lbStream"
        Me.lbStream.Size = New System.Drawing.Size(142, 251)
        Me.lbStream.TabIndex = 82
        '
        'gbLayout
        '
        Me.gbLayout.BackColor = System.Drawing.SystemColors.Control
        Me.gbLayout.Controls.Add(Me.lbLayouts)
        Me.gbLayout.Controls.Add(Me.bbnAddLayout)
        Me.gbLayout.Controls.Add(Me.bbnDeleteLayouts)
        Me.gbLayout.Controls.Add(Me.bbnEditLayout)
        Me.gbLayout.Location = New System.Drawing.Point(6, 74)
        Me.gbLayout.Name = "gbLayout"
        Me.gbLayout.Size = New System.Drawing.Size(157, 339)
        Me.gbLayout.TabIndex = 92
        Me.gbLayout.TabStop = False
        Me.gbLayout.Text = "LayOuts"
        '
        'lbLayouts
        '
        Me.lbLayouts.FormattingEnabled = True
        Me.lbLayouts.Location = New System.Drawing.Point(5, 15)
        Me.lbLayouts.Name = "lbLayouts"
        Me.lbLayouts.Size = New System.Drawing.Size(141, 277)
        Me.lbLayouts.TabIndex = 95
        '
        'bbnAddLayout
        '
        Me.bbnAddLayout.Location = New System.Drawing.Point(6, 307)
        Me.bbnAddLayout.Name = "bbnAddLayout"
        Me.bbnAddLayout.Size = New System.Drawing.Size(41, 26)
        Me.bbnAddLayout.TabIndex = 91
        Me.bbnAddLayout.Text = "Add"
        Me.bbnAddLayout.UseVisualStyleBackColor = True
        '
        'bbnDeleteLayouts
        '
        Me.bbnDeleteLayouts.Location = New System.Drawing.Point(97, 307)
        Me.bbnDeleteLayouts.Name = "bbnDeleteLayouts"
        Me.bbnDeleteLayouts.Size = New System.Drawing.Size(50, 26)
        Me.bbnDeleteLayouts.TabIndex = 87
        Me.bbnDeleteLayouts.Text = "Delete"
        Me.bbnDeleteLayouts.UseVisualStyleBackColor = True
        '
        'bbnEditLayout
        '
        Me.bbnEditLayout.Location = New System.Drawing.Point(49, 307)
        Me.bbnEditLayout.Name = "bbnEditLayout"
        Me.bbnEditLayout.Size = New System.Drawing.Size(46, 26)
        Me.bbnEditLayout.TabIndex = 88
        Me.bbnEditLayout.Text = "Edit"
        Me.bbnEditLayout.UseVisualStyleBackColor = True
        '
        'gbPlay
        '
        Me.gbPlay.Controls.Add(Me.bbnFavorite)
        Me.gbPlay.Controls.Add(Me.bbnRunWindows)
        Me.gbPlay.Controls.Add(Me.gbSubSet)
        Me.gbPlay.Controls.Add(Me.bbnOutput)
        Me.gbPlay.Controls.Add(Me.lbItems)
        Me.gbPlay.Controls.Add(Me.gbPlayTypes)
        Me.gbPlay.Location = New System.Drawing.Point(6, 74)
        Me.gbPlay.Name = "gbPlay"
        Me.gbPlay.Size = New System.Drawing.Size(159, 339)
        Me.gbPlay.TabIndex = 93
        Me.gbPlay.TabStop = False
        Me.gbPlay.Text = "Run/Play"
        '
        'bbnFavorite
        '
        Me.bbnFavorite.Location = New System.Drawing.Point(9, 218)
        Me.bbnFavorite.Name = "bbnFavorite"
        Me.bbnFavorite.Size = New System.Drawing.Size(96, 26)
        Me.bbnFavorite.TabIndex = 90
        Me.bbnFavorite.Text = "Make Favorite"
        Me.bbnFavorite.UseVisualStyleBackColor = True
        '
        'bbnRunWindows
        '
        Me.bbnRunWindows.Location = New System.Drawing.Point(77, 290)
        Me.bbnRunWindows.Name = "bbnRunWindows"
        Me.bbnRunWindows.Size = New System.Drawing.Size(80, 23)
        Me.bbnRunWindows.TabIndex = 93
        Me.bbnRunWindows.Text = "Show Layout"
        Me.bbnRunWindows.UseVisualStyleBackColor = True
        '
        'gbSubSet
        '
        Me.gbSubSet.Controls.Add(Me.cbShowItems)
        Me.gbSubSet.Location = New System.Drawing.Point(77, 250)
        Me.gbSubSet.Name = "gbSubSet"
        Me.gbSubSet.Size = New System.Drawing.Size(82, 45)
        Me.gbSubSet.TabIndex = 92
        Me.gbSubSet.TabStop = False
        Me.gbSubSet.Text = "Show"
        '
        'cbShowItems
        '
        Me.cbShowItems.FormattingEnabled = True
        Me.cbShowItems.Location = New System.Drawing.Point(2, 15)
        Me.cbShowItems.Name = "cbShowItems"
        Me.cbShowItems.Size = New System.Drawing.Size(74, 21)
        Me.cbShowItems.TabIndex = 0
        '
        'bbnOutput
        '
        Me.bbnOutput.Location = New System.Drawing.Point(77, 315)
        Me.bbnOutput.Name = "bbnOutput"
        Me.bbnOutput.Size = New System.Drawing.Size(80, 22)
        Me.bbnOutput.TabIndex = 89
        Me.bbnOutput.Text = "Run Item"
        Me.bbnOutput.UseVisualStyleBackColor = True
        '
        'lbItems
        '
        Me.lbItems.FormattingEnabled = True
        Me.lbItems.Location = New System.Drawing.Point(6, 13)
        Me.lbItems.Name = "lbItems"
        Me.lbItems.Size = New System.Drawing.Size(147, 199)
        Me.lbItems.TabIndex = 1
        '
        'gbPlayTypes
        '
        Me.gbPlayTypes.Controls.Add(Me.rbFavorite)
        Me.gbPlayTypes.Controls.Add(Me.rbPlayList)
        Me.gbPlayTypes.Controls.Add(Me.rbFFMPeg)
        Me.gbPlayTypes.Location = New System.Drawing.Point(2, 247)
        Me.gbPlayTypes.Name = "gbPlayTypes"
        Me.gbPlayTypes.Size = New System.Drawing.Size(76, 76)
        Me.gbPlayTypes.TabIndex = 0
        Me.gbPlayTypes.TabStop = False
        Me.gbPlayTypes.Text = "Item Type"
        '
        'rbFavorite
        '
        Me.rbFavorite.AutoSize = True
        Me.rbFavorite.Location = New System.Drawing.Point(6, 19)
        Me.rbFavorite.Name = "rbFavorite"
        Me.rbFavorite.Size = New System.Drawing.Size(68, 17)
        Me.rbFavorite.TabIndex = 4
        Me.rbFavorite.TabStop = True
        Me.rbFavorite.Text = "Favorites"
        Me.rbFavorite.UseVisualStyleBackColor = True
        '
        'rbPlayList
        '
        Me.rbPlayList.AutoSize = True
        Me.rbPlayList.Location = New System.Drawing.Point(7, 61)
        Me.rbPlayList.Name = "rbPlayList"
        Me.rbPlayList.Size = New System.Drawing.Size(57, 17)
        Me.rbPlayList.TabIndex = 1
        Me.rbPlayList.TabStop = True
        Me.rbPlayList.Text = "Playlist"
        Me.rbPlayList.UseVisualStyleBackColor = True
        '
        'rbFFMPeg
        '
        Me.rbFFMPeg.AutoSize = True
        Me.rbFFMPeg.Location = New System.Drawing.Point(7, 40)
        Me.rbFFMPeg.Name = "rbFFMPeg"
        Me.rbFFMPeg.Size = New System.Drawing.Size(52, 17)
        Me.rbFFMPeg.TabIndex = 0
        Me.rbFFMPeg.TabStop = True
        Me.rbFFMPeg.Text = "Script"
        Me.rbFFMPeg.UseVisualStyleBackColor = True
        '
        'BBNFFMPegItem
        '
        Me.BBNFFMPegItem.Enabled = False
        Me.BBNFFMPegItem.Location = New System.Drawing.Point(88, 12)
        Me.BBNFFMPegItem.Name = "BBNFFMPegItem"
        Me.BBNFFMPegItem.Size = New System.Drawing.Size(71, 24)
        Me.BBNFFMPegItem.TabIndex = 88
        Me.BBNFFMPegItem.Text = "Scripts"
        Me.BBNFFMPegItem.UseVisualStyleBackColor = True
        '
        'bbnUserSet
        '
        Me.bbnUserSet.Enabled = False
        Me.bbnUserSet.Location = New System.Drawing.Point(87, 42)
        Me.bbnUserSet.Name = "bbnUserSet"
        Me.bbnUserSet.Size = New System.Drawing.Size(71, 24)
        Me.bbnUserSet.TabIndex = 89
        Me.bbnUserSet.Text = "User Data Set"
        Me.bbnUserSet.UseVisualStyleBackColor = True
        '
        'bbnPlaylists
        '
        Me.bbnPlaylists.Enabled = False
        Me.bbnPlaylists.Location = New System.Drawing.Point(6, 40)
        Me.bbnPlaylists.Name = "bbnPlaylists"
        Me.bbnPlaylists.Size = New System.Drawing.Size(71, 24)
        Me.bbnPlaylists.TabIndex = 90
        Me.bbnPlaylists.Text = "Playlists"
        Me.bbnPlaylists.UseVisualStyleBackColor = True
        '
        'bbnRunPlay
        '
        Me.bbnRunPlay.Enabled = False
        Me.bbnRunPlay.Location = New System.Drawing.Point(6, 10)
        Me.bbnRunPlay.Name = "bbnRunPlay"
        Me.bbnRunPlay.Size = New System.Drawing.Size(71, 24)
        Me.bbnRunPlay.TabIndex = 93
        Me.bbnRunPlay.Text = "Run/Play"
        Me.bbnRunPlay.UseVisualStyleBackColor = True
        '
        'bbnHelp
        '
        Me.bbnHelp.Location = New System.Drawing.Point(11, 417)
        Me.bbnHelp.Name = "bbnHelp"
        Me.bbnHelp.Size = New System.Drawing.Size(41, 26)
        Me.bbnHelp.TabIndex = 94
        Me.bbnHelp.Text = "Help"
        Me.bbnHelp.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(170, 445)
        Me.Controls.Add(Me.gbPlay)
        Me.Controls.Add(Me.gbUserSets)
        Me.Controls.Add(Me.gbFFMPeg)
        Me.Controls.Add(Me.bbnHelp)
        Me.Controls.Add(Me.bbnRunPlay)
        Me.Controls.Add(Me.bbnPlaylists)
        Me.Controls.Add(Me.gbLayout)
        Me.Controls.Add(Me.bbnUserSet)
        Me.Controls.Add(Me.BBNFFMPegItem)
        Me.Controls.Add(Me.bbnExit)
        Me.Controls.Add(Me.bbnSave)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "BRAMEZA Control"
        Me.gbUserSets.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.gbFFMPeg.ResumeLayout(False)
        Me.gbFFMPeg.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.gbLayout.ResumeLayout(False)
        Me.gbPlay.ResumeLayout(False)
        Me.gbSubSet.ResumeLayout(False)
        Me.gbPlayTypes.ResumeLayout(False)
        Me.gbPlayTypes.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents gbUserSets As GroupBox
    Friend WithEvents bbnExit As Button
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents bbnEditUserStrings As Button
    Friend WithEvents bbnAddUserString As Button
    Friend WithEvents bbnDeleteUserString As Button
    Friend WithEvents lbUserStrings As ListBox
    Friend WithEvents bbnSave As Button
    Friend WithEvents gbFFMPeg As GroupBox
    Friend WithEvents BBNFFMPegItem As Button
    Friend WithEvents bbnUserSet As Button
    Friend WithEvents bbnPlaylists As Button
    Friend WithEvents cbCommand As CheckBox
    Friend WithEvents bbnEditOutputSet As Button
    Friend WithEvents bbnNewOutputSet As Button
    Friend WithEvents bbnDeleteOutputSet As Button
    Friend WithEvents lbStream As ListBox
    Friend WithEvents gbLayout As GroupBox
    Friend WithEvents gbPlay As GroupBox
    Friend WithEvents bbnRunPlay As Button
    Friend WithEvents bbnOutput As Button
    Friend WithEvents lbItems As ListBox
    Friend WithEvents gbPlayTypes As GroupBox
    Friend WithEvents rbPlayList As RadioButton
    Friend WithEvents rbFFMPeg As RadioButton
    Friend WithEvents rbFavorite As RadioButton
    Friend WithEvents bbnFavorite As Button
    Friend WithEvents bbnDeleteLayouts As Button
    Friend WithEvents bbnEditLayout As Button
    Friend WithEvents bbnAddLayout As Button
    Friend WithEvents gbSubSet As GroupBox
    Friend WithEvents cbShowItems As ComboBox
    Friend WithEvents bbnRunWindows As Button
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents lbLayouts As ListBox
    Friend WithEvents bbnHelp As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents cbUserStringTypes As ComboBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents cbStreamTypes As ComboBox
End Class
