Partial Class frm_EmFromLibrary
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txt_filename = New System.Windows.Forms.TextBox
        Me.UltraButton1 = New Infragistics.Win.Misc.UltraButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txt_Adur = New System.Windows.Forms.TextBox
        Me.txt_Acal = New System.Windows.Forms.TextBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txt_Gdur = New System.Windows.Forms.TextBox
        Me.txt_Gcal = New System.Windows.Forms.TextBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.txt_Pdur = New System.Windows.Forms.TextBox
        Me.txt_Pcal = New System.Windows.Forms.TextBox
        Me.btn_create = New Infragistics.Win.Misc.UltraButton
        Me.lbl_filename = New System.Windows.Forms.Label
        Me.lbl_description = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.ProgressBar1 = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'txt_filename
        '
        Me.txt_filename.Location = New System.Drawing.Point(105, 12)
        Me.txt_filename.Name = "txt_filename"
        Me.txt_filename.Size = New System.Drawing.Size(325, 20)
        Me.txt_filename.TabIndex = 0
        Me.txt_filename.Text = ""
        '
        'UltraButton1
        '
        Me.UltraButton1.Location = New System.Drawing.Point(435, 9)
        Me.UltraButton1.Name = "UltraButton1"
        Me.UltraButton1.Size = New System.Drawing.Size(35, 25)
        Me.UltraButton1.TabIndex = 1
        Me.UltraButton1.Text = "..."
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txt_Adur)
        Me.GroupBox1.Controls.Add(Me.txt_Acal)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 150)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(460, 85)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Aerial"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(10, 53)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 15)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Durations"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(10, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 15)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Calibers"
        '
        'txt_Adur
        '
        Me.txt_Adur.Location = New System.Drawing.Point(135, 50)
        Me.txt_Adur.Name = "txt_Adur"
        Me.txt_Adur.Size = New System.Drawing.Size(315, 20)
        Me.txt_Adur.TabIndex = 1
        Me.txt_Adur.Text = "2000,2500,3000,3000,3250,3500,4000,5000,7000"
        '
        'txt_Acal
        '
        Me.txt_Acal.Location = New System.Drawing.Point(135, 20)
        Me.txt_Acal.Name = "txt_Acal"
        Me.txt_Acal.Size = New System.Drawing.Size(315, 20)
        Me.txt_Acal.TabIndex = 0
        Me.txt_Acal.Text = "50,60,75,100,125,150,200,250,300"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.txt_Gdur)
        Me.GroupBox2.Controls.Add(Me.txt_Gcal)
        Me.GroupBox2.Location = New System.Drawing.Point(10, 245)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(460, 85)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Ground"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(10, 53)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 15)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Durations"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(10, 25)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 15)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Calibers"
        '
        'txt_Gdur
        '
        Me.txt_Gdur.Location = New System.Drawing.Point(135, 50)
        Me.txt_Gdur.Name = "txt_Gdur"
        Me.txt_Gdur.Size = New System.Drawing.Size(315, 20)
        Me.txt_Gdur.TabIndex = 1
        Me.txt_Gdur.Text = "2000,3000,3250,3250,3500,3500,3500,4000"
        '
        'txt_Gcal
        '
        Me.txt_Gcal.Location = New System.Drawing.Point(135, 20)
        Me.txt_Gcal.Name = "txt_Gcal"
        Me.txt_Gcal.Size = New System.Drawing.Size(315, 20)
        Me.txt_Gcal.TabIndex = 0
        Me.txt_Gcal.Text = "20,30,40,45,50,60,75,100"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.txt_Pdur)
        Me.GroupBox3.Controls.Add(Me.txt_Pcal)
        Me.GroupBox3.Location = New System.Drawing.Point(10, 340)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(460, 85)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Patterns"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(10, 53)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 15)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Durations"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(10, 25)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(100, 15)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Calibers"
        '
        'txt_Pdur
        '
        Me.txt_Pdur.Location = New System.Drawing.Point(135, 50)
        Me.txt_Pdur.Name = "txt_Pdur"
        Me.txt_Pdur.Size = New System.Drawing.Size(315, 20)
        Me.txt_Pdur.TabIndex = 1
        Me.txt_Pdur.Text = "2500,2500,3000,3250,3500,4000"
        '
        'txt_Pcal
        '
        Me.txt_Pcal.Location = New System.Drawing.Point(135, 20)
        Me.txt_Pcal.Name = "txt_Pcal"
        Me.txt_Pcal.Size = New System.Drawing.Size(315, 20)
        Me.txt_Pcal.TabIndex = 0
        Me.txt_Pcal.Text = "75,100,125,150,200,250"
        '
        'btn_create
        '
        Me.btn_create.Location = New System.Drawing.Point(380, 430)
        Me.btn_create.Name = "btn_create"
        Me.btn_create.Size = New System.Drawing.Size(90, 25)
        Me.btn_create.TabIndex = 5
        Me.btn_create.Text = "Create"
        '
        'lbl_filename
        '
        Me.lbl_filename.Location = New System.Drawing.Point(5, 15)
        Me.lbl_filename.Name = "lbl_filename"
        Me.lbl_filename.Size = New System.Drawing.Size(100, 15)
        Me.lbl_filename.TabIndex = 6
        Me.lbl_filename.Text = "Filename"
        '
        'lbl_description
        '
        Me.lbl_description.Location = New System.Drawing.Point(15, 110)
        Me.lbl_description.Name = "lbl_description"
        Me.lbl_description.Size = New System.Drawing.Size(455, 25)
        Me.lbl_description.TabIndex = 7
        Me.lbl_description.Text = "Filename"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.RadioButton2)
        Me.GroupBox4.Controls.Add(Me.RadioButton1)
        Me.GroupBox4.Location = New System.Drawing.Point(15, 35)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(460, 55)
        Me.GroupBox4.TabIndex = 8
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "File Type"
        '
        'RadioButton2
        '
        Me.RadioButton2.Location = New System.Drawing.Point(265, 25)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(155, 24)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.Text = "Fx Generator Format"
        '
        'RadioButton1
        '
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(35, 25)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(155, 24)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Show Director Format"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(10, 430)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(365, 25)
        Me.ProgressBar1.TabIndex = 9
        Me.ProgressBar1.Text = "[Formatted]"
        '
        'frm_EmFromLibrary
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(482, 464)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.lbl_description)
        Me.Controls.Add(Me.lbl_filename)
        Me.Controls.Add(Me.btn_create)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.UltraButton1)
        Me.Controls.Add(Me.txt_filename)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_EmFromLibrary"
        Me.Text = "Effects Manager from Library"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents txt_filename As System.Windows.Forms.TextBox
    Friend WithEvents UltraButton1 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txt_Acal As System.Windows.Forms.TextBox
    Friend WithEvents txt_Adur As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txt_Gdur As System.Windows.Forms.TextBox
    Friend WithEvents txt_Gcal As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txt_Pdur As System.Windows.Forms.TextBox
    Friend WithEvents lbl_filename As System.Windows.Forms.Label
    Friend WithEvents lbl_description As System.Windows.Forms.Label
    Friend WithEvents btn_create As Infragistics.Win.Misc.UltraButton
    Friend WithEvents txt_Pcal As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents ProgressBar1 As Infragistics.Win.UltraWinProgressBar.UltraProgressBar
End Class
