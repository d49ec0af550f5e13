''' <summary>
''' Splash shown at start. WinTail_Load sets lblName to the title and fades it out.
''' </summary>
Public Class frmSplash
    Inherits com.hg.tools.ToastForm

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub
End Class
