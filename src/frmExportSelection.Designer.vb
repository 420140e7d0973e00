Partial Class frmExportSelection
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

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb1 As System.Windows.Forms.RadioButton
    Friend WithEvents Rb2 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents destFolder As System.Windows.Forms.TextBox
    Friend WithEvents UltraButton1 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents InstructionsText As System.Windows.Forms.Label
    Friend WithEvents btnExport As Infragistics.Win.Misc.UltraButton
    Friend WithEvents exportList As System.Windows.Forms.ListView

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExportSelection))
        Me.exportList = New System.Windows.Forms.ListView
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Rb2 = New System.Windows.Forms.RadioButton
        Me.Rb1 = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.UltraButton1 = New Infragistics.Win.Misc.UltraButton
        Me.destFolder = New System.Windows.Forms.TextBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.InstructionsText = New System.Windows.Forms.Label
        Me.btnExport = New Infragistics.Win.Misc.UltraButton
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'exportList
        '
        Me.exportList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.exportList.CheckBoxes = True
        Me.exportList.GridLines = True
        Me.exportList.Location = New System.Drawing.Point(5, 20)
        Me.exportList.Name = "exportList"
        Me.exportList.Size = New System.Drawing.Size(275, 370)
        Me.exportList.TabIndex = 0
        Me.exportList.UseCompatibleStateImageBehavior = False
        Me.exportList.View = System.Windows.Forms.View.List
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Rb2)
        Me.GroupBox1.Controls.Add(Me.Rb1)
        Me.GroupBox1.Location = New System.Drawing.Point(295, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(250, 59)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Display"
        '
        'Rb2
        '
        Me.Rb2.Location = New System.Drawing.Point(140, 25)
        Me.Rb2.Name = "Rb2"
        Me.Rb2.Size = New System.Drawing.Size(100, 15)
        Me.Rb2.TabIndex = 1
        Me.Rb2.Text = "Patterns"
        '
        'Rb1
        '
        Me.Rb1.Location = New System.Drawing.Point(10, 25)
        Me.Rb1.Name = "Rb1"
        Me.Rb1.Size = New System.Drawing.Size(100, 15)
        Me.Rb1.TabIndex = 0
        Me.Rb1.Text = "Effects"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.UltraButton1)
        Me.GroupBox2.Controls.Add(Me.destFolder)
        Me.GroupBox2.Location = New System.Drawing.Point(295, 90)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(250, 55)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Destination Folder "
        '
        'UltraButton1
        '
        Me.UltraButton1.Location = New System.Drawing.Point(215, 20)
        Me.UltraButton1.Name = "UltraButton1"
        Me.UltraButton1.Size = New System.Drawing.Size(25, 20)
        Me.UltraButton1.TabIndex = 1
        Me.UltraButton1.Text = "..."
        '
        'destFolder
        '
        Me.destFolder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.destFolder.Location = New System.Drawing.Point(5, 20)
        Me.destFolder.Name = "destFolder"
        Me.destFolder.Size = New System.Drawing.Size(205, 20)
        Me.destFolder.TabIndex = 0
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.InstructionsText)
        Me.GroupBox3.Location = New System.Drawing.Point(295, 155)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(250, 210)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "GroupBox3"
        '
        'InstructionsText
        '
        Me.InstructionsText.Location = New System.Drawing.Point(10, 20)
        Me.InstructionsText.Name = "InstructionsText"
        Me.InstructionsText.Size = New System.Drawing.Size(230, 180)
        Me.InstructionsText.TabIndex = 3
        Me.InstructionsText.Text = "Label1"
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(450, 370)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(95, 20)
        Me.btnExport.TabIndex = 4
        Me.btnExport.Text = "Export"
        '
        'frmExportSelection
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(567, 398)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.exportList)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmExportSelection"
        Me.Text = "Export Selection"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
