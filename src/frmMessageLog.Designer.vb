<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMessageLog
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
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMessageLog))
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Status = New System.Windows.Forms.DataGridViewImageColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Subject = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MSGText = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VisitURL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PictureName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RTFName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IsRead = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdView = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.pctMailUnSeen = New System.Windows.Forms.PictureBox()
        Me.pctMailSeen = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlNothingToDisplay = New System.Windows.Forms.Panel()
        Me.cmdCheckForNew = New System.Windows.Forms.Button()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctMailUnSeen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctMailSeen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlNothingToDisplay.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeColumns = False
        Me.DataGridView1.AllowUserToResizeRows = False
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black
        Me.DataGridView1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle4
        Me.DataGridView1.BackgroundColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.ControlDark
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Status, Me.Column2, Me.Subject, Me.MSGText, Me.VisitURL, Me.PictureName, Me.RTFName, Me.IsRead, Me.UID})
        Me.DataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridView1.GridColor = System.Drawing.Color.LightGray
        Me.DataGridView1.Location = New System.Drawing.Point(12, 12)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.ControlDarkDark
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.RowHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DataGridView1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Size = New System.Drawing.Size(523, 201)
        Me.DataGridView1.TabIndex = 0
        '
        'Status
        '
        Me.Status.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Status.HeaderText = ""
        Me.Status.Name = "Status"
        Me.Status.ReadOnly = True
        Me.Status.Width = 30
        '
        'Column2
        '
        Me.Column2.HeaderText = "Date"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Subject
        '
        Me.Subject.HeaderText = "Subject"
        Me.Subject.Name = "Subject"
        Me.Subject.ReadOnly = True
        Me.Subject.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Subject.Width = 390
        '
        'MSGText
        '
        Me.MSGText.HeaderText = "MSGText"
        Me.MSGText.Name = "MSGText"
        Me.MSGText.ReadOnly = True
        Me.MSGText.Visible = False
        '
        'VisitURL
        '
        Me.VisitURL.HeaderText = "VisitURL"
        Me.VisitURL.Name = "VisitURL"
        Me.VisitURL.ReadOnly = True
        Me.VisitURL.Visible = False
        '
        'PictureName
        '
        Me.PictureName.HeaderText = "PictureName"
        Me.PictureName.Name = "PictureName"
        Me.PictureName.ReadOnly = True
        Me.PictureName.Visible = False
        '
        'RTFName
        '
        Me.RTFName.HeaderText = "RTFName"
        Me.RTFName.Name = "RTFName"
        Me.RTFName.ReadOnly = True
        Me.RTFName.Visible = False
        '
        'IsRead
        '
        Me.IsRead.HeaderText = "IsRead"
        Me.IsRead.Name = "IsRead"
        Me.IsRead.ReadOnly = True
        Me.IsRead.Visible = False
        '
        'UID
        '
        Me.UID.HeaderText = "UID"
        Me.UID.Name = "UID"
        Me.UID.ReadOnly = True
        Me.UID.Visible = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(447, 223)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(88, 25)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "Close"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdView
        '
        Me.cmdView.Location = New System.Drawing.Point(12, 223)
        Me.cmdView.Name = "cmdView"
        Me.cmdView.Size = New System.Drawing.Size(88, 25)
        Me.cmdView.TabIndex = 1
        Me.cmdView.Text = "View"
        Me.cmdView.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Location = New System.Drawing.Point(106, 223)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(88, 25)
        Me.cmdDelete.TabIndex = 2
        Me.cmdDelete.Text = "Delete"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'pctMailUnSeen
        '
        Me.pctMailUnSeen.BackgroundImage = CType(resources.GetObject("pctMailUnSeen.BackgroundImage"), System.Drawing.Image)
        Me.pctMailUnSeen.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pctMailUnSeen.Location = New System.Drawing.Point(401, 232)
        Me.pctMailUnSeen.Name = "pctMailUnSeen"
        Me.pctMailUnSeen.Size = New System.Drawing.Size(17, 16)
        Me.pctMailUnSeen.TabIndex = 6
        Me.pctMailUnSeen.TabStop = False
        Me.pctMailUnSeen.Visible = False
        '
        'pctMailSeen
        '
        Me.pctMailSeen.BackgroundImage = CType(resources.GetObject("pctMailSeen.BackgroundImage"), System.Drawing.Image)
        Me.pctMailSeen.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pctMailSeen.Location = New System.Drawing.Point(424, 232)
        Me.pctMailSeen.Name = "pctMailSeen"
        Me.pctMailSeen.Size = New System.Drawing.Size(17, 16)
        Me.pctMailSeen.TabIndex = 7
        Me.pctMailSeen.TabStop = False
        Me.pctMailSeen.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(189, 91)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(143, 16)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Nothing to Display..."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlNothingToDisplay
        '
        Me.pnlNothingToDisplay.BackColor = System.Drawing.Color.White
        Me.pnlNothingToDisplay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlNothingToDisplay.Controls.Add(Me.Label1)
        Me.pnlNothingToDisplay.Location = New System.Drawing.Point(12, 12)
        Me.pnlNothingToDisplay.Name = "pnlNothingToDisplay"
        Me.pnlNothingToDisplay.Size = New System.Drawing.Size(523, 201)
        Me.pnlNothingToDisplay.TabIndex = 10
        Me.pnlNothingToDisplay.Visible = False
        '
        'cmdCheckForNew
        '
        Me.cmdCheckForNew.Location = New System.Drawing.Point(200, 223)
        Me.cmdCheckForNew.Name = "cmdCheckForNew"
        Me.cmdCheckForNew.Size = New System.Drawing.Size(122, 25)
        Me.cmdCheckForNew.TabIndex = 3
        Me.cmdCheckForNew.Text = "Check for New"
        Me.cmdCheckForNew.UseVisualStyleBackColor = True
        '
        'frmMessageLog
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(547, 258)
        Me.Controls.Add(Me.cmdCheckForNew)
        Me.Controls.Add(Me.pctMailSeen)
        Me.Controls.Add(Me.pctMailUnSeen)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdView)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.pnlNothingToDisplay)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMessageLog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Messages from ELDELIN Solutions"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctMailUnSeen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctMailSeen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlNothingToDisplay.ResumeLayout(False)
        Me.pnlNothingToDisplay.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdView As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents pctMailUnSeen As System.Windows.Forms.PictureBox
    Friend WithEvents pctMailSeen As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlNothingToDisplay As System.Windows.Forms.Panel
    Friend WithEvents Status As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Subject As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MSGText As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VisitURL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PictureName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RTFName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IsRead As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents UID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmdCheckForNew As System.Windows.Forms.Button
End Class
