Namespace Models
    ''' Persisted settings model.
    Public Class ApplicationSettings
        ''' Tracked projects.
        Public Property Projects As List(Of ProjectModel) = New List(Of ProjectModel)()
        ''' Checkbox states.
        Public Property CheckboxStates As Dictionary(Of String, Boolean) = New Dictionary(Of String, Boolean)()
        ''' Textbox values.
        Public Property TextboxValues As Dictionary(Of String, String) = New Dictionary(Of String, String)()
        ''' Last save time.
        Public Property LastSavedAt As Date = DateTime.Now
    End Class
End Namespace
