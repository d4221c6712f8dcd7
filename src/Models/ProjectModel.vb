Namespace Models
    ''' Project entry with selection flag.
    Public Class ProjectModel
        Public Sub New()
        End Sub

        ''' <summary>
        ''' No validation is done; Nothing is stored as given.
        ''' </summary>
        Public Sub New(filePath As String, isSelected As Boolean)
            Me.FilePath = filePath
            Me.IsSelected = isSelected
        End Sub

        ''' Project file path on disk.
        Public Property FilePath As String = String.Empty
        ''' Selection state.
        Public Property IsSelected As Boolean = False

        ''' <summary>
        ''' Gives e.g. "[True] plan" or, with an empty path, "[False] ".
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format("[{0}] {1}", Me.IsSelected, Me.FilePath)
        End Function
    End Class
End Namespace
