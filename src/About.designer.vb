<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class About
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(About))
        Me.PIC_ZenviNor = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.txtLicense = New System.Windows.Forms.TextBox()
        Me.btnCopyLicense = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        CType(Me.PIC_ZenviNor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PIC_ZenviNor
        '
        Me.PIC_ZenviNor.Image = CType(resources.GetObject("PIC_ZenviNor.Image"), System.Drawing.Image)
        Me.PIC_ZenviNor.InitialImage = CType(resources.GetObject("PIC_ZenviNor.InitialImage"), System.Drawing.Image)
        Me.PIC_ZenviNor.Location = New System.Drawing.Point(12, 11)
        Me.PIC_ZenviNor.Name = "PIC_ZenviNor"
        Me.PIC_ZenviNor.Size = New System.Drawing.Size(115, 89)
        Me.PIC_ZenviNor.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PIC_ZenviNor.TabIndex = 0
        Me.PIC_ZenviNor.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.Label1.Location = New System.Drawing.Point(145, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(121, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Startup Suite V1.00"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.Label2.Location = New System.Drawing.Point(143, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(133, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Copyright © 2024-2026"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.LinkLabel1.Location = New System.Drawing.Point(145, 67)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(133, 13)
        Me.LinkLabel1.TabIndex = 3
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "https://www.zenvinor.example"
        '
        'txtLicense
        '
        Me.txtLicense.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.txtLicense.Location = New System.Drawing.Point(12, 105)
        Me.txtLicense.Multiline = True
        Me.txtLicense.Name = "txtLicense"
        Me.txtLicense.ReadOnly = True
        Me.txtLicense.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtLicense.Size = New System.Drawing.Size(536, 170)
        Me.txtLicense.TabIndex = 4
        '
        'btnCopyLicense
        '
        Me.btnCopyLicense.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.btnCopyLicense.Location = New System.Drawing.Point(12, 285)
        Me.btnCopyLicense.Name = "btnCopyLicense"
        Me.btnCopyLicense.Size = New System.Drawing.Size(90, 30)
        Me.btnCopyLicense.TabIndex = 5
        Me.btnCopyLicense.Text = "Copy"
        Me.btnCopyLicense.UseVisualStyleBackColor = True
        '
        'btnActivate
        '
        Me.btnActivate = New System.Windows.Forms.Button()
        Me.btnActivate.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.btnActivate.Location = New System.Drawing.Point(290, 285)
        Me.btnActivate.Name = "btnActivate"
        Me.btnActivate.Size = New System.Drawing.Size(120, 30)
        Me.btnActivate.TabIndex = 6
        Me.btnActivate.Text = "Activate License"
        Me.btnActivate.UseVisualStyleBackColor = True
        '
        'btnUnregister
        '
        Me.btnUnregister = New System.Windows.Forms.Button()
        Me.btnUnregister.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.btnUnregister.Location = New System.Drawing.Point(420, 285)
        Me.btnUnregister.Name = "btnUnregister"
        Me.btnUnregister.Size = New System.Drawing.Size(120, 30)
        Me.btnUnregister.TabIndex = 7
        Me.btnUnregister.Text = "Unregister"
        Me.btnUnregister.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.btnOK.Location = New System.Drawing.Point(473, 325)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 30)
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'About
        '
        Me.ClientSize = New System.Drawing.Size(560, 370)
        Me.Controls.Add(Me.btnUnregister)
        Me.Controls.Add(Me.btnActivate)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCopyLicense)
        Me.Controls.Add(Me.txtLicense)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PIC_ZenviNor)
        Me.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "About"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About"
        CType(Me.PIC_ZenviNor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PIC_ZenviNor As PictureBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents LinkLabel1 As LinkLabel
    Friend WithEvents txtLicense As TextBox
    Friend WithEvents btnCopyLicense As Button
    Friend WithEvents btnOK As Button
    Friend WithEvents btnActivate As Button
    Friend WithEvents btnUnregister As Button
End Class
