' Declares the fields of a Windows Forms window whose controls gather launch settings. These
' include six version checkboxes, company, station, user and language pickers each paired with a
' checkbox, startup-mode checkboxes, a paths scheme, a licence file, a custom argument, project
' rows, and a text box for a live command. The controls are declared WithEvents so any method
' marked Handles on them receives their events. The class also keeps layout state for the project
' list and imports a user32 keyboard function.
Imports System.ComponentModel
Imports WeldeRo.Services

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Friend WithEvents LBL_Title As Label
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents GBX_EplanVersion As GroupBox
    Friend WithEvents GBX_Configuration As GroupBox
    Friend WithEvents GBX_StartupOptions As GroupBox
    Friend WithEvents GBX_Projects As GroupBox
    Friend WithEvents GBX_UseLastOpenedProjects As GroupBox
    ''' <summary>
    ''' Six version checkboxes numbered 1 to 6; no field here records which version each one stands
    ''' for.
    ''' </summary>
    Friend WithEvents CBX_VERSION1 As CheckBox
    Friend WithEvents CBX_VERSION2 As CheckBox
    Friend WithEvents CBX_VERSION3 As CheckBox
    Friend WithEvents CBX_VERSION4 As CheckBox
    Friend WithEvents CBX_VERSION5 As CheckBox
    Friend WithEvents CBX_VERSION6 As CheckBox
    ''' <summary>
    ''' Each CBX_ and CBB_ pair couples a checkbox with a combo box for the same setting (company,
    ''' station, user, language).
    ''' </summary>
    Friend WithEvents CBX_Company As CheckBox
    Friend WithEvents CBB_Company As ComboBox
    Friend WithEvents CBX_Station As CheckBox
    Friend WithEvents CBB_Station As ComboBox
    Friend WithEvents CBX_User As CheckBox
    Friend WithEvents CBB_User As ComboBox
    Friend WithEvents CBX_Language As CheckBox
    Friend WithEvents CBB_Language As ComboBox
    Friend WithEvents CBX_Quiet As CheckBox
    Friend WithEvents CBX_Maximized As CheckBox
    Friend WithEvents CBX_Minimized As CheckBox
    Friend WithEvents CBX_Nosplash As CheckBox
    Friend WithEvents CBX_PartsManagement As CheckBox
    Friend WithEvents CBX_ProjectManagement As CheckBox
    Friend WithEvents CBX_PathsScheme As CheckBox
    Friend WithEvents TXT_PathsScheme As TextBox
    Friend WithEvents CBX_UseSpecificLicence As CheckBox
    Friend WithEvents TXT_LicencePath As TextBox
    Friend WithEvents BTN_BROWSE_LICENCE As Button
    Friend WithEvents LBL_CustomArgument As Label
    Friend WithEvents TXT_CustomArgument As TextBox
    ''' <summary>
    ''' Projects 1 to 10 each have a checkbox and a text box, while browse buttons are declared only
    ''' for projects 1 to 5.
    ''' </summary>
    Friend WithEvents CBX_Project1 As CheckBox
    Friend WithEvents CBX_Project2 As CheckBox
    Friend WithEvents CBX_Project3 As CheckBox
    Friend WithEvents CBX_Project4 As CheckBox
    Friend WithEvents CBX_Project5 As CheckBox
    Friend WithEvents CBX_Project6 As CheckBox
    Friend WithEvents CBX_Project7 As CheckBox
    Friend WithEvents CBX_Project8 As CheckBox
    Friend WithEvents CBX_Project9 As CheckBox
    Friend WithEvents CBX_Project10 As CheckBox
    Friend WithEvents TXT_Project1 As TextBox
    Friend WithEvents TXT_Project2 As TextBox
    Friend WithEvents TXT_Project3 As TextBox
    Friend WithEvents TXT_Project4 As TextBox
    Friend WithEvents TXT_Project5 As TextBox
    Friend WithEvents TXT_Project6 As TextBox
    Friend WithEvents TXT_Project7 As TextBox
    Friend WithEvents TXT_Project8 As TextBox
    Friend WithEvents TXT_Project9 As TextBox
    Friend WithEvents TXT_Project10 As TextBox
    Friend WithEvents BTN_BROWSEPROJECT1 As Button
    Friend WithEvents BTN_BROWSEPROJECT2 As Button
    Friend WithEvents BTN_BROWSEPROJECT3 As Button
    Friend WithEvents BTN_BROWSEPROJECT4 As Button
    Friend WithEvents BTN_BROWSEPROJECT5 As Button
    Friend WithEvents CBX_webService As CheckBox
    Friend WithEvents BTN_DesktopShortcut As Button
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents TXT_LiveCommand As TextBox

    ''' <summary>
    ''' Project-list layout state is kept as plain fields, not WithEvents, so no Handles clause can
    ''' bind to these controls.
    ''' </summary>
    Private ProjectPanel As Panel
    Private _projectToolbar As FlowLayoutPanel
    Private m_AddProjectRowsButton As Button
    Private _currentPage As Integer
    Private Const MinimumProjectListHeight As Integer = 200

    ''' <summary>
    ''' The value 10 equals the number of project checkbox and text box pairs declared above.
    ''' </summary>
    Private Const InitialProjectRowCount As Integer = 10
    Private Const ProjectRowBatchSize As Integer = 5

    ''' <summary>
    ''' Windows API call that synthesizes a keystroke: pass a virtual-key code with flags 0 to press
    ''' it, then with KEYEVENTF_KEYUP (2) to release it. Calls must be paired, or the key stays
    ''' logically held down.
    ''' </summary>
    Private Declare Sub keybd_event Lib "user32.dll" _
    (ByVal bVk As Byte, ByVal bScan As Byte, _
     ByVal dwFlags As UInteger, ByVal dwExtraInfo As IntPtr)
    ''' <summary>
    ''' &amp;HA0 is the Windows virtual-key code for the left Shift key specifically.
    ''' </summary>
    Private Const VK_SHIFT As Byte = &HA0
    Private Const KEYEVENTF_KEYDOWN As UInteger = &H0
    Private Const KEYEVENTF_KEYUP As UInteger = &H2

End Class
