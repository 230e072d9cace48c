<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Launcher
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Launcher))
        Me.txtUsername = New System.Windows.Forms.TextBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.btnLogin = New System.Windows.Forms.Button()
        Me.lblU = New System.Windows.Forms.Label()
        Me.lblP = New System.Windows.Forms.Label()
        Me.chkAgree = New System.Windows.Forms.CheckBox()
        Me.lblAgreeLink = New System.Windows.Forms.LinkLabel()
        Me.StoreLoginWorker = New System.ComponentModel.BackgroundWorker()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblUpdateMsg = New System.Windows.Forms.LinkLabel()
        Me.pbWait = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        CType(Me.pbWait, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtUsername
        '
        Me.txtUsername.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtUsername.Location = New System.Drawing.Point(75, 189)
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.Size = New System.Drawing.Size(243, 20)
        Me.txtUsername.TabIndex = 2
        '
        'txtPassword
        '
        Me.txtPassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPassword.Location = New System.Drawing.Point(75, 253)
        Me.txtPassword.MaxLength = 20
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(243, 20)
        Me.txtPassword.TabIndex = 3
        Me.txtPassword.UseSystemPasswordChar = True
        Me.txtPassword.WordWrap = False
        '
        'btnLogin
        '
        Me.btnLogin.BackColor = System.Drawing.Color.Gainsboro
        Me.btnLogin.Enabled = False
        Me.btnLogin.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLogin.Font = New System.Drawing.Font("Calibri", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLogin.ForeColor = System.Drawing.Color.DarkGray
        Me.btnLogin.Location = New System.Drawing.Point(75, 337)
        Me.btnLogin.Name = "btnLogin"
        Me.btnLogin.Size = New System.Drawing.Size(243, 33)
        Me.btnLogin.TabIndex = 6
        Me.btnLogin.Text = "Login"
        Me.btnLogin.UseVisualStyleBackColor = False
        '
        'lblU
        '
        Me.lblU.AutoSize = True
        Me.lblU.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblU.Location = New System.Drawing.Point(148, 162)
        Me.lblU.Name = "lblU"
        Me.lblU.Size = New System.Drawing.Size(84, 18)
        Me.lblU.TabIndex = 22
        Me.lblU.Text = "Username:"
        '
        'lblP
        '
        Me.lblP.AutoSize = True
        Me.lblP.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblP.Location = New System.Drawing.Point(151, 227)
        Me.lblP.Name = "lblP"
        Me.lblP.Size = New System.Drawing.Size(81, 18)
        Me.lblP.TabIndex = 23
        Me.lblP.Text = "Password:"
        '
        'chkAgree
        '
        Me.chkAgree.AutoSize = True
        Me.chkAgree.Location = New System.Drawing.Point(88, 302)
        Me.chkAgree.Name = "chkAgree"
        Me.chkAgree.Size = New System.Drawing.Size(15, 14)
        Me.chkAgree.TabIndex = 4
        Me.chkAgree.UseVisualStyleBackColor = True
        '
        'lblAgreeLink
        '
        Me.lblAgreeLink.AutoSize = True
        Me.lblAgreeLink.Location = New System.Drawing.Point(108, 302)
        Me.lblAgreeLink.Name = "lblAgreeLink"
        Me.lblAgreeLink.Size = New System.Drawing.Size(210, 13)
        Me.lblAgreeLink.TabIndex = 5
        Me.lblAgreeLink.TabStop = True
        Me.lblAgreeLink.Text = "I agree to the Terms and Conditions of use."
        '
        'StoreLoginWorker
        '
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.ForeColor = System.Drawing.SystemColors.ButtonShadow
        Me.lblVersion.Location = New System.Drawing.Point(324, 0)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(63, 13)
        Me.lblVersion.TabIndex = 24
        Me.lblVersion.Text = "Launcher 7"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblUpdateMsg
        '
        Me.lblUpdateMsg.AutoSize = True
        Me.lblUpdateMsg.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblUpdateMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUpdateMsg.LinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblUpdateMsg.Location = New System.Drawing.Point(66, 390)
        Me.lblUpdateMsg.Name = "lblUpdateMsg"
        Me.lblUpdateMsg.Padding = New System.Windows.Forms.Padding(10)
        Me.lblUpdateMsg.Size = New System.Drawing.Size(261, 35)
        Me.lblUpdateMsg.TabIndex = 25
        Me.lblUpdateMsg.TabStop = True
        Me.lblUpdateMsg.Text = "This launcher is out of date. Please update."
        '
        'pbWait
        '
        Me.pbWait.Image = My.Resources.Resources.wait_arrows
        Me.pbWait.Location = New System.Drawing.Point(332, 336)
        Me.pbWait.Name = "pbWait"
        Me.pbWait.Size = New System.Drawing.Size(41, 33)
        Me.pbWait.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pbWait.TabIndex = 10
        Me.pbWait.TabStop = False
        Me.pbWait.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.hdaplogo
        Me.PictureBox1.Location = New System.Drawing.Point(54, 19)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(288, 133)
        Me.PictureBox1.TabIndex = 6
        Me.PictureBox1.TabStop = False
        '
        'Launcher
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(385, 443)
        Me.Controls.Add(Me.lblUpdateMsg)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblAgreeLink)
        Me.Controls.Add(Me.chkAgree)
        Me.Controls.Add(Me.pbWait)
        Me.Controls.Add(Me.lblP)
        Me.Controls.Add(Me.lblU)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.btnLogin)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.txtUsername)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Launcher"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Example Wholesale Store -Login"
        CType(Me.pbWait, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblHeading As Label
    Friend WithEvents txtUsername As TextBox
    Friend WithEvents txtPassword As TextBox
    Friend WithEvents btnLogin As Button
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents lblU As Label
    Friend WithEvents lblP As Label
    Friend WithEvents pbWait As PictureBox
    Friend WithEvents chkAgree As CheckBox
    Friend WithEvents lblAgreeLink As LinkLabel
    Friend WithEvents StoreLoginWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents lblVersion As Label
    Friend WithEvents lblUpdateMsg As LinkLabel
End Class
