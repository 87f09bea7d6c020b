Public Class frmGetText

    ''' <summary>
    ''' Shows the notification template in a modal dialog owned by owner. OK returns the edited
    ''' text; Cancel, or closing the dialog, returns Nothing so that the caller keeps its text.
    ''' A viewonly dialog shows the text without letting it be changed.
    ''' </summary>
    Public Shared Function GetText(ByVal owner As IWin32Window, ByVal text As String, ByVal viewonly As Boolean) As String
        Dim dlg As New frmGetText
        dlg.txtText.Text = text
        dlg.txtText.ReadOnly = viewonly
        Try
            If dlg.ShowDialog(owner) = DialogResult.OK Then Return dlg.txtText.Text
            Return Nothing
        Finally
            dlg.Dispose()
        End Try
    End Function

End Class
