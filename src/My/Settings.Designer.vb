Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "18.6.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(sender As Global.System.Object, e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                
#If _MyType = "WindowsForms" Then
               If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property TXT_EPLANVERSION1() As String
            Get
                Return CType(Me("TXT_EPLANVERSION1"),String)
            End Get
            Set
                Me("TXT_EPLANVERSION1") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property TXT_EPLANVERSION2() As String
            Get
                Return CType(Me("TXT_EPLANVERSION2"),String)
            End Get
            Set
                Me("TXT_EPLANVERSION2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property TXT_EPLANVERSION3() As String
            Get
                Return CType(Me("TXT_EPLANVERSION3"),String)
            End Get
            Set
                Me("TXT_EPLANVERSION3") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property TXT_EPLANVERSION4() As String
            Get
                Return CType(Me("TXT_EPLANVERSION4"),String)
            End Get
            Set
                Me("TXT_EPLANVERSION4") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property TXT_EPLANVERSION5() As String
            Get
                Return CType(Me("TXT_EPLANVERSION5"),String)
            End Get
            Set
                Me("TXT_EPLANVERSION5") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property TXT_EPLANVERSION6() As String
            Get
                Return CType(Me("TXT_EPLANVERSION6"),String)
            End Get
            Set
                Me("TXT_EPLANVERSION6") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property TXT_EPLANVERSIONNAME1() As String
            Get
                Return CType(Me("TXT_EPLANVERSIONNAME1"),String)
            End Get
            Set
                Me("TXT_EPLANVERSIONNAME1") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property TXT_EPLANVERSIONNAME2() As String
            Get
                Return CType(Me("TXT_EPLANVERSIONNAME2"),String)
            End Get
            Set
                Me("TXT_EPLANVERSIONNAME2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property TXT_EPLANVERSIONNAME3() As String
            Get
                Return CType(Me("TXT_EPLANVERSIONNAME3"),String)
            End Get
            Set
                Me("TXT_EPLANVERSIONNAME3") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property TXT_EPLANVERSIONNAME4() As String
            Get
                Return CType(Me("TXT_EPLANVERSIONNAME4"),String)
            End Get
            Set
                Me("TXT_EPLANVERSIONNAME4") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property TXT_EPLANVERSIONNAME5() As String
            Get
                Return CType(Me("TXT_EPLANVERSIONNAME5"),String)
            End Get
            Set
                Me("TXT_EPLANVERSIONNAME5") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property TXT_EPLANVERSIONNAME6() As String
            Get
                Return CType(Me("TXT_EPLANVERSIONNAME6"),String)
            End Get
            Set
                Me("TXT_EPLANVERSIONNAME6") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Project1() As String
            Get
                Return CType(Me("Project1"),String)
            End Get
            Set
                Me("Project1") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Project2() As String
            Get
                Return CType(Me("Project2"),String)
            End Get
            Set
                Me("Project2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Project3() As String
            Get
                Return CType(Me("Project3"),String)
            End Get
            Set
                Me("Project3") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Project4() As String
            Get
                Return CType(Me("Project4"),String)
            End Get
            Set
                Me("Project4") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Project5() As String
            Get
                Return CType(Me("Project5"),String)
            End Get
            Set
                Me("Project5") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Project6() As String
            Get
                Return CType(Me("Project6"),String)
            End Get
            Set
                Me("Project6") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Project7() As String
            Get
                Return CType(Me("Project7"),String)
            End Get
            Set
                Me("Project7") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Project8() As String
            Get
                Return CType(Me("Project8"),String)
            End Get
            Set
                Me("Project8") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Project9() As String
            Get
                Return CType(Me("Project9"),String)
            End Get
            Set
                Me("Project9") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Project10() As String
            Get
                Return CType(Me("Project10"),String)
            End Get
            Set
                Me("Project10") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Language() As String
            Get
                Return CType(Me("Language"),String)
            End Get
            Set
                Me("Language") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CBX_Project1() As Boolean
            Get
                Return CType(Me("CBX_Project1"),Boolean)
            End Get
            Set
                Me("CBX_Project1") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CBX_Project2() As Boolean
            Get
                Return CType(Me("CBX_Project2"),Boolean)
            End Get
            Set
                Me("CBX_Project2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CBX_Project3() As Boolean
            Get
                Return CType(Me("CBX_Project3"),Boolean)
            End Get
            Set
                Me("CBX_Project3") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CBX_Project4() As Boolean
            Get
                Return CType(Me("CBX_Project4"),Boolean)
            End Get
            Set
                Me("CBX_Project4") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CBX_Project5() As Boolean
            Get
                Return CType(Me("CBX_Project5"),Boolean)
            End Get
            Set
                Me("CBX_Project5") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CBX_Project6() As Boolean
            Get
                Return CType(Me("CBX_Project6"),Boolean)
            End Get
            Set
                Me("CBX_Project6") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CBX_Project7() As Boolean
            Get
                Return CType(Me("CBX_Project7"),Boolean)
            End Get
            Set
                Me("CBX_Project7") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CBX_Project8() As Boolean
            Get
                Return CType(Me("CBX_Project8"),Boolean)
            End Get
            Set
                Me("CBX_Project8") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CBX_Project9() As Boolean
            Get
                Return CType(Me("CBX_Project9"),Boolean)
            End Get
            Set
                Me("CBX_Project9") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CBX_Project10() As Boolean
            Get
                Return CType(Me("CBX_Project10"),Boolean)
            End Get
            Set
                Me("CBX_Project10") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CBX_Language() As Boolean
            Get
                Return CType(Me("CBX_Language"),Boolean)
            End Get
            Set
                Me("CBX_Language") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CBX_Quiet() As Boolean
            Get
                Return CType(Me("CBX_Quiet"),Boolean)
            End Get
            Set
                Me("CBX_Quiet") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CBX_Licence() As Boolean
            Get
                Return CType(Me("CBX_Licence"),Boolean)
            End Get
            Set
                Me("CBX_Licence") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property TXT_Licence() As String
            Get
                Return CType(Me("TXT_Licence"),String)
            End Get
            Set
                Me("TXT_Licence") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CBX_Maximized() As Boolean
            Get
                Return CType(Me("CBX_Maximized"),Boolean)
            End Get
            Set
                Me("CBX_Maximized") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CBX_Minimized() As Boolean
            Get
                Return CType(Me("CBX_Minimized"),Boolean)
            End Get
            Set
                Me("CBX_Minimized") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CBX_Nosplash() As Boolean
            Get
                Return CType(Me("CBX_Nosplash"),Boolean)
            End Get
            Set
                Me("CBX_Nosplash") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CBX_Cleanstart() As Boolean
            Get
                Return CType(Me("CBX_Cleanstart"),Boolean)
            End Get
            Set
                Me("CBX_Cleanstart") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CBX_Partmgmt() As Boolean
            Get
                Return CType(Me("CBX_Partmgmt"),Boolean)
            End Get
            Set
                Me("CBX_Partmgmt") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CBX_Projectmgmt() As Boolean
            Get
                Return CType(Me("CBX_Projectmgmt"),Boolean)
            End Get
            Set
                Me("CBX_Projectmgmt") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property CBX_CustomArgument() As String
            Get
                Return CType(Me("CBX_CustomArgument"),String)
            End Get
            Set
                Me("CBX_CustomArgument") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CBX_PathsScheme() As Boolean
            Get
                Return CType(Me("CBX_PathsScheme"),Boolean)
            End Get
            Set
                Me("CBX_PathsScheme") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property CBX_Project1_text() As String
            Get
                Return CType(Me("CBX_Project1_text"),String)
            End Get
            Set
                Me("CBX_Project1_text") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property CBX_Project2_text() As String
            Get
                Return CType(Me("CBX_Project2_text"),String)
            End Get
            Set
                Me("CBX_Project2_text") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property CBX_Project3_text() As String
            Get
                Return CType(Me("CBX_Project3_text"),String)
            End Get
            Set
                Me("CBX_Project3_text") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property CBX_Project4_text() As String
            Get
                Return CType(Me("CBX_Project4_text"),String)
            End Get
            Set
                Me("CBX_Project4_text") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property CBX_Project5_text() As String
            Get
                Return CType(Me("CBX_Project5_text"),String)
            End Get
            Set
                Me("CBX_Project5_text") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property CBX_Project6_text() As String
            Get
                Return CType(Me("CBX_Project6_text"),String)
            End Get
            Set
                Me("CBX_Project6_text") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property CBX_Project7_text() As String
            Get
                Return CType(Me("CBX_Project7_text"),String)
            End Get
            Set
                Me("CBX_Project7_text") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property CBX_Project8_text() As String
            Get
                Return CType(Me("CBX_Project8_text"),String)
            End Get
            Set
                Me("CBX_Project8_text") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property CBX_Project9_text() As String
            Get
                Return CType(Me("CBX_Project9_text"),String)
            End Get
            Set
                Me("CBX_Project9_text") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property CBX_Project10_text() As String
            Get
                Return CType(Me("CBX_Project10_text"),String)
            End Get
            Set
                Me("CBX_Project10_text") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property TXT_PathsScheme() As String
            Get
                Return CType(Me("TXT_PathsScheme"),String)
            End Get
            Set
                Me("TXT_PathsScheme") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CBX_User() As Boolean
            Get
                Return CType(Me("CBX_User"),Boolean)
            End Get
            Set
                Me("CBX_User") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CBX_Company() As Boolean
            Get
                Return CType(Me("CBX_Company"),Boolean)
            End Get
            Set
                Me("CBX_Company") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CBX_Station() As Boolean
            Get
                Return CType(Me("CBX_Station"),Boolean)
            End Get
            Set
                Me("CBX_Station") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property SelectedCompany() As String
            Get
                Return CType(Me("SelectedCompany"),String)
            End Get
            Set
                Me("SelectedCompany") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property SelectedUser() As String
            Get
                Return CType(Me("SelectedUser"),String)
            End Get
            Set
                Me("SelectedUser") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property SelectedStation() As String
            Get
                Return CType(Me("SelectedStation"),String)
            End Get
            Set
                Me("SelectedStation") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property UseLastOpenedProjects() As String
            Get
                Return CType(Me("UseLastOpenedProjects"),String)
            End Get
            Set
                Me("UseLastOpenedProjects") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.WeldeRo.My.MySettings
            Get
                Return Global.WeldeRo.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
