' Shows a modal dialog to edit one string. The shared Dialog function creates the form, runs the
' edit and disposes the form, and it returns True only when the user confirms with OK.
Option Strict Off
Option Explicit On


Friend Class frmEdit
    Inherits System.Windows.Forms.Form
    Friend Shared Function Dialog(title As String, ByRef value As String) As Boolean

        Dim oForm As frmEdit

        oForm = New frmEdit
        Dialog = oForm._Edit(title, value)
        Call oForm.Dispose()

    End Function

    Private Function _Edit(title As String, ByRef value As String) As Boolean

        Me.Text = title
        TextBox1.Text = value

        ' If the dialog ends without OK, value is left unchanged and _Edit keeps its default of
        ' False.
        If ShowDialog() = Windows.Forms.DialogResult.OK Then
            value = TextBox1.Text
            _Edit = True
        End If

    End Function

End Class
