Imports Microsoft.VisualBasic.ApplicationServices

Namespace My
	Partial Friend Class MyApplication

		''' <summary>
		''' The framework calls this at startup and throws if MainForm stays unset.
		''' </summary>
		Protected Overrides Sub OnCreateMainForm()
			' Under Mono, WinForms must open the X display before System.Drawing does (the form's font),
			' or its own XOpenDisplay fails now and then on a busy machine ("Could not open display").
			Application.DoEvents()
			MainForm = New MainForm
		End Sub

	End Class
End Namespace
