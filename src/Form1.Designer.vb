<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Info = New System.Windows.Forms.Label()
        Me.News = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ExitButton = New System.Windows.Forms.PictureBox()
        Me.LogoP = New System.Windows.Forms.PictureBox()
        Me.ColoredButton2 = New GameLauncher.ColoredButton()
        Me.ColoredProgressBar1 = New GameLauncher.ColoredProgressBar()
        Me.ColoredProgressBar2 = New GameLauncher.ColoredProgressBar()
        Me.ColoredButton1 = New GameLauncher.ColoredButton()
        Me.Panel1.SuspendLayout()
        CType(Me.ExitButton, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LogoP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(5, 406)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Current"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(14, 438)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(31, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Total"
        '
        'Info
        '
        Me.Info.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Info.AutoSize = True
        Me.Info.BackColor = System.Drawing.Color.Transparent
        Me.Info.Location = New System.Drawing.Point(49, 383)
        Me.Info.Name = "Info"
        Me.Info.Size = New System.Drawing.Size(25, 13)
        Me.Info.TabIndex = 6
        Me.Info.Text = "Info"
        '
        'News
        '
        Me.News.AutoSize = True
        Me.News.BackColor = System.Drawing.Color.Transparent
        Me.News.Location = New System.Drawing.Point(12, 12)
        Me.News.Name = "News"
        Me.News.Size = New System.Drawing.Size(44, 13)
        Me.News.TabIndex = 8
        Me.News.Text = "Nothing"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel1.Controls.Add(Me.News)
        Me.Panel1.Location = New System.Drawing.Point(0, 105)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(540, 254)
        Me.Panel1.TabIndex = 9
        '
        'ExitButton
        '
        Me.ExitButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExitButton.BackColor = System.Drawing.Color.Transparent
        Me.ExitButton.Image = My.Resources.Resources.cancel
        Me.ExitButton.Location = New System.Drawing.Point(717, 0)
        Me.ExitButton.Name = "ExitButton"
        Me.ExitButton.Size = New System.Drawing.Size(31, 32)
        Me.ExitButton.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ExitButton.TabIndex = 11
        Me.ExitButton.TabStop = False
        '
        'LogoP
        '
        Me.LogoP.BackColor = System.Drawing.Color.Transparent
        Me.LogoP.Location = New System.Drawing.Point(0, 0)
        Me.LogoP.Name = "LogoP"
        Me.LogoP.Size = New System.Drawing.Size(228, 99)
        Me.LogoP.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.LogoP.TabIndex = 0
        Me.LogoP.TabStop = False
        '
        'ColoredButton2
        '
        Me.ColoredButton2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ColoredButton2.BackColor = System.Drawing.Color.Transparent
        Me.ColoredButton2.ButtonText = "Repair"
        Me.ColoredButton2.Color = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ColoredButton2.Color2 = System.Drawing.Color.Red
        Me.ColoredButton2.Enabled = False
        Me.ColoredButton2.Gradient = True
        Me.ColoredButton2.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.ColoredButton2.Location = New System.Drawing.Point(557, 371)
        Me.ColoredButton2.Name = "ColoredButton2"
        Me.ColoredButton2.Size = New System.Drawing.Size(179, 25)
        Me.ColoredButton2.TabIndex = 10
        '
        'ColoredProgressBar1
        '
        Me.ColoredProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ColoredProgressBar1.BackColor = System.Drawing.Color.Transparent
        Me.ColoredProgressBar1.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ColoredProgressBar1.EnableBorder3D = False
        Me.ColoredProgressBar1.Gradient = True
        Me.ColoredProgressBar1.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.ColoredProgressBar1.Location = New System.Drawing.Point(52, 399)
        Me.ColoredProgressBar1.Maximum = 100
        Me.ColoredProgressBar1.Minimum = 0
        Me.ColoredProgressBar1.Name = "ColoredProgressBar1"
        Me.ColoredProgressBar1.ProgressBarColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ColoredProgressBar1.ProgressBarColor2 = System.Drawing.Color.Red
        Me.ColoredProgressBar1.Size = New System.Drawing.Size(488, 25)
        Me.ColoredProgressBar1.TabIndex = 3
        Me.ColoredProgressBar1.Value = 0
        '
        'ColoredProgressBar2
        '
        Me.ColoredProgressBar2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ColoredProgressBar2.BackColor = System.Drawing.Color.Transparent
        Me.ColoredProgressBar2.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ColoredProgressBar2.EnableBorder3D = False
        Me.ColoredProgressBar2.Gradient = True
        Me.ColoredProgressBar2.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.ColoredProgressBar2.Location = New System.Drawing.Point(52, 430)
        Me.ColoredProgressBar2.Maximum = 100
        Me.ColoredProgressBar2.Minimum = 0
        Me.ColoredProgressBar2.Name = "ColoredProgressBar2"
        Me.ColoredProgressBar2.ProgressBarColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ColoredProgressBar2.ProgressBarColor2 = System.Drawing.Color.Red
        Me.ColoredProgressBar2.Size = New System.Drawing.Size(488, 25)
        Me.ColoredProgressBar2.TabIndex = 2
        Me.ColoredProgressBar2.Value = 0
        '
        'ColoredButton1
        '
        Me.ColoredButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ColoredButton1.BackColor = System.Drawing.Color.Transparent
        Me.ColoredButton1.ButtonText = "Start Game"
        Me.ColoredButton1.Color = System.Drawing.Color.LightCoral
        Me.ColoredButton1.Color2 = System.Drawing.Color.Red
        Me.ColoredButton1.Enabled = False
        Me.ColoredButton1.Gradient = True
        Me.ColoredButton1.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.ColoredButton1.Location = New System.Drawing.Point(557, 404)
        Me.ColoredButton1.Name = "ColoredButton1"
        Me.ColoredButton1.Size = New System.Drawing.Size(179, 51)
        Me.ColoredButton1.TabIndex = 1
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(748, 467)
        Me.Controls.Add(Me.ExitButton)
        Me.Controls.Add(Me.ColoredButton2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Info)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ColoredProgressBar1)
        Me.Controls.Add(Me.ColoredProgressBar2)
        Me.Controls.Add(Me.ColoredButton1)
        Me.Controls.Add(Me.LogoP)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "GameLauncher"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.ExitButton, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LogoP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LogoP As System.Windows.Forms.PictureBox
    Friend WithEvents ColoredButton1 As GameLauncher.ColoredButton
    Friend WithEvents ColoredProgressBar2 As GameLauncher.ColoredProgressBar
    Friend WithEvents ColoredProgressBar1 As GameLauncher.ColoredProgressBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Info As System.Windows.Forms.Label
    Friend WithEvents News As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ColoredButton2 As GameLauncher.ColoredButton
    Friend WithEvents ExitButton As System.Windows.Forms.PictureBox

End Class
