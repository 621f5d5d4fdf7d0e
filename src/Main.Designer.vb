<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.btn_Run = New System.Windows.Forms.Button
        Me.btn_Exit = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.tb_ME2Path = New System.Windows.Forms.TextBox
        Me.btn_Browse = New System.Windows.Forms.Button
        Me.lbl_Website = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.tb_EXEName = New System.Windows.Forms.TextBox
        Me.btn_UseDefaultEXE = New System.Windows.Forms.Button
        Me.btn_Help = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btn_Run
        '
        Me.btn_Run.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Run.Location = New System.Drawing.Point(8, 120)
        Me.btn_Run.Name = "btn_Run"
        Me.btn_Run.Size = New System.Drawing.Size(352, 40)
        Me.btn_Run.TabIndex = 2
        Me.btn_Run.Text = "Run game"
        Me.btn_Run.UseVisualStyleBackColor = True
        '
        'btn_Exit
        '
        Me.btn_Exit.Location = New System.Drawing.Point(480, 120)
        Me.btn_Exit.Name = "btn_Exit"
        Me.btn_Exit.Size = New System.Drawing.Size(104, 40)
        Me.btn_Exit.TabIndex = 3
        Me.btn_Exit.Text = "Exit"
        Me.btn_Exit.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(114, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Path to Mass Effect 2:"
        '
        'tb_ME2Path
        '
        Me.tb_ME2Path.Location = New System.Drawing.Point(8, 24)
        Me.tb_ME2Path.Name = "tb_ME2Path"
        Me.tb_ME2Path.ReadOnly = True
        Me.tb_ME2Path.Size = New System.Drawing.Size(504, 21)
        Me.tb_ME2Path.TabIndex = 6
        '
        'btn_Browse
        '
        Me.btn_Browse.Image = CType(resources.GetObject("btn_Browse.Image"), System.Drawing.Image)
        Me.btn_Browse.Location = New System.Drawing.Point(520, 16)
        Me.btn_Browse.Name = "btn_Browse"
        Me.btn_Browse.Size = New System.Drawing.Size(64, 40)
        Me.btn_Browse.TabIndex = 7
        Me.btn_Browse.UseVisualStyleBackColor = True
        '
        'lbl_Website
        '
        Me.lbl_Website.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Website.Location = New System.Drawing.Point(152, 168)
        Me.lbl_Website.Name = "lbl_Website"
        Me.lbl_Website.Size = New System.Drawing.Size(141, 22)
        Me.lbl_Website.TabIndex = 8
        Me.lbl_Website.Text = "www.gamer-tools.example"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 168)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(144, 22)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "For news and updates, visit: "
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 56)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(159, 13)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Use different executable name:"
        '
        'tb_EXEName
        '
        Me.tb_EXEName.Location = New System.Drawing.Point(8, 72)
        Me.tb_EXEName.Name = "tb_EXEName"
        Me.tb_EXEName.Size = New System.Drawing.Size(504, 21)
        Me.tb_EXEName.TabIndex = 13
        '
        'btn_UseDefaultEXE
        '
        Me.btn_UseDefaultEXE.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_UseDefaultEXE.Location = New System.Drawing.Point(520, 64)
        Me.btn_UseDefaultEXE.Name = "btn_UseDefaultEXE"
        Me.btn_UseDefaultEXE.Size = New System.Drawing.Size(64, 40)
        Me.btn_UseDefaultEXE.TabIndex = 14
        Me.btn_UseDefaultEXE.Text = "Use default EXE name"
        Me.btn_UseDefaultEXE.UseVisualStyleBackColor = True
        '
        'btn_Help
        '
        Me.btn_Help.Location = New System.Drawing.Point(368, 120)
        Me.btn_Help.Name = "btn_Help"
        Me.btn_Help.Size = New System.Drawing.Size(104, 40)
        Me.btn_Help.TabIndex = 15
        Me.btn_Help.Text = "Help"
        Me.btn_Help.UseVisualStyleBackColor = True
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(592, 194)
        Me.ControlBox = False
        Me.Controls.Add(Me.btn_Help)
        Me.Controls.Add(Me.btn_Exit)
        Me.Controls.Add(Me.btn_Run)
        Me.Controls.Add(Me.btn_UseDefaultEXE)
        Me.Controls.Add(Me.tb_EXEName)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lbl_Website)
        Me.Controls.Add(Me.btn_Browse)
        Me.Controls.Add(Me.tb_ME2Path)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Mass Affinity v0.2"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btn_Run As System.Windows.Forms.Button
    Friend WithEvents btn_Exit As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tb_ME2Path As System.Windows.Forms.TextBox
    Friend WithEvents btn_Browse As System.Windows.Forms.Button
    Friend WithEvents lbl_Website As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tb_EXEName As System.Windows.Forms.TextBox
    Friend WithEvents btn_UseDefaultEXE As System.Windows.Forms.Button
    Friend WithEvents btn_Help As System.Windows.Forms.Button

End Class
