<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmListSelect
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
        Me.bbnEdit = New System.Windows.Forms.Button()
        Me.bbnAdd = New System.Windows.Forms.Button()
        Me.bbnDefine = New System.Windows.Forms.Button()
        Me.bbnSave = New System.Windows.Forms.Button()
        Me.bbnCancel = New System.Windows.Forms.Button()
        Me.lbData = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'bbnEdit
        '
        Me.bbnEdit.Enabled = False
        Me.bbnEdit.Location = New System.Drawing.Point(210, 92)
        Me.bbnEdit.Name = "bbnEdit"
        Me.bbnEdit.Size = New System.Drawing.Size(59, 30)
        Me.bbnEdit.TabIndex = 11
        Me.bbnEdit.Text = "Edit Item"
        Me.bbnEdit.UseVisualStyleBackColor = True
        '
        'bbnAdd
        '
        Me.bbnAdd.Location = New System.Drawing.Point(210, 56)
        Me.bbnAdd.Name = "bbnAdd"
        Me.bbnAdd.Size = New System.Drawing.Size(59, 30)
        Me.bbnAdd.TabIndex = 10
        Me.bbnAdd.Text = "Add Item"
        Me.bbnAdd.UseVisualStyleBackColor = True
        '
        'bbnDefine
        '
        Me.bbnDefine.Location = New System.Drawing.Point(212, 2)
        Me.bbnDefine.Name = "bbnDefine"
        Me.bbnDefine.Size = New System.Drawing.Size(59, 30)
        Me.bbnDefine.TabIndex = 9
        Me.bbnDefine.Text = "Help"
        Me.bbnDefine.UseVisualStyleBackColor = True
        '
        'bbnSave
        '
        Me.bbnSave.Enabled = False
        Me.bbnSave.Location = New System.Drawing.Point(212, 213)
        Me.bbnSave.Name = "bbnSave"
        Me.bbnSave.Size = New System.Drawing.Size(59, 27)
        Me.bbnSave.TabIndex = 8
        Me.bbnSave.Text = "Select"
        Me.bbnSave.UseVisualStyleBackColor = True
        '
        'bbnCancel
        '
        Me.bbnCancel.Location = New System.Drawing.Point(212, 177)
        Me.bbnCancel.Name = "bbnCancel"
        Me.bbnCancel.Size = New System.Drawing.Size(59, 30)
        Me.bbnCancel.TabIndex = 7
        Me.bbnCancel.Text = "Cancel"
        Me.bbnCancel.UseVisualStyleBackColor = True
        '
        'lbData
        '
        Me.lbData.FormattingEnabled = True
        Me.lbData.Location = New System.Drawing.Point(3, 2)
        Me.lbData.Name = "lbData"
        Me.lbData.Size = New System.Drawing.Size(201, 238)
        Me.lbData.TabIndex = 6
        '
        'frmListSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 250)
        Me.Controls.Add(Me.bbnEdit)
        Me.Controls.Add(Me.bbnAdd)
        Me.Controls.Add(Me.bbnDefine)
        Me.Controls.Add(Me.bbnSave)
        Me.Controls.Add(Me.bbnCancel)
        Me.Controls.Add(Me.lbData)
        Me.Name = "frmListSelect"
        Me.Text = "Form1"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents bbnEdit As Button
    Friend WithEvents bbnAdd As Button
    Friend WithEvents bbnDefine As Button
    Friend WithEvents bbnSave As Button
    Friend WithEvents bbnCancel As Button
    Friend WithEvents lbData As ListBox
End Class
