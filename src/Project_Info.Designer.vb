<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Project_Info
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
        LBL_Projectname = New Label()
        TXT_Projectname = New TextBox()
        TXT_EplanVersion = New TextBox()
        Label1 = New Label()
        TXT_ProjectPath = New TextBox()
        Label2 = New Label()
        TXT_ProjectType = New TextBox()
        Label3 = New Label()
        TXT_ProjectBackupPath = New TextBox()
        Label5 = New Label()
        GroupBox1 = New GroupBox()
        TXT_ProjectDescription = New TextBox()
        Label24 = New Label()
        TXT_Builnr = New TextBox()
        TXT_Dongle = New TextBox()
        Label9 = New Label()
        Label8 = New Label()
        Label23 = New Label()
        Label18 = New Label()
        Label22 = New Label()
        Label16 = New Label()
        Label21 = New Label()
        Label17 = New Label()
        Label4 = New Label()
        Label20 = New Label()
        Label15 = New Label()
        Label13 = New Label()
        TXT_LastEditorEmail = New TextBox()
        TXT_ProjectReportpages = New TextBox()
        TXT_LastEditTime = New TextBox()
        TXT_Project_lasteditDate = New TextBox()
        TXT_ProjectTotalPages = New TextBox()
        TXT_CreationTime = New TextBox()
        TXT_ProjectCreationDate = New TextBox()
        TXT_ProjectLastEditor = New TextBox()
        TXT_ProjectSourceLanguage = New TextBox()
        Label19 = New Label()
        TXT_ProjectCreatedPages = New TextBox()
        TXT_ProjectCreator = New TextBox()
        TXT_BasicProject = New TextBox()
        TXT_ProjectExtension = New TextBox()
        GroupBox2 = New GroupBox()
        GroupBox3 = New GroupBox()
        Label10 = New Label()
        TXT_ClientName = New TextBox()
        TextBox8 = New TextBox()
        Label11 = New Label()
        Label12 = New Label()
        TXT_ClientAddress1 = New TextBox()
        TextBox10 = New TextBox()
        Label14 = New Label()
        TXT_ClientAddress2 = New TextBox()
        GroupBox1.SuspendLayout()
        GroupBox2.SuspendLayout()
        GroupBox3.SuspendLayout()
        SuspendLayout()
        ' 
        ' LBL_Projectname
        ' 
        LBL_Projectname.AutoSize = True
        LBL_Projectname.Location = New Point(9, 25)
        LBL_Projectname.Name = "LBL_Projectname"
        LBL_Projectname.Size = New Size(82, 15)
        LBL_Projectname.TabIndex = 0
        LBL_Projectname.Text = "Project Name:"
        ' 
        ' TXT_Projectname
        ' 
        TXT_Projectname.Location = New Point(125, 22)
        TXT_Projectname.Name = "TXT_Projectname"
        TXT_Projectname.Size = New Size(543, 23)
        TXT_Projectname.TabIndex = 1
        ' 
        ' TXT_EplanVersion
        ' 
        TXT_EplanVersion.Location = New Point(97, 107)
        TXT_EplanVersion.Name = "TXT_EplanVersion"
        TXT_EplanVersion.Size = New Size(118, 23)
        TXT_EplanVersion.TabIndex = 3
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(9, 110)
        Label1.Name = "Label1"
        Label1.Size = New Size(80, 15)
        Label1.TabIndex = 2
        Label1.Text = "Eplan Version:"
        ' 
        ' TXT_ProjectPath
        ' 
        TXT_ProjectPath.Location = New Point(97, 16)
        TXT_ProjectPath.Name = "TXT_ProjectPath"
        TXT_ProjectPath.Size = New Size(571, 23)
        TXT_ProjectPath.TabIndex = 7
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(9, 19)
        Label2.Name = "Label2"
        Label2.Size = New Size(74, 15)
        Label2.TabIndex = 6
        Label2.Text = "Project Path:"
        ' 
        ' TXT_ProjectType
        ' 
        TXT_ProjectType.Location = New Point(97, 136)
        TXT_ProjectType.Name = "TXT_ProjectType"
        TXT_ProjectType.Size = New Size(285, 23)
        TXT_ProjectType.TabIndex = 5
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(9, 139)
        Label3.Name = "Label3"
        Label3.Size = New Size(75, 15)
        Label3.TabIndex = 4
        Label3.Text = "Project Type:"
        ' 
        ' TXT_ProjectBackupPath
        ' 
        TXT_ProjectBackupPath.Location = New Point(97, 45)
        TXT_ProjectBackupPath.Name = "TXT_ProjectBackupPath"
        TXT_ProjectBackupPath.Size = New Size(571, 23)
        TXT_ProjectBackupPath.TabIndex = 9
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Location = New Point(9, 48)
        Label5.Name = "Label5"
        Label5.Size = New Size(76, 15)
        Label5.TabIndex = 8
        Label5.Text = "Backup Path:"
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Controls.Add(TXT_ProjectDescription)
        GroupBox1.Controls.Add(TXT_Projectname)
        GroupBox1.Controls.Add(Label24)
        GroupBox1.Controls.Add(LBL_Projectname)
        GroupBox1.Controls.Add(TXT_Builnr)
        GroupBox1.Controls.Add(TXT_Dongle)
        GroupBox1.Controls.Add(TXT_EplanVersion)
        GroupBox1.Controls.Add(Label9)
        GroupBox1.Controls.Add(Label8)
        GroupBox1.Controls.Add(Label1)
        GroupBox1.Controls.Add(Label23)
        GroupBox1.Controls.Add(Label18)
        GroupBox1.Controls.Add(Label22)
        GroupBox1.Controls.Add(Label16)
        GroupBox1.Controls.Add(Label21)
        GroupBox1.Controls.Add(Label17)
        GroupBox1.Controls.Add(Label4)
        GroupBox1.Controls.Add(Label20)
        GroupBox1.Controls.Add(Label15)
        GroupBox1.Controls.Add(Label13)
        GroupBox1.Controls.Add(TXT_LastEditorEmail)
        GroupBox1.Controls.Add(TXT_ProjectReportpages)
        GroupBox1.Controls.Add(TXT_LastEditTime)
        GroupBox1.Controls.Add(TXT_Project_lasteditDate)
        GroupBox1.Controls.Add(TXT_ProjectTotalPages)
        GroupBox1.Controls.Add(TXT_CreationTime)
        GroupBox1.Controls.Add(TXT_ProjectCreationDate)
        GroupBox1.Controls.Add(TXT_ProjectLastEditor)
        GroupBox1.Controls.Add(TXT_ProjectSourceLanguage)
        GroupBox1.Controls.Add(Label19)
        GroupBox1.Controls.Add(TXT_ProjectCreatedPages)
        GroupBox1.Controls.Add(Label3)
        GroupBox1.Controls.Add(TXT_ProjectCreator)
        GroupBox1.Controls.Add(TXT_BasicProject)
        GroupBox1.Controls.Add(TXT_ProjectExtension)
        GroupBox1.Controls.Add(TXT_ProjectType)
        GroupBox1.Location = New Point(12, 12)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(692, 372)
        GroupBox1.TabIndex = 16
        GroupBox1.TabStop = False
        GroupBox1.Text = "Project Info"
        ' 
        ' TXT_ProjectDescription
        ' 
        TXT_ProjectDescription.Location = New Point(125, 48)
        TXT_ProjectDescription.Multiline = True
        TXT_ProjectDescription.Name = "TXT_ProjectDescription"
        TXT_ProjectDescription.Size = New Size(543, 53)
        TXT_ProjectDescription.TabIndex = 1
        ' 
        ' Label24
        ' 
        Label24.AutoSize = True
        Label24.Location = New Point(9, 51)
        Label24.Name = "Label24"
        Label24.Size = New Size(110, 15)
        Label24.TabIndex = 0
        Label24.Text = "Project Description:"
        ' 
        ' TXT_Builnr
        ' 
        TXT_Builnr.Location = New Point(264, 107)
        TXT_Builnr.Name = "TXT_Builnr"
        TXT_Builnr.Size = New Size(118, 23)
        TXT_Builnr.TabIndex = 3
        ' 
        ' TXT_Dongle
        ' 
        TXT_Dongle.Location = New Point(479, 107)
        TXT_Dongle.Name = "TXT_Dongle"
        TXT_Dongle.Size = New Size(189, 23)
        TXT_Dongle.TabIndex = 3
        ' 
        ' Label9
        ' 
        Label9.AutoSize = True
        Label9.Location = New Point(391, 110)
        Label9.Name = "Label9"
        Label9.Size = New Size(67, 15)
        Label9.TabIndex = 2
        Label9.Text = "Dongle No:"
        ' 
        ' Label8
        ' 
        Label8.AutoSize = True
        Label8.Location = New Point(221, 110)
        Label8.Name = "Label8"
        Label8.Size = New Size(37, 15)
        Label8.TabIndex = 2
        Label8.Text = "Build:"
        ' 
        ' Label23
        ' 
        Label23.AutoSize = True
        Label23.Location = New Point(345, 254)
        Label23.Name = "Label23"
        Label23.Size = New Size(97, 15)
        Label23.TabIndex = 4
        Label23.Text = "Last editor email:"
        ' 
        ' Label18
        ' 
        Label18.AutoSize = True
        Label18.Location = New Point(345, 224)
        Label18.Name = "Label18"
        Label18.Size = New Size(80, 15)
        Label18.TabIndex = 4
        Label18.Text = "Last edit date:"
        ' 
        ' Label22
        ' 
        Label22.AutoSize = True
        Label22.Location = New Point(260, 289)
        Label22.Name = "Label22"
        Label22.Size = New Size(79, 15)
        Label22.TabIndex = 4
        Label22.Text = "Report pages:"
        ' 
        ' Label16
        ' 
        Label16.AutoSize = True
        Label16.Location = New Point(9, 224)
        Label16.Name = "Label16"
        Label16.Size = New Size(81, 15)
        Label16.TabIndex = 4
        Label16.Text = "Creation date:"
        ' 
        ' Label21
        ' 
        Label21.AutoSize = True
        Label21.Location = New Point(468, 289)
        Label21.Name = "Label21"
        Label21.Size = New Size(70, 15)
        Label21.TabIndex = 4
        Label21.Text = "Total Pages:"
        ' 
        ' Label17
        ' 
        Label17.AutoSize = True
        Label17.Location = New Point(345, 197)
        Label17.Name = "Label17"
        Label17.Size = New Size(65, 15)
        Label17.TabIndex = 4
        Label17.Text = "Last editor:"
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Location = New Point(10, 333)
        Label4.Name = "Label4"
        Label4.Size = New Size(101, 15)
        Label4.TabIndex = 4
        Label4.Text = "Source Language:"
        ' 
        ' Label20
        ' 
        Label20.AutoSize = True
        Label20.Location = New Point(9, 289)
        Label20.Name = "Label20"
        Label20.Size = New Size(85, 15)
        Label20.TabIndex = 4
        Label20.Text = "Created Pages:"
        ' 
        ' Label15
        ' 
        Label15.AutoSize = True
        Label15.Location = New Point(9, 197)
        Label15.Name = "Label15"
        Label15.Size = New Size(49, 15)
        Label15.TabIndex = 4
        Label15.Text = "Creator:"
        ' 
        ' Label13
        ' 
        Label13.AutoSize = True
        Label13.Location = New Point(9, 168)
        Label13.Name = "Label13"
        Label13.Size = New Size(74, 15)
        Label13.TabIndex = 4
        Label13.Text = "Basic Project"
        ' 
        ' TXT_LastEditorEmail
        ' 
        TXT_LastEditorEmail.Location = New Point(440, 251)
        TXT_LastEditorEmail.Name = "TXT_LastEditorEmail"
        TXT_LastEditorEmail.Size = New Size(228, 23)
        TXT_LastEditorEmail.TabIndex = 5
        ' 
        ' TXT_ProjectReportpages
        ' 
        TXT_ProjectReportpages.Location = New Point(349, 286)
        TXT_ProjectReportpages.Name = "TXT_ProjectReportpages"
        TXT_ProjectReportpages.Size = New Size(113, 23)
        TXT_ProjectReportpages.TabIndex = 5
        ' 
        ' TXT_LastEditTime
        ' 
        TXT_LastEditTime.Location = New Point(561, 221)
        TXT_LastEditTime.Name = "TXT_LastEditTime"
        TXT_LastEditTime.Size = New Size(107, 23)
        TXT_LastEditTime.TabIndex = 5
        ' 
        ' TXT_Project_lasteditDate
        ' 
        TXT_Project_lasteditDate.Location = New Point(440, 221)
        TXT_Project_lasteditDate.Name = "TXT_Project_lasteditDate"
        TXT_Project_lasteditDate.Size = New Size(115, 23)
        TXT_Project_lasteditDate.TabIndex = 5
        ' 
        ' TXT_ProjectTotalPages
        ' 
        TXT_ProjectTotalPages.Location = New Point(544, 286)
        TXT_ProjectTotalPages.Name = "TXT_ProjectTotalPages"
        TXT_ProjectTotalPages.Size = New Size(124, 23)
        TXT_ProjectTotalPages.TabIndex = 5
        ' 
        ' TXT_CreationTime
        ' 
        TXT_CreationTime.Location = New Point(221, 221)
        TXT_CreationTime.Name = "TXT_CreationTime"
        TXT_CreationTime.Size = New Size(118, 23)
        TXT_CreationTime.TabIndex = 5
        ' 
        ' TXT_ProjectCreationDate
        ' 
        TXT_ProjectCreationDate.Location = New Point(97, 221)
        TXT_ProjectCreationDate.Name = "TXT_ProjectCreationDate"
        TXT_ProjectCreationDate.Size = New Size(118, 23)
        TXT_ProjectCreationDate.TabIndex = 5
        ' 
        ' TXT_ProjectLastEditor
        ' 
        TXT_ProjectLastEditor.Location = New Point(440, 194)
        TXT_ProjectLastEditor.Name = "TXT_ProjectLastEditor"
        TXT_ProjectLastEditor.Size = New Size(228, 23)
        TXT_ProjectLastEditor.TabIndex = 5
        ' 
        ' TXT_ProjectSourceLanguage
        ' 
        TXT_ProjectSourceLanguage.Location = New Point(117, 330)
        TXT_ProjectSourceLanguage.Name = "TXT_ProjectSourceLanguage"
        TXT_ProjectSourceLanguage.Size = New Size(222, 23)
        TXT_ProjectSourceLanguage.TabIndex = 5
        ' 
        ' Label19
        ' 
        Label19.AutoSize = True
        Label19.Location = New Point(391, 142)
        Label19.Name = "Label19"
        Label19.Size = New Size(100, 15)
        Label19.TabIndex = 4
        Label19.Text = "Project extension:"
        ' 
        ' TXT_ProjectCreatedPages
        ' 
        TXT_ProjectCreatedPages.Location = New Point(117, 286)
        TXT_ProjectCreatedPages.Name = "TXT_ProjectCreatedPages"
        TXT_ProjectCreatedPages.Size = New Size(118, 23)
        TXT_ProjectCreatedPages.TabIndex = 5
        ' 
        ' TXT_ProjectCreator
        ' 
        TXT_ProjectCreator.Location = New Point(97, 194)
        TXT_ProjectCreator.Name = "TXT_ProjectCreator"
        TXT_ProjectCreator.Size = New Size(242, 23)
        TXT_ProjectCreator.TabIndex = 5
        ' 
        ' TXT_BasicProject
        ' 
        TXT_BasicProject.Location = New Point(97, 165)
        TXT_BasicProject.Name = "TXT_BasicProject"
        TXT_BasicProject.Size = New Size(571, 23)
        TXT_BasicProject.TabIndex = 5
        ' 
        ' TXT_ProjectExtension
        ' 
        TXT_ProjectExtension.Location = New Point(497, 139)
        TXT_ProjectExtension.Name = "TXT_ProjectExtension"
        TXT_ProjectExtension.Size = New Size(171, 23)
        TXT_ProjectExtension.TabIndex = 5
        ' 
        ' GroupBox2
        ' 
        GroupBox2.Controls.Add(Label2)
        GroupBox2.Controls.Add(TXT_ProjectPath)
        GroupBox2.Controls.Add(Label5)
        GroupBox2.Controls.Add(TXT_ProjectBackupPath)
        GroupBox2.Location = New Point(12, 437)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New Size(692, 86)
        GroupBox2.TabIndex = 17
        GroupBox2.TabStop = False
        GroupBox2.Text = "Paths"
        ' 
        ' GroupBox3
        ' 
        GroupBox3.Controls.Add(Label10)
        GroupBox3.Controls.Add(TXT_ClientName)
        GroupBox3.Controls.Add(TextBox8)
        GroupBox3.Controls.Add(Label11)
        GroupBox3.Controls.Add(Label12)
        GroupBox3.Controls.Add(TXT_ClientAddress1)
        GroupBox3.Controls.Add(TextBox10)
        GroupBox3.Controls.Add(Label14)
        GroupBox3.Controls.Add(TXT_ClientAddress2)
        GroupBox3.Location = New Point(12, 529)
        GroupBox3.Name = "GroupBox3"
        GroupBox3.Size = New Size(692, 190)
        GroupBox3.TabIndex = 18
        GroupBox3.TabStop = False
        GroupBox3.Text = "Client Data"
        ' 
        ' Label10
        ' 
        Label10.AutoSize = True
        Label10.Location = New Point(9, 19)
        Label10.Name = "Label10"
        Label10.Size = New Size(73, 15)
        Label10.TabIndex = 6
        Label10.Text = "Client Name"
        ' 
        ' TXT_ClientName
        ' 
        TXT_ClientName.Location = New Point(97, 16)
        TXT_ClientName.Name = "TXT_ClientName"
        TXT_ClientName.Size = New Size(571, 23)
        TXT_ClientName.TabIndex = 7
        ' 
        ' TextBox8
        ' 
        TextBox8.Location = New Point(97, 132)
        TextBox8.Name = "TextBox8"
        TextBox8.Size = New Size(571, 23)
        TextBox8.TabIndex = 15
        ' 
        ' Label11
        ' 
        Label11.AutoSize = True
        Label11.Location = New Point(9, 48)
        Label11.Name = "Label11"
        Label11.Size = New Size(86, 15)
        Label11.TabIndex = 8
        Label11.Text = "Client Address:"
        ' 
        ' Label12
        ' 
        Label12.AutoSize = True
        Label12.Location = New Point(9, 135)
        Label12.Name = "Label12"
        Label12.Size = New Size(82, 15)
        Label12.TabIndex = 14
        Label12.Text = "Project Name:"
        ' 
        ' TXT_ClientAddress1
        ' 
        TXT_ClientAddress1.Location = New Point(97, 45)
        TXT_ClientAddress1.Name = "TXT_ClientAddress1"
        TXT_ClientAddress1.Size = New Size(571, 23)
        TXT_ClientAddress1.TabIndex = 9
        ' 
        ' TextBox10
        ' 
        TextBox10.Location = New Point(97, 103)
        TextBox10.Name = "TextBox10"
        TextBox10.Size = New Size(571, 23)
        TextBox10.TabIndex = 13
        ' 
        ' Label14
        ' 
        Label14.AutoSize = True
        Label14.Location = New Point(9, 106)
        Label14.Name = "Label14"
        Label14.Size = New Size(70, 15)
        Label14.TabIndex = 12
        Label14.Text = "Responsible"
        ' 
        ' TXT_ClientAddress2
        ' 
        TXT_ClientAddress2.Location = New Point(97, 74)
        TXT_ClientAddress2.Name = "TXT_ClientAddress2"
        TXT_ClientAddress2.Size = New Size(571, 23)
        TXT_ClientAddress2.TabIndex = 11
        ' 
        ' Project_Info
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(800, 731)
        Controls.Add(GroupBox3)
        Controls.Add(GroupBox2)
        Controls.Add(GroupBox1)
        Name = "Project_Info"
        Text = "Project_Info"
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        GroupBox2.ResumeLayout(False)
        GroupBox2.PerformLayout()
        GroupBox3.ResumeLayout(False)
        GroupBox3.PerformLayout()
        ResumeLayout(False)
    End Sub

    Friend WithEvents LBL_Projectname As Label
    Friend WithEvents TXT_Projectname As TextBox
    Friend WithEvents TXT_EplanVersion As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents TXT_ProjectPath As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents TXT_ProjectType As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents TXT_ProjectBackupPath As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents TXT_Builnr As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents TXT_Dongle As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Label10 As Label
    Friend WithEvents TXT_ClientName As TextBox
    Friend WithEvents TextBox8 As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents TXT_ClientAddress1 As TextBox
    Friend WithEvents TextBox10 As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents TXT_ClientAddress2 As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents TXT_BasicProject As TextBox
    Friend WithEvents Label18 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents TXT_Project_lasteditDate As TextBox
    Friend WithEvents TXT_ProjectCreationDate As TextBox
    Friend WithEvents TXT_ProjectLastEditor As TextBox
    Friend WithEvents TXT_ProjectCreator As TextBox
    Friend WithEvents Label22 As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents TextBox9 As TextBox
    Friend WithEvents TXT_ProjectReportpages As TextBox
    Friend WithEvents TXT_ProjectTotalPages As TextBox
    Friend WithEvents Label19 As Label
    Friend WithEvents TXT_ProjectCreatedPages As TextBox
    Friend WithEvents TXT_ProjectExtension As TextBox
    Friend WithEvents Label23 As Label
    Friend WithEvents TXT_LastEditorEmail As TextBox
    Friend WithEvents TXT_CreationTime As TextBox
    Friend WithEvents TXT_ProjectDescription As TextBox
    Friend WithEvents Label24 As Label
    Friend WithEvents TXT_LastEditTime As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents TXT_ProjectSourceLanguage As TextBox
End Class
