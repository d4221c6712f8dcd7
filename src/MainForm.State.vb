' Holds the form's shared state: lookup tables, page and button lists, labels, services and
' license data that other parts of the class read and fill. The constructor builds the controls,
' and Dispose releases them.
Imports System.ComponentModel
Imports System.Net.Http
Imports System.IO.Compression
Imports System.Text.Json
Imports System.Text.Json.Serialization
Imports System.Net.NetworkInformation

Imports WeldeRo.Services

Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Ordinal comparison makes keys match only on exact characters, so "Office" and "office" are
    ''' separate entries.
    ''' </summary>
    Friend ReadOnly WifiWorkspaces As New Dictionary(Of String, String)(StringComparer.Ordinal)

    Private ReadOnly _statusLabel As New Label
    Private ReadOnly _licenseLabel As New Label

    Private ReadOnly _runningVersion As String = GetType(MainForm).Assembly.GetName().Version.ToString(3)
    Private ReadOnly _pages As New List(Of Panel)
    Private ReadOnly _pageButtons As New List(Of Button)
    Private ReadOnly _sectionNotes As New Dictionary(Of GroupBox, String)()
    Private ReadOnly _themeToolTip As New ToolTip()
    Private ReadOnly _shortcutMenu As New ContextMenuStrip()
    Private ReadOnly _noteFont As New System.Drawing.Font("Segoe UI", 9)

    Friend ProjectRows As New List(Of ProjectRow)
    Public EplanRows As New List(Of EplanRow)

    Private _eplanService As New EplanService
    Private _license As New LicenseInfo()

    Private _initializingSettings As Boolean = True
    Private ReadOnly eplanSvc As New EplanService()

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit Dispose, not from the finalizer.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs in Finally so the base form is disposed even if components.Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
