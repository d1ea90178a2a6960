<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Setup_Form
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Setup_Form))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Cmd_Exit = New System.Windows.Forms.Button()
        Me.Cmd_Uninstall = New System.Windows.Forms.Button()
        Me.Cmd_Install = New System.Windows.Forms.Button()
        Me.Message_Label = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Console_Option = New System.Windows.Forms.RadioButton()
        Me.Integration_Option = New System.Windows.Forms.RadioButton()
        Me.Screen_Timer = New System.Windows.Forms.Timer(Me.components)
        Me.Integration_Install_Worker = New System.ComponentModel.BackgroundWorker()
        Me.Get_Manifests_Worker = New System.ComponentModel.BackgroundWorker()
        Me.Console_Install_Worker = New System.ComponentModel.BackgroundWorker()
        Me.Console_Uninstall_Worker = New System.ComponentModel.BackgroundWorker()
        Me.Integration_Uninstall_Worker = New System.ComponentModel.BackgroundWorker()
        Me.Button_Highlighter = New System.Windows.Forms.Timer(Me.components)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(36, 60)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(251, 140)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BackColor = System.Drawing.Color.Teal
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Font = New System.Drawing.Font("Sans Serif Collection", 11.999998!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(325, 41)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "LANVERO"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial Rounded MT Bold", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.DarkSlateGray
        Me.Label2.Location = New System.Drawing.Point(157, 203)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(130, 33)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "installer"
        '
        'Cmd_Exit
        '
        Me.Cmd_Exit.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd_Exit.Location = New System.Drawing.Point(211, 349)
        Me.Cmd_Exit.Name = "Cmd_Exit"
        Me.Cmd_Exit.Size = New System.Drawing.Size(95, 37)
        Me.Cmd_Exit.TabIndex = 5
        Me.Cmd_Exit.Text = "Exit"
        Me.Cmd_Exit.UseVisualStyleBackColor = True
        '
        'Cmd_Uninstall
        '
        Me.Cmd_Uninstall.BackColor = System.Drawing.Color.White
        Me.Cmd_Uninstall.Enabled = False
        Me.Cmd_Uninstall.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd_Uninstall.Location = New System.Drawing.Point(108, 349)
        Me.Cmd_Uninstall.Name = "Cmd_Uninstall"
        Me.Cmd_Uninstall.Size = New System.Drawing.Size(95, 37)
        Me.Cmd_Uninstall.TabIndex = 6
        Me.Cmd_Uninstall.Text = "Uninstall"
        Me.Cmd_Uninstall.UseVisualStyleBackColor = False
        '
        'Cmd_Install
        '
        Me.Cmd_Install.BackColor = System.Drawing.Color.White
        Me.Cmd_Install.Enabled = False
        Me.Cmd_Install.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd_Install.Location = New System.Drawing.Point(5, 349)
        Me.Cmd_Install.Name = "Cmd_Install"
        Me.Cmd_Install.Size = New System.Drawing.Size(95, 37)
        Me.Cmd_Install.TabIndex = 7
        Me.Cmd_Install.Text = "Install"
        Me.Cmd_Install.UseVisualStyleBackColor = False
        '
        'Message_Label
        '
        Me.Message_Label.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Message_Label.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Message_Label.ForeColor = System.Drawing.Color.MediumBlue
        Me.Message_Label.Location = New System.Drawing.Point(5, 250)
        Me.Message_Label.Name = "Message_Label"
        Me.Message_Label.Size = New System.Drawing.Size(301, 23)
        Me.Message_Label.TabIndex = 8
        Me.Message_Label.Text = "Select PelbeVex Option"
        Me.Message_Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BackColor = System.Drawing.Color.LightSalmon
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.LightSalmon
        Me.Label4.Location = New System.Drawing.Point(5, 246)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(301, 2)
        Me.Label4.TabIndex = 9
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BackColor = System.Drawing.Color.LightSalmon
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.MediumBlue
        Me.Label5.Location = New System.Drawing.Point(5, 275)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(301, 2)
        Me.Label5.TabIndex = 10
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Console_Option
        '
        Me.Console_Option.AutoSize = True
        Me.Console_Option.Enabled = False
        Me.Console_Option.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Console_Option.Location = New System.Drawing.Point(62, 289)
        Me.Console_Option.Name = "Console_Option"
        Me.Console_Option.Size = New System.Drawing.Size(173, 25)
        Me.Console_Option.TabIndex = 11
        Me.Console_Option.Text = "PelbeVex Console"
        Me.Console_Option.UseVisualStyleBackColor = True
        '
        'Integration_Option
        '
        Me.Integration_Option.AutoSize = True
        Me.Integration_Option.Enabled = False
        Me.Integration_Option.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Integration_Option.Location = New System.Drawing.Point(62, 315)
        Me.Integration_Option.Name = "Integration_Option"
        Me.Integration_Option.Size = New System.Drawing.Size(193, 25)
        Me.Integration_Option.TabIndex = 12
        Me.Integration_Option.Text = "PelbeVex Integration"
        Me.Integration_Option.UseVisualStyleBackColor = True
        '
        'Screen_Timer
        '
        Me.Screen_Timer.Enabled = True
        Me.Screen_Timer.Interval = 500
        '
        'Integration_Install_Worker
        '
        '
        'Get_Manifests_Worker
        '
        '
        'Console_Install_Worker
        '
        '
        'Console_Uninstall_Worker
        '
        '
        'Integration_Uninstall_Worker
        '
        '
        'Button_Highlighter
        '
        Me.Button_Highlighter.Enabled = True
        '
        'Setup_Form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(311, 398)
        Me.ControlBox = False
        Me.Controls.Add(Me.Integration_Option)
        Me.Controls.Add(Me.Console_Option)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Message_Label)
        Me.Controls.Add(Me.Cmd_Install)
        Me.Controls.Add(Me.Cmd_Uninstall)
        Me.Controls.Add(Me.Cmd_Exit)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(317, 404)
        Me.Name = "Setup_Form"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Cmd_Exit As Button
    Friend WithEvents Cmd_Uninstall As Button
    Friend WithEvents Cmd_Install As Button
    Friend WithEvents Message_Label As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Console_Option As RadioButton
    Friend WithEvents Integration_Option As RadioButton
    Friend WithEvents Screen_Timer As Timer
    Friend WithEvents Integration_Install_Worker As System.ComponentModel.BackgroundWorker
    Friend WithEvents Get_Manifests_Worker As System.ComponentModel.BackgroundWorker
    Friend WithEvents Console_Install_Worker As System.ComponentModel.BackgroundWorker
    Friend WithEvents Console_Uninstall_Worker As System.ComponentModel.BackgroundWorker
    Friend WithEvents Integration_Uninstall_Worker As System.ComponentModel.BackgroundWorker
    Friend WithEvents Button_Highlighter As Timer
End Class
