<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMainJPGymd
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMainJPGymd))
        Me.objStatus = New System.Windows.Forms.StatusStrip()
        Me.objProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.lblMessageStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdChange = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtFolderIn = New System.Windows.Forms.TextBox()
        Me.txtFolderOut = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdRefIn = New System.Windows.Forms.Button()
        Me.cmdRefOut = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lstLog = New System.Windows.Forms.ListBox()
        Me.lblNum = New System.Windows.Forms.Label()
        Me.cmdOpenOut = New System.Windows.Forms.Button()
        Me.cmdOpenIn = New System.Windows.Forms.Button()
        Me.cmdStop = New System.Windows.Forms.Button()
        Me.objStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'objStatus
        '
        Me.objStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.objProgressBar, Me.lblMessageStatus})
        Me.objStatus.Location = New System.Drawing.Point(0, 309)
        Me.objStatus.Name = "objStatus"
        Me.objStatus.Size = New System.Drawing.Size(608, 22)
        Me.objStatus.TabIndex = 0
        Me.objStatus.Text = "StatusStrip1"
        '
        'objProgressBar
        '
        Me.objProgressBar.Name = "objProgressBar"
        Me.objProgressBar.Size = New System.Drawing.Size(100, 16)
        '
        'lblMessageStatus
        '
        Me.lblMessageStatus.BackColor = System.Drawing.Color.Green
        Me.lblMessageStatus.ForeColor = System.Drawing.Color.White
        Me.lblMessageStatus.Name = "lblMessageStatus"
        Me.lblMessageStatus.Size = New System.Drawing.Size(12, 17)
        Me.lblMessageStatus.Text = "-"
        '
        'lblMessage
        '
        Me.lblMessage.BackColor = System.Drawing.Color.Yellow
        Me.lblMessage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMessage.Location = New System.Drawing.Point(203, 219)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(280, 24)
        Me.lblMessage.TabIndex = 1
        Me.lblMessage.Text = "-"
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.Color.Silver
        Me.cmdClose.Location = New System.Drawing.Point(542, 2)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(54, 32)
        Me.cmdClose.TabIndex = 2
        Me.cmdClose.TabStop = False
        Me.cmdClose.Text = "閉じる"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'cmdChange
        '
        Me.cmdChange.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdChange.Location = New System.Drawing.Point(482, 2)
        Me.cmdChange.Name = "cmdChange"
        Me.cmdChange.Size = New System.Drawing.Size(54, 32)
        Me.cmdChange.TabIndex = 3
        Me.cmdChange.TabStop = False
        Me.cmdChange.Text = "変換"
        Me.cmdChange.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(71, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "入力フォルダ"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 74)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "出力フォルダ"
        '
        'txtFolderIn
        '
        Me.txtFolderIn.BackColor = System.Drawing.Color.Navy
        Me.txtFolderIn.ForeColor = System.Drawing.Color.White
        Me.txtFolderIn.Location = New System.Drawing.Point(34, 40)
        Me.txtFolderIn.Name = "txtFolderIn"
        Me.txtFolderIn.ReadOnly = True
        Me.txtFolderIn.Size = New System.Drawing.Size(502, 20)
        Me.txtFolderIn.TabIndex = 6
        Me.txtFolderIn.TabStop = False
        '
        'txtFolderOut
        '
        Me.txtFolderOut.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txtFolderOut.ForeColor = System.Drawing.Color.White
        Me.txtFolderOut.Location = New System.Drawing.Point(34, 90)
        Me.txtFolderOut.Name = "txtFolderOut"
        Me.txtFolderOut.ReadOnly = True
        Me.txtFolderOut.Size = New System.Drawing.Size(502, 20)
        Me.txtFolderOut.TabIndex = 7
        Me.txtFolderOut.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(200, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "↓↓↓↓↓"
        '
        'cmdRefIn
        '
        Me.cmdRefIn.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRefIn.Location = New System.Drawing.Point(542, 38)
        Me.cmdRefIn.Name = "cmdRefIn"
        Me.cmdRefIn.Size = New System.Drawing.Size(44, 22)
        Me.cmdRefIn.TabIndex = 9
        Me.cmdRefIn.TabStop = False
        Me.cmdRefIn.Text = "参照"
        Me.cmdRefIn.UseVisualStyleBackColor = False
        '
        'cmdRefOut
        '
        Me.cmdRefOut.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRefOut.Location = New System.Drawing.Point(542, 88)
        Me.cmdRefOut.Name = "cmdRefOut"
        Me.cmdRefOut.Size = New System.Drawing.Size(44, 22)
        Me.cmdRefOut.TabIndex = 10
        Me.cmdRefOut.TabStop = False
        Me.cmdRefOut.Text = "参照"
        Me.cmdRefOut.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 127)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(26, 13)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "ログ"
        '
        'lstLog
        '
        Me.lstLog.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lstLog.FormattingEnabled = True
        Me.lstLog.Location = New System.Drawing.Point(34, 143)
        Me.lstLog.Name = "lstLog"
        Me.lstLog.Size = New System.Drawing.Size(502, 160)
        Me.lstLog.TabIndex = 12
        '
        'lblNum
        '
        Me.lblNum.BackColor = System.Drawing.Color.Green
        Me.lblNum.ForeColor = System.Drawing.Color.White
        Me.lblNum.Location = New System.Drawing.Point(474, 123)
        Me.lblNum.Name = "lblNum"
        Me.lblNum.Size = New System.Drawing.Size(61, 17)
        Me.lblNum.TabIndex = 13
        Me.lblNum.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdOpenOut
        '
        Me.cmdOpenOut.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOpenOut.Location = New System.Drawing.Point(542, 110)
        Me.cmdOpenOut.Name = "cmdOpenOut"
        Me.cmdOpenOut.Size = New System.Drawing.Size(44, 22)
        Me.cmdOpenOut.TabIndex = 14
        Me.cmdOpenOut.TabStop = False
        Me.cmdOpenOut.Text = "開く"
        Me.cmdOpenOut.UseVisualStyleBackColor = False
        '
        'cmdOpenIn
        '
        Me.cmdOpenIn.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOpenIn.Location = New System.Drawing.Point(542, 60)
        Me.cmdOpenIn.Name = "cmdOpenIn"
        Me.cmdOpenIn.Size = New System.Drawing.Size(44, 22)
        Me.cmdOpenIn.TabIndex = 15
        Me.cmdOpenIn.TabStop = False
        Me.cmdOpenIn.Text = "開く"
        Me.cmdOpenIn.UseVisualStyleBackColor = False
        '
        'cmdStop
        '
        Me.cmdStop.BackColor = System.Drawing.Color.Red
        Me.cmdStop.ForeColor = System.Drawing.Color.White
        Me.cmdStop.Location = New System.Drawing.Point(423, 2)
        Me.cmdStop.Name = "cmdStop"
        Me.cmdStop.Size = New System.Drawing.Size(53, 32)
        Me.cmdStop.TabIndex = 16
        Me.cmdStop.TabStop = False
        Me.cmdStop.Text = "中止"
        Me.cmdStop.UseVisualStyleBackColor = False
        '
        'frmMainJPGymd
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(608, 331)
        Me.Controls.Add(Me.cmdStop)
        Me.Controls.Add(Me.cmdOpenIn)
        Me.Controls.Add(Me.cmdOpenOut)
        Me.Controls.Add(Me.lblNum)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmdRefOut)
        Me.Controls.Add(Me.cmdRefIn)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtFolderOut)
        Me.Controls.Add(Me.txtFolderIn)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdChange)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.objStatus)
        Me.Controls.Add(Me.lstLog)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMainJPGymd"
        Me.Text = "Rename JPG ymd"
        Me.objStatus.ResumeLayout(False)
        Me.objStatus.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents objStatus As System.Windows.Forms.StatusStrip
    Friend WithEvents objProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents lblMessageStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdChange As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtFolderIn As System.Windows.Forms.TextBox
    Friend WithEvents txtFolderOut As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdRefIn As System.Windows.Forms.Button
    Friend WithEvents cmdRefOut As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lstLog As System.Windows.Forms.ListBox
    Friend WithEvents lblNum As System.Windows.Forms.Label
    Friend WithEvents cmdOpenOut As System.Windows.Forms.Button
    Friend WithEvents cmdOpenIn As System.Windows.Forms.Button
    Friend WithEvents cmdStop As System.Windows.Forms.Button

End Class
