Imports Microsoft.VisualBasic.ApplicationServices

Namespace My
	Partial Friend Class MyApplication

		''' <summary>
		''' The framework calls this at startup and throws if MainForm stays unset.
		''' </summary>
		Protected Overrides Sub OnCreateMainForm()
			MainForm = New MainForm
		End Sub

	End Class
End Namespace
