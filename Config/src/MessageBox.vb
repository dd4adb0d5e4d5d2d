''' <summary>
''' Wraps the Windows Forms message box so every dialog gets the same fixed caption. The exception
''' overloads join the message, the failing method's name and the stack trace, optionally followed
''' by extra text. They show this as an OK-only error box through the three-argument overload.
''' </summary>
Class MessageBox

    Public Shared Function Show(ByVal text As String) As DialogResult
        Return System.Windows.Forms.MessageBox.Show(text, "InFocus")
    End Function

    Public Shared Function Show(ByVal text As String, ByVal buttons As MessageBoxButtons) As DialogResult
        Return System.Windows.Forms.MessageBox.Show(text, "InFocus", buttons)
    End Function

    Public Shared Function Show(ByVal text As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
        Return System.Windows.Forms.MessageBox.Show(text, "InFocus", buttons, icon)
    End Function

    ' add new (exception) overload show methods here
    ' so that exceptions are automatically handled
    Public Shared Function Show(ByVal ex As Exception) As DialogResult
        Return Show(ex.Message & vbCrLf & ex.TargetSite.Name & vbCrLf & ex.StackTrace, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Function

    Public Shared Function Show(ByVal ex As Exception, ByVal text As String) As DialogResult
        Return Show(ex.Message & vbCrLf & ex.TargetSite.Name & vbCrLf & ex.StackTrace & vbCrLf & text, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Function

End Class
