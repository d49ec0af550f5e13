''' <summary>
''' Eine Standardausführung der ToastForm, die lediglich eine Textbox enthält.
''' </summary>
''' <remarks></remarks>
Public Class StandardToastForm
    Inherits com.hg.tools.ToastForm

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    Public Property Infotext() As String
        Get
            Return txtInfotext.Text
        End Get
        Set(ByVal value As String)
            txtInfotext.Text = value
        End Set
    End Property

    Private Sub txtInfotext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtInfotext.Click
        Me.fadeOut()
    End Sub
End Class
