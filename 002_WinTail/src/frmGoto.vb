''' <summary>
''' Asks for the position to show from. The caller fills txtPosition and reads intPosition
''' when ShowDialog returns OK.
''' </summary>
Public Class frmGoto
    Inherits System.Windows.Forms.Form

    Public intPosition As Integer

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Read like the position box in getCurrentPosition: dots are stripped and
        ' AllowThousands accepts the culture's group separator.
        intPosition = Integer.Parse(txtPosition.Text.Replace(".", ""), Globalization.NumberStyles.Integer Or Globalization.NumberStyles.AllowThousands)
    End Sub
End Class
