<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStockSplits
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStockSplits))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.txtFileName = New System.Windows.Forms.TextBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.nudToRs = New System.Windows.Forms.NumericUpDown
        Me.nudFromRs = New System.Windows.Forms.NumericUpDown
        Me.btnAdjust = New System.Windows.Forms.Button
        Me.lblMSG2 = New System.Windows.Forms.Label
        Me.lblMSG1 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.dtExDate = New System.Windows.Forms.DateTimePicker
        Me.txtMeaning = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.nudFor = New System.Windows.Forms.NumericUpDown
        Me.nudGet = New System.Windows.Forms.NumericUpDown
        Me.txtSecPath = New System.Windows.Forms.TextBox
        Me.txtSecSymbol = New System.Windows.Forms.TextBox
        Me.txtSecName = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblColor1 = New System.Windows.Forms.Label
        Me.btnOpenSecurity = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.pnlWorking = New System.Windows.Forms.Panel
        Me.Label8 = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.nudToRs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudFromRs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudFor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudGet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlWorking.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.txtFileName)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.txtSecPath)
        Me.Panel1.Controls.Add(Me.txtSecSymbol)
        Me.Panel1.Controls.Add(Me.txtSecName)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.lblColor1)
        Me.Panel1.Location = New System.Drawing.Point(12, 14)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(522, 364)
        Me.Panel1.TabIndex = 1
        '
        'txtFileName
        '
        Me.txtFileName.Location = New System.Drawing.Point(401, 110)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(100, 23)
        Me.txtFileName.TabIndex = 35
        Me.txtFileName.Visible = False
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.Label7)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me.nudToRs)
        Me.Panel2.Controls.Add(Me.nudFromRs)
        Me.Panel2.Controls.Add(Me.btnAdjust)
        Me.Panel2.Controls.Add(Me.lblMSG2)
        Me.Panel2.Controls.Add(Me.lblMSG1)
        Me.Panel2.Controls.Add(Me.Label14)
        Me.Panel2.Controls.Add(Me.dtExDate)
        Me.Panel2.Controls.Add(Me.txtMeaning)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.nudFor)
        Me.Panel2.Controls.Add(Me.nudGet)
        Me.Panel2.Location = New System.Drawing.Point(-1, 139)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(522, 300)
        Me.Panel2.TabIndex = 34
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(318, 64)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(50, 16)
        Me.Label7.TabIndex = 80
        Me.Label7.Text = "To Rs."
        Me.Label7.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(101, 64)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 16)
        Me.Label5.TabIndex = 79
        Me.Label5.Text = "From Rs."
        Me.Label5.Visible = False
        '
        'nudToRs
        '
        Me.nudToRs.Location = New System.Drawing.Point(375, 61)
        Me.nudToRs.Name = "nudToRs"
        Me.nudToRs.Size = New System.Drawing.Size(125, 23)
        Me.nudToRs.TabIndex = 4
        Me.nudToRs.Visible = False
        '
        'nudFromRs
        '
        Me.nudFromRs.Location = New System.Drawing.Point(172, 61)
        Me.nudFromRs.Name = "nudFromRs"
        Me.nudFromRs.Size = New System.Drawing.Size(125, 23)
        Me.nudFromRs.TabIndex = 3
        Me.nudFromRs.Visible = False
        '
        'btnAdjust
        '
        Me.btnAdjust.Location = New System.Drawing.Point(15, 181)
        Me.btnAdjust.Name = "btnAdjust"
        Me.btnAdjust.Size = New System.Drawing.Size(488, 25)
        Me.btnAdjust.TabIndex = 5
        Me.btnAdjust.UseVisualStyleBackColor = True
        '
        'lblMSG2
        '
        Me.lblMSG2.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMSG2.ForeColor = System.Drawing.Color.Red
        Me.lblMSG2.Location = New System.Drawing.Point(-2, 157)
        Me.lblMSG2.Name = "lblMSG2"
        Me.lblMSG2.Size = New System.Drawing.Size(524, 16)
        Me.lblMSG2.TabIndex = 76
        Me.lblMSG2.Text = "CAUTION : Once the Security is Adjusted, then it CAN NOT be Reversed Back"
        Me.lblMSG2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblMSG2.Visible = False
        '
        'lblMSG1
        '
        Me.lblMSG1.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMSG1.ForeColor = System.Drawing.Color.Magenta
        Me.lblMSG1.Location = New System.Drawing.Point(18, 136)
        Me.lblMSG1.Name = "lblMSG1"
        Me.lblMSG1.Size = New System.Drawing.Size(485, 20)
        Me.lblMSG1.TabIndex = 75
        Me.lblMSG1.Text = "Please Verify the Ex-Date and Confirm the Meaning BEFORE proceeding"
        Me.lblMSG1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblMSG1.Visible = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(15, 25)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(61, 16)
        Me.Label14.TabIndex = 73
        Me.Label14.Text = "Ex-Date"
        '
        'dtExDate
        '
        Me.dtExDate.CustomFormat = "dd-MMM-yyyy"
        Me.dtExDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtExDate.Location = New System.Drawing.Point(104, 22)
        Me.dtExDate.Name = "dtExDate"
        Me.dtExDate.Size = New System.Drawing.Size(397, 23)
        Me.dtExDate.TabIndex = 0
        Me.dtExDate.Value = New Date(2008, 4, 25, 0, 0, 0, 0)
        '
        'txtMeaning
        '
        Me.txtMeaning.BackColor = System.Drawing.Color.White
        Me.txtMeaning.Location = New System.Drawing.Point(104, 100)
        Me.txtMeaning.Name = "txtMeaning"
        Me.txtMeaning.ReadOnly = True
        Me.txtMeaning.Size = New System.Drawing.Size(397, 23)
        Me.txtMeaning.TabIndex = 35
        Me.txtMeaning.TabStop = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(295, 64)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(14, 16)
        Me.Label6.TabIndex = 34
        Me.Label6.Text = ":"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 103)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(62, 16)
        Me.Label4.TabIndex = 32
        Me.Label4.Text = "Meaning"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 16)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "Ratio"
        '
        'nudFor
        '
        Me.nudFor.Location = New System.Drawing.Point(337, 61)
        Me.nudFor.Name = "nudFor"
        Me.nudFor.Size = New System.Drawing.Size(163, 23)
        Me.nudFor.TabIndex = 2
        '
        'nudGet
        '
        Me.nudGet.Location = New System.Drawing.Point(104, 61)
        Me.nudGet.Name = "nudGet"
        Me.nudGet.Size = New System.Drawing.Size(163, 23)
        Me.nudGet.TabIndex = 1
        '
        'txtSecPath
        '
        Me.txtSecPath.BackColor = System.Drawing.Color.White
        Me.txtSecPath.Location = New System.Drawing.Point(104, 93)
        Me.txtSecPath.Name = "txtSecPath"
        Me.txtSecPath.ReadOnly = True
        Me.txtSecPath.Size = New System.Drawing.Size(397, 23)
        Me.txtSecPath.TabIndex = 33
        Me.txtSecPath.TabStop = False
        '
        'txtSecSymbol
        '
        Me.txtSecSymbol.BackColor = System.Drawing.Color.White
        Me.txtSecSymbol.Location = New System.Drawing.Point(104, 56)
        Me.txtSecSymbol.Name = "txtSecSymbol"
        Me.txtSecSymbol.ReadOnly = True
        Me.txtSecSymbol.Size = New System.Drawing.Size(397, 23)
        Me.txtSecSymbol.TabIndex = 32
        Me.txtSecSymbol.TabStop = False
        '
        'txtSecName
        '
        Me.txtSecName.BackColor = System.Drawing.Color.White
        Me.txtSecName.Location = New System.Drawing.Point(104, 22)
        Me.txtSecName.Name = "txtSecName"
        Me.txtSecName.ReadOnly = True
        Me.txtSecName.Size = New System.Drawing.Size(397, 23)
        Me.txtSecName.TabIndex = 31
        Me.txtSecName.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 96)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 16)
        Me.Label2.TabIndex = 30
        Me.Label2.Text = "Folder"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 59)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 16)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "Symbol"
        '
        'lblColor1
        '
        Me.lblColor1.AutoSize = True
        Me.lblColor1.Location = New System.Drawing.Point(15, 25)
        Me.lblColor1.Name = "lblColor1"
        Me.lblColor1.Size = New System.Drawing.Size(44, 16)
        Me.lblColor1.TabIndex = 28
        Me.lblColor1.Text = "Name"
        '
        'btnOpenSecurity
        '
        Me.btnOpenSecurity.Location = New System.Drawing.Point(12, 389)
        Me.btnOpenSecurity.Name = "btnOpenSecurity"
        Me.btnOpenSecurity.Size = New System.Drawing.Size(172, 25)
        Me.btnOpenSecurity.TabIndex = 6
        Me.btnOpenSecurity.Text = "Select Security"
        Me.btnOpenSecurity.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(436, 389)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(100, 25)
        Me.Button2.TabIndex = 7
        Me.Button2.Text = "Cancel"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'pnlWorking
        '
        Me.pnlWorking.BackColor = System.Drawing.Color.White
        Me.pnlWorking.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlWorking.Controls.Add(Me.Label8)
        Me.pnlWorking.Location = New System.Drawing.Point(12, 301)
        Me.pnlWorking.Name = "pnlWorking"
        Me.pnlWorking.Size = New System.Drawing.Size(522, 77)
        Me.pnlWorking.TabIndex = 8
        Me.pnlWorking.Visible = False
        '
        'Label8
        '
        Me.Label8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label8.Location = New System.Drawing.Point(0, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(520, 75)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Working..."
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmStockSplits
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(548, 427)
        Me.Controls.Add(Me.pnlWorking)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.btnOpenSecurity)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStockSplits"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Adjust Bonus"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.nudToRs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudFromRs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudFor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudGet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlWorking.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txtSecPath As System.Windows.Forms.TextBox
    Friend WithEvents txtSecSymbol As System.Windows.Forms.TextBox
    Friend WithEvents txtSecName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblColor1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents nudFor As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudGet As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtMeaning As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnOpenSecurity As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents dtExDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnAdjust As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents lblMSG1 As System.Windows.Forms.Label
    Friend WithEvents lblMSG2 As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents nudToRs As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudFromRs As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents pnlWorking As System.Windows.Forms.Panel
    Friend WithEvents Label8 As System.Windows.Forms.Label
End Class
