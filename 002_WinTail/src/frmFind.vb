''' <summary>
''' Finds text in formMain.txtContent, from the caret on, then from the start. Shown modally as formFind.
''' </summary>
Public Class frmFind
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    Private Sub cmdFindNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFindNext.Click
        Dim txtContent As TextBox = formMain.txtContent
        ' The search starts behind the selection, so the next click finds the next match.
        Dim intPos As Integer = InStr(txtContent.SelectionStart + txtContent.SelectionLength + 1, txtContent.Text, txtFind.Text, CompareMethod.Text)
        ' Nothing behind the caret (Start and the navigation leave it at the end): once more from the start
        If intPos = 0 Then intPos = InStr(txtContent.Text, txtFind.Text, CompareMethod.Text)
        If intPos > 0 Then
            txtContent.SelectionStart = intPos - 1
            txtContent.SelectionLength = txtFind.Text.Length
            txtContent.ScrollToCaret()
        Else
            MsgBox("No more """ & txtFind.Text & """ found.", MsgBoxStyle.Information, "Find")
        End If
    End Sub
End Class
