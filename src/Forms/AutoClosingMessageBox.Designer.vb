Namespace Forms
Partial Class AutoClosingMessageBox
    Private lblCountdown As Label
    Private richTextBox As RichTextBox
    Private chkOverrideAutoClose As CheckBox
End Class
End Namespace
