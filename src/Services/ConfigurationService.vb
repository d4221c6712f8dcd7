Imports System.Windows.Forms
Imports System.Xml
Imports System.IO
Imports System.Text.RegularExpressions

Namespace Services
    ''' <summary>
    ''' Service for handling configuration settings
    ''' </summary>
    Public Class ConfigurationService
        ''' <summary>
        ''' Write debug message to Debug_Log.txt
        ''' </summary>
        Private Shared Sub WriteDebugLog(message As String)
            Try
                Dim logFile = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "ZenviNor", "StartupSuite", "Debug_Log.txt")
                Dim logEntry = $"[{DateTime.Now:yyyy-MM-dd HH:mm:ss.fff}] {message}{Environment.NewLine}"
                ' A failure here, including a not-yet-created folder, drops the entry instead of
                ' reaching the caller.
                File.AppendAllText(logFile, logEntry)
            Catch ex As Exception
                ' Ignore logging errors
            End Try
        End Sub

        ''' <summary>
        ''' Recursively gets all controls from a container
        ''' </summary>
        ''' <param name="container">The container control</param>
        ''' <returns>A list of all controls in the container and its children</returns>
        Private Shared Function GetAllControls(container As Control) As List(Of Control)
            Dim controls As New List(Of Control)

            ' Depth-first: each control is listed before its own children.
            For Each ctrl As Control In container.Controls
                controls.Add(ctrl)
                controls.AddRange(GetAllControls(ctrl))
            Next

            Return controls
        End Function

        ''' <summary>
        ''' Gets the path to the configuration XML file
        ''' </summary>
        ''' <returns>The full path to the configuration XML file</returns>
        Public Shared Function GetConfigFilePath() As String
            Dim appDataPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            Dim zenviNorPath = Path.Combine(appDataPath, "ZenviNor", "StartupSuite")
            Return Path.Combine(zenviNorPath, "ApplicationConfig.xml")
        End Function

        ''' <summary>
        ''' Gets the configuration directory path
        ''' </summary>
        ''' <returns>The path to the configuration directory</returns>
        Public Shared Function GetConfigDirectory() As String
            Dim appDataPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            Dim zenviNorPath = Path.Combine(appDataPath, "ZenviNor", "StartupSuite")

            If Not Directory.Exists(zenviNorPath) Then
                Directory.CreateDirectory(zenviNorPath)
            End If

            Return zenviNorPath
        End Function

        ''' <summary>
        ''' Saves all application settings to XML file (consolidates all save functionality)
        ''' </summary>
        ''' <param name="form">The form containing the settings</param>
        ''' <returns>True if successful, False otherwise</returns>
        Public Shared Function SaveAllSettingsToXml(form As Form) As Boolean
            WriteDebugLog("=== SAVE ALL SETTINGS TO XML ===")
            Dim result As Boolean
            Try
                ' Create new XML document
                Dim xmlDoc As New XmlDocument()
                Dim declaration = xmlDoc.CreateXmlDeclaration("1.0", "utf-8", Nothing)
                xmlDoc.AppendChild(declaration)

                ' Create root element
                Dim rootElement = xmlDoc.CreateElement("ZenviNorConfig")
                rootElement.SetAttribute("SavedAt", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
                xmlDoc.AppendChild(rootElement)
                WriteDebugLog("XML document created")

                ' Save all settings
                SaveCheckboxSettingsToXml(xmlDoc, rootElement, form)
                SaveTextboxSettingsToXml(xmlDoc, rootElement, form)
                SaveStringSettingsToXml(xmlDoc, rootElement, form)
                SaveProjectsToXml(xmlDoc, rootElement, form)
                SaveWifiWorkspacesToXml(xmlDoc, rootElement, form)

                ' Save the XML file atomically so a failed write cannot corrupt the existing config.
                Dim configPath = Path.Combine(GetConfigDirectory(), "ApplicationConfig.xml")
                ' The temporary file sits in the same folder as the config, so Replace or Move
                ' stays on one volume. The GUID keeps two overlapping saves from sharing a
                ' temporary name.
                Dim temporaryPath = $"{configPath}.{Guid.NewGuid():N}.tmp"
                Try
                    xmlDoc.Save(temporaryPath)
                    If File.Exists(configPath) Then
                        ' File.Replace needs an existing destination, so a first save falls back
                        ' to Move.
                        File.Replace(temporaryPath, configPath, Nothing)
                    Else
                        File.Move(temporaryPath, configPath)
                    End If
                Finally
                    ' After a successful Replace or Move the temporary file no longer exists. It
                    ' is only still here if writing or swapping failed, and then it is removed so
                    ' stray .tmp files do not pile up.
                    If File.Exists(temporaryPath) Then
                        File.Delete(temporaryPath)
                    End If
                End Try
                WriteDebugLog($"Config file saved: {configPath}")

                ' result stays False on any exception, so callers get False after the user has
                ' seen the error box.
                result = True
            Catch ex As Exception
                WriteDebugLog($"ERROR in SaveAllSettingsToXml: {ex.Message}")
                WriteDebugLog($"STACK TRACE: {ex.StackTrace}")
                MessageBox.Show($"Error saving configuration: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
            WriteDebugLog("=== SAVE ALL SETTINGS FINISHED ===")
            Return result
        End Function

        ''' <summary>
        ''' Saves CheckBox settings to XML document
        ''' </summary>
        Private Shared Sub SaveCheckboxSettingsToXml(xmlDoc As XmlDocument, rootElement As XmlElement, form As Form)
            WriteDebugLog("Saving CheckBox settings to XML")

            ' Create Checkboxes element
            Dim checkboxesElement = xmlDoc.CreateElement("Checkboxes")
            rootElement.AppendChild(checkboxesElement)

            ' Save all CheckBoxes
            Dim checkboxCount = 0
            For Each ctrl As Control In GetAllControls(form)
                If TypeOf ctrl Is CheckBox Then
                    Dim checkBoxControl = CType(ctrl, CheckBox)
                    Dim checkboxElement = xmlDoc.CreateElement("Checkbox")
                    checkboxElement.SetAttribute("name", ctrl.Name)
                    ' Boolean.ToString writes "True" or "False", the form Boolean.Parse reads back
                    ' on load.
                    checkboxElement.InnerText = checkBoxControl.Checked.ToString()
                    checkboxesElement.AppendChild(checkboxElement)
                    checkboxCount += 1
                    WriteDebugLog($"Saved CheckBox {ctrl.Name}: {checkBoxControl.Checked}")
                End If
            Next

            WriteDebugLog($"Total CheckBoxes saved: {checkboxCount}")
        End Sub

        ''' <summary>
        ''' Loads all application settings from XML file
        ''' </summary>
        ''' <param name="form">The form to load settings into</param>
        Public Shared Sub LoadAllSettingsFromXml(form As Form)
            Try
                Dim configPath = GetConfigFilePath()

                If Not File.Exists(configPath) Then
                    ' If no config file exists, initialize with default values
                    InitializeDefaultSettings(form)
                    Return
                End If

                ' Load XML file
                Dim xmlDoc As New XmlDocument()
                ' If the file is not well-formed XML, Load throws and no section is applied.
                xmlDoc.Load(configPath)

                LoadCheckboxSettingsFromXml(xmlDoc, form)
                LoadTextboxSettingsFromXml(xmlDoc, form)
                LoadStringSettingsFromXml(xmlDoc, form)
                LoadProjectsFromXml(xmlDoc, form)
                ' Wi-Fi mappings load last, so a failure here still leaves checkboxes, textboxes
                ' and projects applied. An exception from LoadProjectsFromXml, which has no Try of
                ' its own, skips this step.
                LoadWifiWorkspacesFromXml(xmlDoc, form)
            Catch ex As Exception
                MessageBox.Show($"Error loading configuration: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub

        ''' <summary>
        ''' Initializes default settings for the form
        ''' </summary>
        ''' <param name="form">The form to initialize</param>
        Private Shared Sub InitializeDefaultSettings(form As Form)
            ' Set all checkboxes to unchecked
            For Each ctrl As Control In GetAllControls(form)
                If TypeOf ctrl Is CheckBox Then
                    CType(ctrl, CheckBox).Checked = False
                End If
            Next

            ' Set all textboxes to empty
            For Each ctrl As Control In GetAllControls(form)
                If TypeOf ctrl Is TextBox Then
                    CType(ctrl, TextBox).Text = String.Empty
                End If
            Next
        End Sub

        ''' <summary>
        ''' Loads CheckBox settings from XML
        ''' </summary>
        Private Shared Sub LoadCheckboxSettingsFromXml(xmlDoc As XmlDocument, form As Form)
            Try
                ' Item(0) is Nothing when the section is absent, so an older file without it is
                ' skipped.
                Dim checkboxesElement = CType(xmlDoc.GetElementsByTagName("Checkboxes").Item(0), XmlElement)
                If checkboxesElement IsNot Nothing Then
                    Dim checkboxNodes = checkboxesElement.GetElementsByTagName("Checkbox")
                    For Each checkboxNode As XmlElement In checkboxNodes
                        ' Find the checkbox control by name
                        Dim controlName = checkboxNode.GetAttribute("name")
                        ' Boolean.Parse accepts only "True" or "False", ignoring case and
                        ' surrounding spaces. Any other text throws, the catch below ends the
                        ' loop, and the remaining checkboxes keep their current state.
                        Dim checkboxValue = Boolean.Parse(checkboxNode.InnerText)
                        ' A checkbox saved without a name cannot be looked up (Find throws on "").
                        If controlName.Length = 0 Then Continue For

                        ' Use FindControl to find the checkbox control
                        Dim checkBoxControl = CType(form.Controls.Find(controlName, True).FirstOrDefault(), CheckBox)
                        If checkBoxControl IsNot Nothing Then
                            checkBoxControl.Checked = checkboxValue
                        End If
                    Next
                End If
            Catch ex As Exception
                ' Ignore errors when loading checkboxes
            End Try
        End Sub

        ''' <summary>
        ''' Loads TextBox settings from XML
        ''' </summary>
        Private Shared Sub LoadTextboxSettingsFromXml(xmlDoc As XmlDocument, form As Form)
            Try
                Dim textboxesElement = CType(xmlDoc.GetElementsByTagName("Textboxes").Item(0), XmlElement)
                If textboxesElement IsNot Nothing Then
                    Dim textboxNodes = textboxesElement.GetElementsByTagName("Textbox")
                    For Each textboxNode As XmlElement In textboxNodes
                        ' Find the textbox control by name
                        Dim controlName = textboxNode.GetAttribute("name")
                        Dim textboxValue = textboxNode.InnerText

                        ' Skip TXT_Project controls as they are handled by LoadProjectsFromXml
                        If controlName.StartsWith("TXT_Project") AndAlso Regex.IsMatch(controlName, "TXT_Project\d+$") Then
                            Continue For
                        End If

                        ' Use FindControl to find the textbox control
                        Dim textBoxControl = CType(form.Controls.Find(controlName, True).FirstOrDefault(), TextBox)
                        If textBoxControl IsNot Nothing Then
                            textBoxControl.Text = textboxValue
                        End If
                    Next
                End If
            Catch ex As Exception
                ' Ignore errors when loading textboxes
            End Try
        End Sub

        ''' <summary>
        ''' Loads String settings from XML
        ''' </summary>
        Private Shared Sub LoadStringSettingsFromXml(xmlDoc As XmlDocument, form As Form)
            Try
                Dim stringSettingsElement = CType(xmlDoc.GetElementsByTagName("StringSettings").Item(0), XmlElement)
                If stringSettingsElement IsNot Nothing Then
                    Dim stringNodes = stringSettingsElement.GetElementsByTagName("String")
                    For Each stringNode As XmlElement In stringNodes
                        Dim settingName = stringNode.GetAttribute("name")
                        Dim settingValue = stringNode.InnerText
                    Next
                End If
            Catch ex As Exception
                ' Ignore errors when loading string settings
            End Try
        End Sub

        ''' <summary>
        ''' Loads Projects settings from XML
        ''' </summary>
        Private Shared Sub LoadProjectsFromXml(xmlDoc As XmlDocument, form As Form)
            Dim mainWindow = TryCast(form, MainForm)
            If mainWindow Is Nothing Then Return

            Dim projectsElement = CType(xmlDoc.GetElementsByTagName("Projects").Item(0), XmlElement)
            If projectsElement Is Nothing Then Return

            For Each projectNode As XmlElement In projectsElement.GetElementsByTagName("Project")
                Dim indexAttribute = projectNode.GetAttribute("index")
                Dim index As Integer
                ' Integer.MaxValue is rejected because index + 1 would overflow when the row list
                ' is grown below.
                If String.IsNullOrEmpty(indexAttribute) OrElse Not Integer.TryParse(indexAttribute, index) OrElse index < 0 OrElse index = Integer.MaxValue Then Continue For
                If index >= mainWindow.ProjectRows.Count Then mainWindow.EnsureProjectRowCount(index + 1)
                ' Checked again so that a row count that did not grow far enough skips the entry
                ' instead of indexing out of range.
                If index >= mainWindow.ProjectRows.Count Then Continue For

                Dim projectPath = projectNode.InnerText
                Dim isSelected = False
                ' A missing or unreadable "selected" attribute leaves isSelected False.
                Boolean.TryParse(projectNode.GetAttribute("selected"), isSelected)
                Dim row = mainWindow.ProjectRows(index)
                row.Text.Text = projectPath
                ' Tag keeps the stored path so that saving writes back the same value even if the
                ' text box is edited.
                row.Text.Tag = projectPath
                row.PathsScheme = projectNode.GetAttribute("pathsScheme")
                row.Check.Checked = isSelected
                Dim projectTitle = GetProjectTitle(projectPath)
                ' An empty title falls back to the file name, for example "Mathe.proj".
                row.Check.Text = If(String.IsNullOrWhiteSpace(projectTitle), Path.GetFileName(projectPath), projectTitle)

                ' Populate Projectversion dropdown for this project
                mainWindow.PopulateProjectVersion(row)
            Next
        End Sub

        ''' <summary>
        ''' Gets the project title from the Projectinfo.xml file based on the project file path
        ''' </summary>
        ''' <param name="projectPath">Path to the project file</param>
        ''' <returns>The project title from Projectinfo.xml</returns>
        Private Shared Function GetProjectTitle(projectPath As String) As String
            Try
                Dim projectDir = Path.GetDirectoryName(projectPath)
                Dim projectName = Path.GetFileNameWithoutExtension(projectPath)
                ' Example: for "D:\Plans\Mathe.proj" this reads
                ' "D:\Plans\Mathe.edb\Projectinfo.xml".
                Dim projectInfoPath = Path.Combine(Path.Combine(projectDir, projectName & ".edb"), "Projectinfo.xml")

                If Not File.Exists(projectInfoPath) Then
                    ' An empty string signals "no title" to the caller. Read or parse errors below
                    ' end the same way.
                    Return ""
                End If

                Dim xmlDoc As New XmlDocument()
                xmlDoc.Load(projectInfoPath)

                ' Read the project title from the xml file at the position <Property id="10011">Mathe 6-10</Property>
                Dim titleNode As XmlNode = xmlDoc.SelectSingleNode("//Property[@id='10011']")
                If titleNode IsNot Nothing Then
                    Return titleNode.InnerText
                End If

            Catch
                ' Ignore any errors
            End Try

            Return ""
        End Function

        Private Shared Sub SaveWifiWorkspacesToXml(document As XmlDocument, root As XmlElement, form As Form)
            Dim mainWindow = TryCast(form, MainForm)
            If mainWindow Is Nothing Then Return
            Dim workspacesElement = document.CreateElement("WifiWorkspaces")
            root.AppendChild(workspacesElement)
            For Each pair In mainWindow.WifiWorkspaces
                Dim mapping = document.CreateElement("Mapping")
                mapping.SetAttribute("ssid", pair.Key)
                mapping.SetAttribute("workspace", pair.Value)
                workspacesElement.AppendChild(mapping)
            Next
        End Sub

        Private Shared Sub LoadWifiWorkspacesFromXml(document As XmlDocument, form As Form)
            Dim mainWindow = TryCast(form, MainForm)
            If mainWindow Is Nothing Then Return
            Dim mappings = New Dictionary(Of String, String)(StringComparer.Ordinal)
            ' The absolute path only matches when the root element is ZenviNorConfig, the name
            ' written on save.
            For Each mapping As XmlElement In document.SelectNodes("/ZenviNorConfig/WifiWorkspaces/Mapping")
                Dim ssid = mapping.GetAttribute("ssid")
                Dim workspace = mapping.GetAttribute("workspace")
                If String.IsNullOrWhiteSpace(ssid) OrElse String.IsNullOrWhiteSpace(workspace) Then
                    ' This exception is not caught here. It reaches the catch in
                    ' LoadAllSettingsFromXml, which shows the error box.
                    Throw New InvalidDataException("A Wi-Fi mapping requires both an SSID and workspace.")
                End If
                ' Dictionary.Add throws on a repeated SSID, compared case-sensitively. Like the
                ' check above, this aborts the whole Wi-Fi load.
                mappings.Add(ssid, workspace)
            Next
            ' Clearing only after every mapping has been validated means a bad file leaves the
            ' current mappings untouched.
            mainWindow.WifiWorkspaces.Clear()
            For Each pair In mappings
                mainWindow.WifiWorkspaces.Add(pair.Key, pair.Value)
            Next
        End Sub

        ''' <summary>
        ''' Saves TextBox settings to XML document
        ''' </summary>
        Private Shared Sub SaveTextboxSettingsToXml(xmlDoc As XmlDocument, rootElement As XmlElement, form As Form)
            WriteDebugLog("=== SAVING TEXTBOXES ===")
            ' Create Textboxes element
            Dim textboxesElement = xmlDoc.CreateElement("Textboxes")
            rootElement.AppendChild(textboxesElement)

            ' Save all TextBoxes (except TXT_Project controls which are handled by SaveProjectsToXml)
            Dim textboxCount = 0
            For Each ctrl As Control In GetAllControls(form)
                If TypeOf ctrl Is TextBox Then
                    Dim textBoxControl = CType(ctrl, TextBox)
                    ' Handle empty textboxes - save them as empty elements
                    If Not String.IsNullOrWhiteSpace(ctrl.Name) Then
                        ' Skip ALL TXT_Project controls (handled by SaveProjectsToXml with indexing)
                        If ctrl.Name.StartsWith("TXT_Project") AndAlso Regex.IsMatch(ctrl.Name, "TXT_Project\d+$") Then
                            WriteDebugLog($"Skipping TextBox: {ctrl.Name} (handled by SaveProjectsToXml)")
                            Continue For
                        End If
                        Dim textboxElement = xmlDoc.CreateElement("Textbox")
                        textboxElement.SetAttribute("name", ctrl.Name)
                        ' Text that is only whitespace is stored as an empty element.
                        textboxElement.InnerText = If(String.IsNullOrWhiteSpace(textBoxControl.Text), "", textBoxControl.Text)
                        textboxesElement.AppendChild(textboxElement)
                        textboxCount += 1
                        WriteDebugLog($"Saved TextBox: {ctrl.Name} = {textBoxControl.Text}")
                    End If
                End If
            Next

            WriteDebugLog($"Total TextBoxes saved: {textboxCount}")
            WriteDebugLog("=== TEXTBOXES SAVE COMPLETE ===")
        End Sub

        ''' <summary>
        ''' Saves String settings to XML document
        ''' </summary>
        Private Shared Sub SaveStringSettingsToXml(xmlDoc As XmlDocument, rootElement As XmlElement, form As Form)
            ' Create StringSettings element
            Dim stringSettingsElement = xmlDoc.CreateElement("StringSettings")
            rootElement.AppendChild(stringSettingsElement)
        End Sub

        ''' <summary>
        ''' Saves Projects to XML document with rows grouped in blocks
        ''' </summary>
        Private Shared Sub SaveProjectsToXml(xmlDoc As XmlDocument, rootElement As XmlElement, form As Form)
            ' Create Projects element
            Dim projectsElement = xmlDoc.CreateElement("Projects")
            ' The Projects element is written even when the form is not MainForm, so the file
            ' always has this section.
            rootElement.AppendChild(projectsElement)

            Dim mainWindow = TryCast(form, MainForm)
            If mainWindow Is Nothing Then Return
            For index As Integer = 0 To mainWindow.ProjectRows.Count - 1
                Dim row = mainWindow.ProjectRows(index)
                If Not String.IsNullOrWhiteSpace(row.Text.Text) Then
                    Dim projectElement = xmlDoc.CreateElement("Project")
                    ' Tag holds the full stored path when set, so it is preferred over the
                    ' displayed text.
                    Dim projectPath As String = If(row.Text.Tag IsNot Nothing, row.Text.Tag.ToString(), row.Text.Text)
                    ' Only rows with text are written, but each keeps its index, so gaps between
                    ' rows survive a reload.
                    projectElement.InnerText = projectPath
                    projectElement.SetAttribute("pathsScheme", row.PathsScheme)
                    Dim indexAttribute = xmlDoc.CreateAttribute("index")
                    indexAttribute.Value = index.ToString()
                    projectElement.Attributes.Append(indexAttribute)
                    Dim selectedAttribute = xmlDoc.CreateAttribute("selected")
                    selectedAttribute.Value = row.Check.Checked.ToString()
                    projectElement.Attributes.Append(selectedAttribute)
                    projectsElement.AppendChild(projectElement)
                End If
            Next
        End Sub
    End Class
End Namespace
