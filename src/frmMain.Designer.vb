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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.btnMessages = New System.Windows.Forms.ToolStripButton
        Me.btnGroups = New System.Windows.Forms.ToolStripButton
        Me.btnBonus = New System.Windows.Forms.ToolStripButton
        Me.btnSplit = New System.Windows.Forms.ToolStripButton
        Me.btnStepByStep = New System.Windows.Forms.ToolStripButton
        Me.btnIndexEditor = New System.Windows.Forms.ToolStripButton
        Me.lblMDDirPath = New System.Windows.Forms.Label
        Me.txtMDDirPath = New System.Windows.Forms.TextBox
        Me.lblUpdatedUpto = New System.Windows.Forms.Label
        Me.txtUpdatedUpto = New System.Windows.Forms.TextBox
        Me.cmdDownloadDataFromWeb = New System.Windows.Forms.Button
        Me.cmdRegistration = New System.Windows.Forms.Button
        Me.cmdRenewSubscription = New System.Windows.Forms.Button
        Me.lblSubscriptionExpiryDate = New System.Windows.Forms.Label
        Me.lblSubscriptionRenewalStatus = New System.Windows.Forms.Label
        Me.lblUpdationSubStatus = New System.Windows.Forms.Label
        Me.lblVersion = New System.Windows.Forms.Label
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnMessages, Me.btnGroups, Me.btnBonus, Me.btnSplit, Me.btnStepByStep, Me.btnIndexEditor})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(520, 25)
        '
        'btnMessages
        '
        Me.btnMessages.Name = "btnMessages"
        Me.btnMessages.Text = "Messages"
        '
        'btnGroups
        '
        Me.btnGroups.Name = "btnGroups"
        Me.btnGroups.Text = "Groups"
        '
        'btnBonus
        '
        Me.btnBonus.Name = "btnBonus"
        Me.btnBonus.Text = "Bonus"
        '
        'btnSplit
        '
        Me.btnSplit.Name = "btnSplit"
        Me.btnSplit.Text = "Split"
        '
        'btnStepByStep
        '
        Me.btnStepByStep.Name = "btnStepByStep"
        Me.btnStepByStep.Text = "Step by Step"
        '
        'btnIndexEditor
        '
        Me.btnIndexEditor.Name = "btnIndexEditor"
        Me.btnIndexEditor.Text = "Indices"
        '
        'lblMDDirPath
        '
        Me.lblMDDirPath.AutoSize = True
        Me.lblMDDirPath.Location = New System.Drawing.Point(12, 40)
        Me.lblMDDirPath.Name = "lblMDDirPath"
        Me.lblMDDirPath.Text = "Meta-Data Folder"
        '
        'txtMDDirPath
        '
        Me.txtMDDirPath.Location = New System.Drawing.Point(130, 37)
        Me.txtMDDirPath.Name = "txtMDDirPath"
        Me.txtMDDirPath.ReadOnly = True
        Me.txtMDDirPath.Size = New System.Drawing.Size(370, 20)
        '
        'lblUpdatedUpto
        '
        Me.lblUpdatedUpto.AutoSize = True
        Me.lblUpdatedUpto.Location = New System.Drawing.Point(12, 70)
        Me.lblUpdatedUpto.Name = "lblUpdatedUpto"
        Me.lblUpdatedUpto.Text = "Updated up to"
        '
        'txtUpdatedUpto
        '
        Me.txtUpdatedUpto.Location = New System.Drawing.Point(130, 67)
        Me.txtUpdatedUpto.Name = "txtUpdatedUpto"
        Me.txtUpdatedUpto.ReadOnly = True
        Me.txtUpdatedUpto.Size = New System.Drawing.Size(120, 20)
        '
        'cmdDownloadDataFromWeb
        '
        Me.cmdDownloadDataFromWeb.Location = New System.Drawing.Point(130, 100)
        Me.cmdDownloadDataFromWeb.Name = "cmdDownloadDataFromWeb"
        Me.cmdDownloadDataFromWeb.Size = New System.Drawing.Size(200, 30)
        Me.cmdDownloadDataFromWeb.Text = "Download Data From Web"
        '
        'cmdRegistration
        '
        Me.cmdRegistration.Location = New System.Drawing.Point(340, 100)
        Me.cmdRegistration.Name = "cmdRegistration"
        Me.cmdRegistration.Size = New System.Drawing.Size(160, 30)
        Me.cmdRegistration.Text = "Registration"
        '
        'cmdRenewSubscription
        '
        Me.cmdRenewSubscription.Location = New System.Drawing.Point(340, 140)
        Me.cmdRenewSubscription.Name = "cmdRenewSubscription"
        Me.cmdRenewSubscription.Size = New System.Drawing.Size(160, 30)
        Me.cmdRenewSubscription.Text = "Renew Subscription"
        Me.cmdRenewSubscription.Visible = False
        '
        'lblSubscriptionExpiryDate
        '
        Me.lblSubscriptionExpiryDate.AutoSize = True
        Me.lblSubscriptionExpiryDate.Location = New System.Drawing.Point(12, 180)
        Me.lblSubscriptionExpiryDate.Name = "lblSubscriptionExpiryDate"
        Me.lblSubscriptionExpiryDate.Visible = False
        '
        'lblSubscriptionRenewalStatus
        '
        Me.lblSubscriptionRenewalStatus.AutoSize = True
        Me.lblSubscriptionRenewalStatus.Location = New System.Drawing.Point(12, 148)
        Me.lblSubscriptionRenewalStatus.Name = "lblSubscriptionRenewalStatus"
        Me.lblSubscriptionRenewalStatus.Text = "Your Subscription has Expired"
        Me.lblSubscriptionRenewalStatus.Visible = False
        '
        'lblUpdationSubStatus
        '
        Me.lblUpdationSubStatus.AutoSize = True
        Me.lblUpdationSubStatus.Location = New System.Drawing.Point(12, 205)
        Me.lblUpdationSubStatus.Name = "lblUpdationSubStatus"
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Location = New System.Drawing.Point(400, 205)
        Me.lblVersion.Name = "lblVersion"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(520, 230)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblUpdationSubStatus)
        Me.Controls.Add(Me.lblSubscriptionRenewalStatus)
        Me.Controls.Add(Me.lblSubscriptionExpiryDate)
        Me.Controls.Add(Me.cmdRenewSubscription)
        Me.Controls.Add(Me.cmdRegistration)
        Me.Controls.Add(Me.cmdDownloadDataFromWeb)
        Me.Controls.Add(Me.txtUpdatedUpto)
        Me.Controls.Add(Me.lblUpdatedUpto)
        Me.Controls.Add(Me.txtMDDirPath)
        Me.Controls.Add(Me.lblMDDirPath)
        Me.Controls.Add(Me.ToolStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.Text = " Meta-Data®"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnMessages As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnGroups As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnBonus As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSplit As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnStepByStep As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnIndexEditor As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblMDDirPath As System.Windows.Forms.Label
    Friend WithEvents txtMDDirPath As System.Windows.Forms.TextBox
    Friend WithEvents lblUpdatedUpto As System.Windows.Forms.Label
    Friend WithEvents txtUpdatedUpto As System.Windows.Forms.TextBox
    Friend WithEvents cmdDownloadDataFromWeb As System.Windows.Forms.Button
    Friend WithEvents cmdRegistration As System.Windows.Forms.Button
    Friend WithEvents cmdRenewSubscription As System.Windows.Forms.Button
    Friend WithEvents lblSubscriptionExpiryDate As System.Windows.Forms.Label
    Friend WithEvents lblSubscriptionRenewalStatus As System.Windows.Forms.Label
    Friend WithEvents lblUpdationSubStatus As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
End Class
