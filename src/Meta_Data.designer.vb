<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Meta_Data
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
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.lstNIFTYFolder = New System.Windows.Forms.ListBox
        Me.lstNIFTYList = New System.Windows.Forms.ListBox
        Me.Button4 = New System.Windows.Forms.Button
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.lstMoveFromNIFTY = New System.Windows.Forms.ListBox
        Me.lstMoveToNIFTY = New System.Windows.Forms.ListBox
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button6 = New System.Windows.Forms.Button
        Me.Button7 = New System.Windows.Forms.Button
        Me.Button8 = New System.Windows.Forms.Button
        Me.lstNotDownloadedDates = New System.Windows.Forms.ListBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lstSymbolsNotUpdated = New System.Windows.Forms.ListBox
        Me.Button9 = New System.Windows.Forms.Button
        Me.lstToBeDeleted = New System.Windows.Forms.ListBox
        Me.lstIndicesNOTDownloaded = New System.Windows.Forms.ListBox
        Me.lstListFilesNOTDownloaded = New System.Windows.Forms.ListBox
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(14, 12)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(549, 30)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Get Equity/NIFTY List Files"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 81)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Label1"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(15, 127)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(549, 30)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "Move Securities To and From NIFTY Folder"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(14, 289)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(549, 30)
        Me.Button3.TabIndex = 3
        Me.Button3.Text = "Delete Downloaded Files"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'lstNIFTYFolder
        '
        Me.lstNIFTYFolder.FormattingEnabled = True
        Me.lstNIFTYFolder.ItemHeight = 16
        Me.lstNIFTYFolder.Location = New System.Drawing.Point(15, 163)
        Me.lstNIFTYFolder.Name = "lstNIFTYFolder"
        Me.lstNIFTYFolder.Size = New System.Drawing.Size(131, 84)
        Me.lstNIFTYFolder.Sorted = True
        Me.lstNIFTYFolder.TabIndex = 4
        '
        'lstNIFTYList
        '
        Me.lstNIFTYList.FormattingEnabled = True
        Me.lstNIFTYList.ItemHeight = 16
        Me.lstNIFTYList.Location = New System.Drawing.Point(154, 163)
        Me.lstNIFTYList.Name = "lstNIFTYList"
        Me.lstNIFTYList.Size = New System.Drawing.Size(131, 84)
        Me.lstNIFTYList.Sorted = True
        Me.lstNIFTYList.TabIndex = 5
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(14, 48)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(549, 30)
        Me.Button4.TabIndex = 6
        Me.Button4.Text = "Change Symbol/Name"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(223, 104)
        Me.ProgressBar1.MarqueeAnimationSpeed = 25
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(130, 17)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar1.TabIndex = 7
        '
        'lstMoveFromNIFTY
        '
        Me.lstMoveFromNIFTY.FormattingEnabled = True
        Me.lstMoveFromNIFTY.ItemHeight = 16
        Me.lstMoveFromNIFTY.Location = New System.Drawing.Point(293, 163)
        Me.lstMoveFromNIFTY.Name = "lstMoveFromNIFTY"
        Me.lstMoveFromNIFTY.Size = New System.Drawing.Size(131, 84)
        Me.lstMoveFromNIFTY.TabIndex = 9
        '
        'lstMoveToNIFTY
        '
        Me.lstMoveToNIFTY.FormattingEnabled = True
        Me.lstMoveToNIFTY.ItemHeight = 16
        Me.lstMoveToNIFTY.Location = New System.Drawing.Point(432, 163)
        Me.lstMoveToNIFTY.Name = "lstMoveToNIFTY"
        Me.lstMoveToNIFTY.Size = New System.Drawing.Size(131, 84)
        Me.lstMoveToNIFTY.TabIndex = 10
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(14, 253)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(549, 30)
        Me.Button5.TabIndex = 11
        Me.Button5.Text = "Check for and Create NEW Security"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(14, 340)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(549, 30)
        Me.Button6.TabIndex = 12
        Me.Button6.Text = "Download and Update INDICES"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(14, 376)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(549, 30)
        Me.Button7.TabIndex = 13
        Me.Button7.Text = "Download CM Files From Last Updation Date till Today"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(14, 450)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(549, 30)
        Me.Button8.TabIndex = 14
        Me.Button8.Text = "Update Meta-Date Files with CM Files"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'lstNotDownloadedDates
        '
        Me.lstNotDownloadedDates.FormattingEnabled = True
        Me.lstNotDownloadedDates.ItemHeight = 16
        Me.lstNotDownloadedDates.Location = New System.Drawing.Point(15, 376)
        Me.lstNotDownloadedDates.Name = "lstNotDownloadedDates"
        Me.lstNotDownloadedDates.Size = New System.Drawing.Size(109, 68)
        Me.lstNotDownloadedDates.Sorted = True
        Me.lstNotDownloadedDates.TabIndex = 15
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 491)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 16)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Label2"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(191, 489)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(50, 16)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Label3"
        '
        'lstSymbolsNotUpdated
        '
        Me.lstSymbolsNotUpdated.FormattingEnabled = True
        Me.lstSymbolsNotUpdated.ItemHeight = 16
        Me.lstSymbolsNotUpdated.Location = New System.Drawing.Point(432, 418)
        Me.lstSymbolsNotUpdated.Name = "lstSymbolsNotUpdated"
        Me.lstSymbolsNotUpdated.Size = New System.Drawing.Size(130, 100)
        Me.lstSymbolsNotUpdated.Sorted = True
        Me.lstSymbolsNotUpdated.TabIndex = 18
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(379, 85)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(182, 35)
        Me.Button9.TabIndex = 19
        Me.Button9.Text = "Button9"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'lstToBeDeleted
        '
        Me.lstToBeDeleted.FormattingEnabled = True
        Me.lstToBeDeleted.ItemHeight = 16
        Me.lstToBeDeleted.Location = New System.Drawing.Point(240, 207)
        Me.lstToBeDeleted.Name = "lstToBeDeleted"
        Me.lstToBeDeleted.Size = New System.Drawing.Size(339, 52)
        Me.lstToBeDeleted.TabIndex = 20
        '
        'lstIndicesNOTDownloaded
        '
        Me.lstIndicesNOTDownloaded.FormattingEnabled = True
        Me.lstIndicesNOTDownloaded.ItemHeight = 16
        Me.lstIndicesNOTDownloaded.Location = New System.Drawing.Point(427, 261)
        Me.lstIndicesNOTDownloaded.Name = "lstIndicesNOTDownloaded"
        Me.lstIndicesNOTDownloaded.Size = New System.Drawing.Size(152, 116)
        Me.lstIndicesNOTDownloaded.TabIndex = 21
        '
        'lstListFilesNOTDownloaded
        '
        Me.lstListFilesNOTDownloaded.FormattingEnabled = True
        Me.lstListFilesNOTDownloaded.ItemHeight = 16
        Me.lstListFilesNOTDownloaded.Location = New System.Drawing.Point(-4, 6)
        Me.lstListFilesNOTDownloaded.Name = "lstListFilesNOTDownloaded"
        Me.lstListFilesNOTDownloaded.Size = New System.Drawing.Size(192, 52)
        Me.lstListFilesNOTDownloaded.TabIndex = 22
        '
        'Meta_Data
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(578, 529)
        Me.Controls.Add(Me.lstListFilesNOTDownloaded)
        Me.Controls.Add(Me.lstIndicesNOTDownloaded)
        Me.Controls.Add(Me.lstToBeDeleted)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.lstSymbolsNotUpdated)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lstNotDownloadedDates)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.lstMoveToNIFTY)
        Me.Controls.Add(Me.lstMoveFromNIFTY)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.lstNIFTYList)
        Me.Controls.Add(Me.lstNIFTYFolder)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button1)
        Me.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "Meta_Data"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Meta_Data"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents lstNIFTYFolder As System.Windows.Forms.ListBox
    Friend WithEvents lstNIFTYList As System.Windows.Forms.ListBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lstMoveFromNIFTY As System.Windows.Forms.ListBox
    Friend WithEvents lstMoveToNIFTY As System.Windows.Forms.ListBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents lstNotDownloadedDates As System.Windows.Forms.ListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lstSymbolsNotUpdated As System.Windows.Forms.ListBox
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents lstToBeDeleted As System.Windows.Forms.ListBox
    Friend WithEvents lstIndicesNOTDownloaded As System.Windows.Forms.ListBox
    Friend WithEvents lstListFilesNOTDownloaded As System.Windows.Forms.ListBox
End Class
