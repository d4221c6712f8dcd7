' Shows read-only details of a project whose file path is passed to the constructor, taken from a
' Projectinfo.xml stored in a sibling folder named after the project with an .edb extension. On
' load, LoadProjectInfo fills the text boxes through GetPropertyValue, which looks up one Property
' element by its id attribute. The form is then themed and given a footer label. Setting
' TXT_Projectname fires its TextChanged handler, which uses GetFileType to describe the name's
' extension.
Imports System.IO
Imports System.Xml

Public Class Project_Info

    ''' <summary>
    ''' Full path of the project file; its only use is to derive where the XML file lives.
    ''' </summary>
    Private projectPath As String

    Public Sub New(ByVal projectPath As String)
        InitializeComponent()
        Me.projectPath = projectPath
    End Sub

    ''' <summary>
    ''' Data is loaded before theming, so any error message box appears while the form still has its
    ''' default colors.
    ''' </summary>
    Private Sub Project_Info_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadProjectInfo()
        ApplyZenvinorTheme()
    End Sub

    Private Sub ApplyZenvinorTheme()
        BackColor = ZenvinorUiTheme.WindowBackColor
        ForeColor = ZenvinorUiTheme.TextColor
        ZenvinorUiTheme.ApplyToControlTree(Me, Nothing)

        For Each box In {GroupBox1, GroupBox2, GroupBox3}
            For Each control As Control In box.Controls
                ' Assigning the current value turns the inherited color into an explicit one, so
                ' the accent color set on the group box on the next line changes only its caption
                ' and not its child controls.
                control.ForeColor = control.ForeColor
            Next
            box.ForeColor = ZenvinorUiTheme.AccentHoverColor
        Next

        Dim footer = ZenvinorUiTheme.CreateBrandLabel()
        ' Places the label 6 pixels above the bottom edge; the bottom-left anchor keeps it there
        ' when the form is resized, and BringToFront keeps it above the other controls.
        footer.Location = New Point(12, ClientSize.Height - footer.PreferredHeight - 6)
        footer.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
        Controls.Add(footer)
        footer.BringToFront()
    End Sub

    Private Sub LoadProjectInfo()
        ' For example, C:\P\Demo.elk becomes C:\P\Demo.edb\Projectinfo.xml.
        Try
            ' Construct the path to the Projectinfo.xml file
            Dim projectInfoXmlPath As String = Path.Combine(Path.Combine(System.IO.Path.GetDirectoryName(projectPath), System.IO.Path.GetFileNameWithoutExtension(projectPath) + ".edb"), "Projectinfo.xml")

            ' Check if the file exists
            If File.Exists(projectInfoXmlPath) Then
                ' Load the XML file
                Dim xmlDoc As New XmlDocument()
                xmlDoc.Load(projectInfoXmlPath)

                ' Get the project information
                Dim creationDate As Long
                ' Values are Unix seconds: 86400 shows as 1970-01-02 00:00:00. A missing property
                ' yields "Not found", which fails to parse and shows "Invalid timestamp".
                If Long.TryParse(GetPropertyValue(xmlDoc, "10021"), creationDate) Then
                    ' The DateTime holds UTC clock time with no conversion to local time. A value
                    ' outside the supported range throws, which jumps to the catch below and
                    ' leaves the later fields unfilled.
                    Dim creationDateTime As DateTime = DateTimeOffset.FromUnixTimeSeconds(creationDate).DateTime
                    TXT_ProjectCreationDate.Text = creationDateTime.ToString("yyyy-MM-dd HH:mm:ss")
                Else
                    TXT_ProjectCreationDate.Text = "Invalid timestamp"
                End If

                Dim lastEditDate As Long
                If Long.TryParse(GetPropertyValue(xmlDoc, "10023"), lastEditDate) Then
                    Dim lastEditDateTime As DateTime = DateTimeOffset.FromUnixTimeSeconds(lastEditDate).DateTime
                    TXT_Project_lasteditDate.Text = lastEditDateTime.ToString("yyyy-MM-dd HH:mm:ss")
                Else
                    TXT_Project_lasteditDate.Text = "Invalid timestamp"
                End If

                ' Any value other than "1" or "2", including "Not found", falls through to the
                ' unknown case.
                Dim projectType As String = GetPropertyValue(xmlDoc, "10902")

                Select Case projectType
                    Case "1"
                        TXT_ProjectType.Text = "1 - Schematic Project"
                    Case "2"
                        TXT_ProjectType.Text = "2 - Macro Project"
                    Case Else
                        TXT_ProjectType.Text = "Unknown Project Type"
                End Select

                ' Each box receives either the property text or "Not found".
                TXT_ClientAddress1.Text = GetPropertyValue(xmlDoc, "10016")
                TXT_ClientAddress2.Text = GetPropertyValue(xmlDoc, "10017")
                TXT_ClientName.Text = GetPropertyValue(xmlDoc, "10015")
                TXT_ProjectCreatedPages.Text = GetPropertyValue(xmlDoc, "10301")
                TXT_CreationTime.Text = GetPropertyValue(xmlDoc, "10046")
                TXT_ProjectCreator.Text = GetPropertyValue(xmlDoc, "10020")
                TXT_ProjectBackupPath.Text = GetPropertyValue(xmlDoc, "10517")
                TXT_Builnr.Text = GetPropertyValue(xmlDoc, "10044")
                TXT_EplanVersion.Text = GetPropertyValue(xmlDoc, "10043")
                TXT_ProjectReportpages.Text = GetPropertyValue(xmlDoc, "10302")
                TXT_LastEditorEmail.Text = GetPropertyValue(xmlDoc, "3013")
                TXT_ProjectLastEditor.Text = GetPropertyValue(xmlDoc, "3011")
                TXT_Dongle.Text = GetPropertyValue(xmlDoc, "10185")
                TXT_LastEditTime.Text = GetPropertyValue(xmlDoc, "10047")
                TXT_ProjectDescription.Text = GetPropertyValue(xmlDoc, "10011")
                ' Setting this text raises TXT_ProjectName_TextChanged, which fills
                ' TXT_ProjectExtension as a side effect of loading.
                TXT_Projectname.Text = GetPropertyValue(xmlDoc, "10009")
                TXT_ProjectPath.Text = GetPropertyValue(xmlDoc, "10045")
                TXT_BasicProject.Text = GetPropertyValue(xmlDoc, "10069")

                TXT_ProjectSourceLanguage.Text = GetPropertyValue(xmlDoc, "10500")

                TXT_ProjectTotalPages.Text = GetPropertyValue(xmlDoc, "10300")

            Else
                MessageBox.Show("Projectinfo.xml not found in the project folder.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            ' Covers unreadable or malformed XML as well as a timestamp that is out of range.
            MessageBox.Show("Error reading project information: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub TXT_ProjectName_TextChanged(sender As Object, e As EventArgs) Handles TXT_Projectname.TextChanged
        ' Get the selected file path
        Dim filePath As String = TXT_Projectname.Text

        ' Update the file type TextBox
        If Not String.IsNullOrWhiteSpace(filePath) Then
            ' "Not found" has no extension, so the box would read " - Unknown file type".
            Dim fileExtension As String = Path.GetExtension(filePath)
            Dim fileType As String = GetFileType(fileExtension)
            TXT_ProjectExtension.Text = $"{fileExtension} - {fileType}"
        Else
            TXT_ProjectExtension.Text = String.Empty
        End If
    End Sub

    Private Function GetPropertyValue(ByVal xmlDoc As XmlDocument, ByVal propertyID As String) As String
        ' The XPath searches the whole document and returns the first match. The id is placed
        ' inside single quotes, so an id that contains a quote would break the expression.
        Dim node As XmlNode = xmlDoc.SelectSingleNode($"//Property[@id='{propertyID}']")
        ' A node that is missing, empty or whitespace-only is reported the same way, as "Not
        ' found".
        If node IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(node.InnerText) Then
            Return node.InnerText
        Else
            Return "Not found"
        End If
    End Function

    Private Function GetFileType(fileExtension As String) As String
        ' Lower-casing makes the match case-insensitive, so ".ELK" maps to the same description as
        ' ".elk".
        Select Case fileExtension.ToLower
            Case ".elk"
                Return "Standard EPLAN project"
            Case ".elp"
                Return "Packed EPLAN project"
            Case ".els"
                Return "Filed-off EPLAN project"
            Case ".zw1"
                Return "EPLAN data backup"
            Case ".elx"
                Return "Filed-off, packed EPLAN project"
            Case ".ela"
                Return "Archived EPLAN project"
            Case ".elr"
                Return "Completed EPLAN project"
            Case ".ell"
                Return "EPLAN revision project"
            Case Else
                Return "Unknown file type"
        End Select
    End Function
End Class
