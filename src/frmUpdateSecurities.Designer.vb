<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpdateSecurities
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUpdateSecurities))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblCenter = New System.Windows.Forms.Label()
        Me.lblSub = New System.Windows.Forms.Label()
        Me.lblMain = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.pnlNSE = New System.Windows.Forms.Panel()
        Me.pnlComputer = New System.Windows.Forms.Panel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.pnlDataBase = New System.Windows.Forms.Panel()
        Me.Inet1 = New AxInetCtlsObjects.AxInet()
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.pctRoll = New System.Windows.Forms.PictureBox()
        Me.pctMove = New System.Windows.Forms.PictureBox()
        Me.Panel1.SuspendLayout()
        CType(Me.Inet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctRoll, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctMove, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lblCenter)
        Me.Panel1.Controls.Add(Me.lblSub)
        Me.Panel1.Controls.Add(Me.lblMain)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Location = New System.Drawing.Point(-1, 107)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(457, 71)
        Me.Panel1.TabIndex = 16
        Me.Panel1.UseWaitCursor = True
        '
        'lblCenter
        '
        Me.lblCenter.Location = New System.Drawing.Point(10, 19)
        Me.lblCenter.Name = "lblCenter"
        Me.lblCenter.Size = New System.Drawing.Size(434, 23)
        Me.lblCenter.TabIndex = 16
        Me.lblCenter.Text = "Downloading NSE EOD Data. Please wait...."
        Me.lblCenter.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblCenter.UseWaitCursor = True
        Me.lblCenter.Visible = False
        '
        'lblSub
        '
        Me.lblSub.Location = New System.Drawing.Point(10, 31)
        Me.lblSub.Name = "lblSub"
        Me.lblSub.Size = New System.Drawing.Size(434, 23)
        Me.lblSub.TabIndex = 15
        Me.lblSub.Text = "Downloading Meta-Data® Database. Please wait...."
        Me.lblSub.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblSub.UseWaitCursor = True
        Me.lblSub.Visible = False
        '
        'lblMain
        '
        Me.lblMain.Location = New System.Drawing.Point(10, 7)
        Me.lblMain.Name = "lblMain"
        Me.lblMain.Size = New System.Drawing.Size(434, 23)
        Me.lblMain.TabIndex = 14
        Me.lblMain.Text = "Downloading Meta-Data® Database. Please wait...."
        Me.lblMain.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblMain.UseWaitCursor = True
        Me.lblMain.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(4, -4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(446, 61)
        Me.GroupBox1.TabIndex = 17
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.UseWaitCursor = True
        '
        'pnlNSE
        '
        Me.pnlNSE.BackgroundImage = CType(resources.GetObject("pnlNSE.BackgroundImage"), System.Drawing.Image)
        Me.pnlNSE.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.pnlNSE.Location = New System.Drawing.Point(93, 29)
        Me.pnlNSE.Name = "pnlNSE"
        Me.pnlNSE.Size = New System.Drawing.Size(48, 51)
        Me.pnlNSE.TabIndex = 18
        Me.pnlNSE.UseWaitCursor = True
        '
        'pnlComputer
        '
        Me.pnlComputer.BackgroundImage = CType(resources.GetObject("pnlComputer.BackgroundImage"), System.Drawing.Image)
        Me.pnlComputer.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlComputer.Location = New System.Drawing.Point(308, 32)
        Me.pnlComputer.Name = "pnlComputer"
        Me.pnlComputer.Size = New System.Drawing.Size(48, 53)
        Me.pnlComputer.TabIndex = 21
        Me.pnlComputer.UseWaitCursor = True
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'Timer2
        '
        Me.Timer2.Enabled = True
        '
        'pnlDataBase
        '
        Me.pnlDataBase.BackgroundImage = CType(resources.GetObject("pnlDataBase.BackgroundImage"), System.Drawing.Image)
        Me.pnlDataBase.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnlDataBase.Location = New System.Drawing.Point(308, 26)
        Me.pnlDataBase.Name = "pnlDataBase"
        Me.pnlDataBase.Size = New System.Drawing.Size(48, 53)
        Me.pnlDataBase.TabIndex = 22
        Me.pnlDataBase.UseWaitCursor = True
        Me.pnlDataBase.Visible = False
        '
        'Inet1
        '
        Me.Inet1.Enabled = True
        Me.Inet1.Location = New System.Drawing.Point(404, 12)
        Me.Inet1.Name = "Inet1"
        Me.Inet1.OcxState = CType(resources.GetObject("Inet1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Inet1.Size = New System.Drawing.Size(38, 38)
        Me.Inet1.TabIndex = 25
        Me.Inet1.UseWaitCursor = True
        '
        'Timer3
        '
        Me.Timer3.Enabled = True
        '
        'pctRoll
        '
        Me.pctRoll.Image = CType(resources.GetObject("pctRoll.Image"), System.Drawing.Image)
        Me.pctRoll.Location = New System.Drawing.Point(110, 36)
        Me.pctRoll.Name = "pctRoll"
        Me.pctRoll.Size = New System.Drawing.Size(235, 40)
        Me.pctRoll.TabIndex = 26
        Me.pctRoll.TabStop = False
        Me.pctRoll.UseWaitCursor = True
        Me.pctRoll.Visible = False
        '
        'pctMove
        '
        Me.pctMove.Image = CType(resources.GetObject("pctMove.Image"), System.Drawing.Image)
        Me.pctMove.Location = New System.Drawing.Point(91, 28)
        Me.pctMove.Name = "pctMove"
        Me.pctMove.Size = New System.Drawing.Size(276, 54)
        Me.pctMove.TabIndex = 0
        Me.pctMove.TabStop = False
        Me.pctMove.UseWaitCursor = True
        '
        'frmUpdateSecurities
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(454, 169)
        Me.Controls.Add(Me.pnlNSE)
        Me.Controls.Add(Me.pctRoll)
        Me.Controls.Add(Me.Inet1)
        Me.Controls.Add(Me.pnlDataBase)
        Me.Controls.Add(Me.pnlComputer)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.pctMove)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUpdateSecurities"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Update Securities"
        Me.UseWaitCursor = True
        Me.Panel1.ResumeLayout(False)
        CType(Me.Inet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctRoll, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctMove, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblMain As System.Windows.Forms.Label
    Friend WithEvents lblCenter As System.Windows.Forms.Label
    Friend WithEvents lblSub As System.Windows.Forms.Label
    Friend WithEvents pnlNSE As System.Windows.Forms.Panel
    Friend WithEvents pnlComputer As System.Windows.Forms.Panel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents pnlDataBase As System.Windows.Forms.Panel
    Friend WithEvents Inet1 As AxInetCtlsObjects.AxInet
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents pctRoll As System.Windows.Forms.PictureBox
    Friend WithEvents pctMove As System.Windows.Forms.PictureBox

End Class
