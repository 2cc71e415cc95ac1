<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
  Inherits System.Windows.Forms.Form

  'Descartar substituições de formulário para limpar a lista de componentes.
  <System.Diagnostics.DebuggerNonUserCode()>
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

  'Exigido pelo Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
  'Pode ser modificado usando o Windows Form Designer.  
  'Não o modifique usando o editor de códigos.
  <System.Diagnostics.DebuggerStepThrough()>
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
    Me.BarraDeDownload = New System.Windows.Forms.ProgressBar()
    Me.BUG = New System.Windows.Forms.Button()
    Me.OnlineMsg = New System.Windows.Forms.Label()
    Me.SiteBtn = New System.Windows.Forms.PictureBox()
    Me.Discord = New System.Windows.Forms.PictureBox()
    Me.Reparar = New System.Windows.Forms.Button()
    Me.AtualizarBtn = New System.Windows.Forms.Button()
    Me.Facebook = New System.Windows.Forms.PictureBox()
    Me.Jogar = New System.Windows.Forms.Button()
    Me.Fechar = New System.Windows.Forms.PictureBox()
    Me.Progresso = New System.Windows.Forms.Label()
    CType(Me.SiteBtn, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.Discord, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.Facebook, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.Fechar, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'BarraDeDownload
    '
    Me.BarraDeDownload.BackColor = System.Drawing.Color.Black
    Me.BarraDeDownload.ForeColor = System.Drawing.Color.Red
    Me.BarraDeDownload.Location = New System.Drawing.Point(251, 400)
    Me.BarraDeDownload.Name = "BarraDeDownload"
    Me.BarraDeDownload.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.BarraDeDownload.Size = New System.Drawing.Size(405, 16)
    Me.BarraDeDownload.TabIndex = 17
    Me.BarraDeDownload.Value = 100
    '
    'BUG
    '
    Me.BUG.BackColor = System.Drawing.Color.Black
    Me.BUG.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
    Me.BUG.FlatAppearance.BorderColor = System.Drawing.Color.Black
    Me.BUG.FlatAppearance.BorderSize = 50
    Me.BUG.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Gray
    Me.BUG.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Silver
    Me.BUG.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.BUG.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.BUG.Location = New System.Drawing.Point(1, 1)
    Me.BUG.Name = "BUG"
    Me.BUG.Size = New System.Drawing.Size(200, 200)
    Me.BUG.TabIndex = 30
    Me.BUG.UseVisualStyleBackColor = False
    '
    'OnlineMsg
    '
    Me.OnlineMsg.BackColor = System.Drawing.Color.Transparent
    Me.OnlineMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.OnlineMsg.ForeColor = System.Drawing.Color.Lime
    Me.OnlineMsg.Location = New System.Drawing.Point(341, 498)
    Me.OnlineMsg.Name = "OnlineMsg"
    Me.OnlineMsg.Size = New System.Drawing.Size(223, 32)
    Me.OnlineMsg.TabIndex = 1
    Me.OnlineMsg.Text = "Servidor Online"
    Me.OnlineMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'SiteBtn
    '
    Me.SiteBtn.BackColor = System.Drawing.Color.Transparent
    Me.SiteBtn.BackgroundImage = My.Resources.Resources.Site
    Me.SiteBtn.Location = New System.Drawing.Point(50, 498)
    Me.SiteBtn.Name = "SiteBtn"
    Me.SiteBtn.Size = New System.Drawing.Size(32, 32)
    Me.SiteBtn.TabIndex = 28
    Me.SiteBtn.TabStop = False
    '
    'Discord
    '
    Me.Discord.BackColor = System.Drawing.Color.Transparent
    Me.Discord.BackgroundImage = My.Resources.Resources.Discord
    Me.Discord.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
    Me.Discord.Location = New System.Drawing.Point(88, 499)
    Me.Discord.Name = "Discord"
    Me.Discord.Size = New System.Drawing.Size(32, 32)
    Me.Discord.TabIndex = 27
    Me.Discord.TabStop = False
    '
    'Reparar
    '
    Me.Reparar.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.Reparar.BackColor = System.Drawing.Color.Transparent
    Me.Reparar.Enabled = False
    Me.Reparar.FlatAppearance.BorderSize = 0
    Me.Reparar.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
    Me.Reparar.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
    Me.Reparar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.Reparar.Image = My.Resources.Resources.Reparar
    Me.Reparar.Location = New System.Drawing.Point(12, 11)
    Me.Reparar.Name = "Reparar"
    Me.Reparar.Size = New System.Drawing.Size(32, 32)
    Me.Reparar.TabIndex = 26
    Me.Reparar.UseVisualStyleBackColor = False
    '
    'AtualizarBtn
    '
    Me.AtualizarBtn.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.AtualizarBtn.BackColor = System.Drawing.Color.Transparent
    Me.AtualizarBtn.Enabled = False
    Me.AtualizarBtn.FlatAppearance.BorderSize = 0
    Me.AtualizarBtn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
    Me.AtualizarBtn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
    Me.AtualizarBtn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.AtualizarBtn.Image = My.Resources.Resources.Atualizar
    Me.AtualizarBtn.Location = New System.Drawing.Point(429, 445)
    Me.AtualizarBtn.Name = "AtualizarBtn"
    Me.AtualizarBtn.Size = New System.Drawing.Size(46, 46)
    Me.AtualizarBtn.TabIndex = 25
    Me.AtualizarBtn.UseVisualStyleBackColor = False
    Me.AtualizarBtn.Visible = False
    '
    'Facebook
    '
    Me.Facebook.BackColor = System.Drawing.Color.Transparent
    Me.Facebook.BackgroundImage = CType(resources.GetObject("Facebook.BackgroundImage"), System.Drawing.Image)
    Me.Facebook.Location = New System.Drawing.Point(12, 499)
    Me.Facebook.Name = "Facebook"
    Me.Facebook.Size = New System.Drawing.Size(32, 32)
    Me.Facebook.TabIndex = 24
    Me.Facebook.TabStop = False
    '
    'Jogar
    '
    Me.Jogar.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.Jogar.BackColor = System.Drawing.Color.Transparent
    Me.Jogar.Enabled = False
    Me.Jogar.FlatAppearance.BorderSize = 0
    Me.Jogar.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
    Me.Jogar.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
    Me.Jogar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.Jogar.Image = My.Resources.Resources.Entrar
    Me.Jogar.Location = New System.Drawing.Point(429, 445)
    Me.Jogar.Name = "Jogar"
    Me.Jogar.Size = New System.Drawing.Size(46, 46)
    Me.Jogar.TabIndex = 23
    Me.Jogar.UseVisualStyleBackColor = False
    '
    'Fechar
    '
    Me.Fechar.BackColor = System.Drawing.Color.Transparent
    Me.Fechar.BackgroundImage = My.Resources.Resources.Fechar
    Me.Fechar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
    Me.Fechar.Location = New System.Drawing.Point(848, 3)
    Me.Fechar.Name = "Fechar"
    Me.Fechar.Size = New System.Drawing.Size(40, 40)
    Me.Fechar.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
    Me.Fechar.TabIndex = 14
    Me.Fechar.TabStop = False
    '
    'Progresso
    '
    Me.Progresso.AutoEllipsis = True
    Me.Progresso.BackColor = System.Drawing.Color.Transparent
    Me.Progresso.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Progresso.ForeColor = System.Drawing.Color.White
    Me.Progresso.Image = CType(resources.GetObject("Progresso.Image"), System.Drawing.Image)
    Me.Progresso.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.Progresso.Location = New System.Drawing.Point(249, 373)
    Me.Progresso.Name = "Progresso"
    Me.Progresso.Size = New System.Drawing.Size(407, 23)
    Me.Progresso.TabIndex = 11
    Me.Progresso.Text = "Checando Atualizações"
    Me.Progresso.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'Form1
    '
    Me.AllowDrop = True
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
    Me.AutoSize = True
    Me.BackColor = System.Drawing.Color.Fuchsia
    Me.BackgroundImage = My.Resources.Resources.BackGround
    Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
    Me.ClientSize = New System.Drawing.Size(900, 543)
    Me.Controls.Add(Me.SiteBtn)
    Me.Controls.Add(Me.Discord)
    Me.Controls.Add(Me.OnlineMsg)
    Me.Controls.Add(Me.Reparar)
    Me.Controls.Add(Me.AtualizarBtn)
    Me.Controls.Add(Me.Facebook)
    Me.Controls.Add(Me.Jogar)
    Me.Controls.Add(Me.BarraDeDownload)
    Me.Controls.Add(Me.Fechar)
    Me.Controls.Add(Me.Progresso)
    Me.DoubleBuffered = True
    Me.ForeColor = System.Drawing.Color.Transparent
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.ImeMode = System.Windows.Forms.ImeMode.Disable
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "Form1"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "The Lost Sword"
    Me.TransparencyKey = System.Drawing.Color.Fuchsia
    CType(Me.SiteBtn, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.Discord, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.Facebook, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.Fechar, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents Progresso As System.Windows.Forms.Label
  Friend WithEvents Fechar As System.Windows.Forms.PictureBox
  Friend WithEvents Jogar As System.Windows.Forms.Button
  Friend WithEvents Facebook As System.Windows.Forms.PictureBox
  Friend WithEvents BarraDeDownload As System.Windows.Forms.ProgressBar
  Friend WithEvents BUG As Button
  Friend WithEvents AtualizarBtn As Button
  Friend WithEvents Reparar As Button
  Friend WithEvents OnlineMsg As Label
  Friend WithEvents Discord As PictureBox
  Friend WithEvents SiteBtn As PictureBox
End Class
