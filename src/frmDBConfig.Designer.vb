<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDBConfig
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LblServer = New System.Windows.Forms.Label
        Me.TxtServer = New System.Windows.Forms.TextBox
        Me.LblDatabase = New System.Windows.Forms.Label
        Me.TxtDatabase = New System.Windows.Forms.TextBox
        Me.LblUserID = New System.Windows.Forms.Label
        Me.TxtUserID = New System.Windows.Forms.TextBox
        Me.LblPassword = New System.Windows.Forms.Label
        Me.TxtPassword = New System.Windows.Forms.TextBox
        Me.BtnOk = New System.Windows.Forms.Button
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.SuspendLayout()
        '
        'LblServer
        '
        Me.LblServer.AutoSize = True
        Me.LblServer.Location = New System.Drawing.Point(12, 27)
        Me.LblServer.Name = "LblServer"
        Me.LblServer.TabIndex = 0
        Me.LblServer.Text = "服务器："
        '
        'TxtServer
        '
        Me.TxtServer.Location = New System.Drawing.Point(80, 24)
        Me.TxtServer.Name = "TxtServer"
        Me.TxtServer.Size = New System.Drawing.Size(205, 21)
        Me.TxtServer.TabIndex = 1
        '
        'LblDatabase
        '
        Me.LblDatabase.AutoSize = True
        Me.LblDatabase.Location = New System.Drawing.Point(12, 67)
        Me.LblDatabase.Name = "LblDatabase"
        Me.LblDatabase.TabIndex = 2
        Me.LblDatabase.Text = "数据库："
        '
        'TxtDatabase
        '
        Me.TxtDatabase.Location = New System.Drawing.Point(80, 64)
        Me.TxtDatabase.Name = "TxtDatabase"
        Me.TxtDatabase.Size = New System.Drawing.Size(205, 21)
        Me.TxtDatabase.TabIndex = 3
        '
        'LblUserID
        '
        Me.LblUserID.AutoSize = True
        Me.LblUserID.Location = New System.Drawing.Point(12, 107)
        Me.LblUserID.Name = "LblUserID"
        Me.LblUserID.TabIndex = 4
        Me.LblUserID.Text = "用户名："
        '
        'TxtUserID
        '
        Me.TxtUserID.Location = New System.Drawing.Point(80, 104)
        Me.TxtUserID.Name = "TxtUserID"
        Me.TxtUserID.Size = New System.Drawing.Size(205, 21)
        Me.TxtUserID.TabIndex = 5
        '
        'LblPassword
        '
        Me.LblPassword.AutoSize = True
        Me.LblPassword.Location = New System.Drawing.Point(12, 147)
        Me.LblPassword.Name = "LblPassword"
        Me.LblPassword.TabIndex = 6
        Me.LblPassword.Text = "密码："
        '
        'TxtPassword
        '
        Me.TxtPassword.Location = New System.Drawing.Point(80, 144)
        Me.TxtPassword.Name = "TxtPassword"
        Me.TxtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtPassword.Size = New System.Drawing.Size(205, 21)
        Me.TxtPassword.TabIndex = 7
        '
        'BtnOk
        '
        Me.BtnOk.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnOk.Location = New System.Drawing.Point(174, 206)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(57, 23)
        Me.BtnOk.TabIndex = 9
        Me.BtnOk.Text = "确定"
        Me.BtnOk.UseVisualStyleBackColor = True
        '
        'BtnCancel
        '
        Me.BtnCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnCancel.Location = New System.Drawing.Point(237, 206)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(57, 23)
        Me.BtnCancel.TabIndex = 10
        Me.BtnCancel.Text = "取消"
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'frmDBConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(297, 236)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.TxtPassword)
        Me.Controls.Add(Me.LblPassword)
        Me.Controls.Add(Me.TxtUserID)
        Me.Controls.Add(Me.LblUserID)
        Me.Controls.Add(Me.TxtDatabase)
        Me.Controls.Add(Me.LblDatabase)
        Me.Controls.Add(Me.TxtServer)
        Me.Controls.Add(Me.LblServer)
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.KeywordIndex)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDBConfig"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "数据库连接配置"
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Public WithEvents BtnOk As System.Windows.Forms.Button
    Public WithEvents BtnCancel As System.Windows.Forms.Button
    Public WithEvents LblServer As System.Windows.Forms.Label
    Public WithEvents TxtServer As System.Windows.Forms.TextBox
    Public WithEvents LblDatabase As System.Windows.Forms.Label
    Public WithEvents TxtDatabase As System.Windows.Forms.TextBox
    Public WithEvents LblUserID As System.Windows.Forms.Label
    Public WithEvents TxtUserID As System.Windows.Forms.TextBox
    Public WithEvents LblPassword As System.Windows.Forms.Label
    Public WithEvents TxtPassword As System.Windows.Forms.TextBox

End Class
