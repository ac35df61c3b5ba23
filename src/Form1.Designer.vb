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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SSIFLoca = New System.Windows.Forms.TextBox()
        Me.Saveloca = New System.Windows.Forms.TextBox()
        Me.btnOpenF = New System.Windows.Forms.Button()
        Me.btnOutpt = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.formopt3 = New System.Windows.Forms.RadioButton()
        Me.formopt5 = New System.Windows.Forms.RadioButton()
        Me.formopt4 = New System.Windows.Forms.RadioButton()
        Me.formopt2 = New System.Windows.Forms.RadioButton()
        Me.formopt1 = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmbFrmRt = New System.Windows.Forms.ComboBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.bitropt5 = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.manubitr = New System.Windows.Forms.TextBox()
        Me.bitropt4 = New System.Windows.Forms.RadioButton()
        Me.bitropt1 = New System.Windows.Forms.RadioButton()
        Me.bitropt3 = New System.Windows.Forms.RadioButton()
        Me.bitropt2 = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.resopt01 = New System.Windows.Forms.RadioButton()
        Me.resopt02 = New System.Windows.Forms.RadioButton()
        Me.audiotrk = New System.Windows.Forms.ListBox()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.audioac3 = New System.Windows.Forms.RadioButton()
        Me.audiopcm = New System.Windows.Forms.RadioButton()
        Me.audiomp3 = New System.Windows.Forms.RadioButton()
        Me.SaveFileDialog2 = New System.Windows.Forms.SaveFileDialog()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'SSIFLoca
        '
        resources.ApplyResources(Me.SSIFLoca, "SSIFLoca")
        Me.SSIFLoca.Name = "SSIFLoca"
        '
        'Saveloca
        '
        resources.ApplyResources(Me.Saveloca, "Saveloca")
        Me.Saveloca.Name = "Saveloca"
        '
        'btnOpenF
        '
        Me.btnOpenF.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btnOpenF, "btnOpenF")
        Me.btnOpenF.Name = "btnOpenF"
        Me.btnOpenF.UseVisualStyleBackColor = False
        '
        'btnOutpt
        '
        Me.btnOutpt.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btnOutpt, "btnOutpt")
        Me.btnOutpt.Name = "btnOutpt"
        Me.btnOutpt.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.formopt3)
        Me.GroupBox1.Controls.Add(Me.formopt5)
        Me.GroupBox1.Controls.Add(Me.formopt4)
        Me.GroupBox1.Controls.Add(Me.formopt2)
        Me.GroupBox1.Controls.Add(Me.formopt1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'formopt3
        '
        resources.ApplyResources(Me.formopt3, "formopt3")
        Me.formopt3.BackColor = System.Drawing.Color.Transparent
        Me.formopt3.Name = "formopt3"
        Me.formopt3.TabStop = True
        Me.formopt3.UseVisualStyleBackColor = False
        '
        'formopt5
        '
        resources.ApplyResources(Me.formopt5, "formopt5")
        Me.formopt5.BackColor = System.Drawing.Color.Transparent
        Me.formopt5.Name = "formopt5"
        Me.formopt5.UseVisualStyleBackColor = False
        '
        'formopt4
        '
        resources.ApplyResources(Me.formopt4, "formopt4")
        Me.formopt4.BackColor = System.Drawing.Color.Transparent
        Me.formopt4.Name = "formopt4"
        Me.formopt4.UseVisualStyleBackColor = False
        '
        'formopt2
        '
        resources.ApplyResources(Me.formopt2, "formopt2")
        Me.formopt2.BackColor = System.Drawing.Color.Transparent
        Me.formopt2.Name = "formopt2"
        Me.formopt2.UseVisualStyleBackColor = False
        '
        'formopt1
        '
        resources.ApplyResources(Me.formopt1, "formopt1")
        Me.formopt1.BackColor = System.Drawing.Color.Transparent
        Me.formopt1.Checked = True
        Me.formopt1.Name = "formopt1"
        Me.formopt1.TabStop = True
        Me.formopt1.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.cmbFrmRt)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'cmbFrmRt
        '
        Me.cmbFrmRt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFrmRt.FormattingEnabled = True
        Me.cmbFrmRt.Items.AddRange(New Object() {resources.GetString("cmbFrmRt.Items"), resources.GetString("cmbFrmRt.Items1"), resources.GetString("cmbFrmRt.Items2"), resources.GetString("cmbFrmRt.Items3"), resources.GetString("cmbFrmRt.Items4"), resources.GetString("cmbFrmRt.Items5")})
        resources.ApplyResources(Me.cmbFrmRt, "cmbFrmRt")
        Me.cmbFrmRt.Name = "cmbFrmRt"
        '
        'GroupBox3
        '
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Controls.Add(Me.bitropt5)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.manubitr)
        Me.GroupBox3.Controls.Add(Me.bitropt4)
        Me.GroupBox3.Controls.Add(Me.bitropt1)
        Me.GroupBox3.Controls.Add(Me.bitropt3)
        Me.GroupBox3.Controls.Add(Me.bitropt2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'bitropt5
        '
        resources.ApplyResources(Me.bitropt5, "bitropt5")
        Me.bitropt5.BackColor = System.Drawing.Color.Transparent
        Me.bitropt5.Name = "bitropt5"
        Me.bitropt5.UseVisualStyleBackColor = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Name = "Label1"
        '
        'manubitr
        '
        resources.ApplyResources(Me.manubitr, "manubitr")
        Me.manubitr.Name = "manubitr"
        '
        'bitropt4
        '
        resources.ApplyResources(Me.bitropt4, "bitropt4")
        Me.bitropt4.BackColor = System.Drawing.Color.Transparent
        Me.bitropt4.Name = "bitropt4"
        Me.bitropt4.UseVisualStyleBackColor = False
        '
        'bitropt1
        '
        resources.ApplyResources(Me.bitropt1, "bitropt1")
        Me.bitropt1.BackColor = System.Drawing.Color.Transparent
        Me.bitropt1.Name = "bitropt1"
        Me.bitropt1.UseVisualStyleBackColor = False
        '
        'bitropt3
        '
        resources.ApplyResources(Me.bitropt3, "bitropt3")
        Me.bitropt3.BackColor = System.Drawing.Color.Transparent
        Me.bitropt3.Checked = True
        Me.bitropt3.Name = "bitropt3"
        Me.bitropt3.TabStop = True
        Me.bitropt3.UseVisualStyleBackColor = False
        '
        'bitropt2
        '
        resources.ApplyResources(Me.bitropt2, "bitropt2")
        Me.bitropt2.BackColor = System.Drawing.Color.Transparent
        Me.bitropt2.Name = "bitropt2"
        Me.bitropt2.UseVisualStyleBackColor = False
        '
        'GroupBox4
        '
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Controls.Add(Me.resopt01)
        Me.GroupBox4.Controls.Add(Me.resopt02)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'resopt01
        '
        resources.ApplyResources(Me.resopt01, "resopt01")
        Me.resopt01.BackColor = System.Drawing.Color.Transparent
        Me.resopt01.Checked = True
        Me.resopt01.Name = "resopt01"
        Me.resopt01.TabStop = True
        Me.resopt01.UseVisualStyleBackColor = False
        '
        'resopt02
        '
        resources.ApplyResources(Me.resopt02, "resopt02")
        Me.resopt02.BackColor = System.Drawing.Color.Transparent
        Me.resopt02.Name = "resopt02"
        Me.resopt02.UseVisualStyleBackColor = False
        '
        'audiotrk
        '
        Me.audiotrk.FormattingEnabled = True
        resources.ApplyResources(Me.audiotrk, "audiotrk")
        Me.audiotrk.Name = "audiotrk"
        '
        'btnStart
        '
        Me.btnStart.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btnStart, "btnStart")
        Me.btnStart.Name = "btnStart"
        Me.btnStart.UseVisualStyleBackColor = False
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Name = "Label2"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Name = "Label4"
        '
        'GroupBox5
        '
        resources.ApplyResources(Me.GroupBox5, "GroupBox5")
        Me.GroupBox5.Controls.Add(Me.audioac3)
        Me.GroupBox5.Controls.Add(Me.audiopcm)
        Me.GroupBox5.Controls.Add(Me.audiomp3)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.TabStop = False
        '
        'audioac3
        '
        resources.ApplyResources(Me.audioac3, "audioac3")
        Me.audioac3.BackColor = System.Drawing.Color.Transparent
        Me.audioac3.Checked = True
        Me.audioac3.Name = "audioac3"
        Me.audioac3.TabStop = True
        Me.audioac3.UseVisualStyleBackColor = False
        '
        'audiopcm
        '
        resources.ApplyResources(Me.audiopcm, "audiopcm")
        Me.audiopcm.BackColor = System.Drawing.Color.Transparent
        Me.audiopcm.Name = "audiopcm"
        Me.audiopcm.TabStop = True
        Me.audiopcm.UseVisualStyleBackColor = False
        '
        'audiomp3
        '
        resources.ApplyResources(Me.audiomp3, "audiomp3")
        Me.audiomp3.BackColor = System.Drawing.Color.Transparent
        Me.audiomp3.Name = "audiomp3"
        Me.audiomp3.TabStop = True
        Me.audiomp3.UseVisualStyleBackColor = False
        '
        'PictureBox3
        '
        resources.ApplyResources(Me.PictureBox3, "PictureBox3")
        Me.PictureBox3.Image = My.Resources.Resources.beldalia_logo3D
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.ppdon
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Form1
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = My.Resources.Resources._1
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.audiotrk)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnOutpt)
        Me.Controls.Add(Me.btnOpenF)
        Me.Controls.Add(Me.Saveloca)
        Me.Controls.Add(Me.SSIFLoca)
        Me.Controls.Add(Me.PictureBox3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SSIFLoca As System.Windows.Forms.TextBox
    Friend WithEvents Saveloca As System.Windows.Forms.TextBox
    Friend WithEvents btnOpenF As System.Windows.Forms.Button
    Friend WithEvents btnOutpt As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents audiotrk As System.Windows.Forms.ListBox
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents formopt5 As System.Windows.Forms.RadioButton
    Friend WithEvents formopt4 As System.Windows.Forms.RadioButton
    Friend WithEvents formopt2 As System.Windows.Forms.RadioButton
    Friend WithEvents formopt1 As System.Windows.Forms.RadioButton
    Friend WithEvents cmbFrmRt As System.Windows.Forms.ComboBox
    Friend WithEvents bitropt4 As System.Windows.Forms.RadioButton
    Friend WithEvents bitropt1 As System.Windows.Forms.RadioButton
    Friend WithEvents bitropt3 As System.Windows.Forms.RadioButton
    Friend WithEvents bitropt2 As System.Windows.Forms.RadioButton
    Friend WithEvents resopt01 As System.Windows.Forms.RadioButton
    Friend WithEvents resopt02 As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents manubitr As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents audiopcm As System.Windows.Forms.RadioButton
    Friend WithEvents audiomp3 As System.Windows.Forms.RadioButton
    Friend WithEvents audioac3 As System.Windows.Forms.RadioButton
    Friend WithEvents formopt3 As System.Windows.Forms.RadioButton
    Friend WithEvents SaveFileDialog2 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents bitropt5 As System.Windows.Forms.RadioButton
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Label3 As System.Windows.Forms.Label

End Class
