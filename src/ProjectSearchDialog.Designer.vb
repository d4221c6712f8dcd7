Partial Class ProjectSearchDialog
    Inherits Form

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then
            _cancel.Dispose()
            _toolTip.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private ReadOnly _list As New ListView()
    Private ReadOnly _status As New Label()
    Private ReadOnly _addButton As Button = ZenvinorUiTheme.CreateButton("Add checked", True)
    Private ReadOnly _closeButton As Button = ZenvinorUiTheme.CreateButton("Cancel", False)
    Private ReadOnly _logButton As Button = ZenvinorUiTheme.CreateButton("Search log...", False)
    Private ReadOnly _toolTip As New ToolTip()
End Class
