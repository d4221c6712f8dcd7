' Part of a Windows Forms window class, with a private routine that takes a GroupBox.
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Private Sub AddProjectControls(groupBox As GroupBox)
    End Sub

End Class
