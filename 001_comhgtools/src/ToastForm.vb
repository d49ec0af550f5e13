Option Strict On
Option Explicit On 

Imports System.Threading
Imports System.Windows.Forms.Form


''' <summary>
''' Eine Gemeinsame Basisklasse für Formulare, die wie Windows-Messages am unteren Bildschirmrand erscheinen und wieder verschwinden.
''' </summary>
''' <remarks></remarks>
Public Class ToastForm

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Lässt das Fenster am unteren Bildschirmrand und damit am Rande der Sichtbarkeit erscheinen.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub fadeIn()
        Dim _rect As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(Me)
        ' Das Fenster rechts unten positionieren, mit der Breite nach Show (Mono skaliert es beim ersten Show)
        Me.Top = _rect.Height
        Me.Show()
        Me.Left = _rect.Width - Me.Width

        ' Das Fenster langsam sichtbar werden lassen
        For i As Integer = _rect.Height To (_rect.Height - Me.Height) Step -1
            Me.Top = i
            Me.Height = _rect.Height - i

            Thread.Sleep(2)
            Application.DoEvents()

        Next
    End Sub

    ''' <summary>
    ''' Lässt das Fenster am unteren Rand verschwinden.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub fadeOut()
        Dim _rect As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(Me)
        ' Die Höhe bleibt für ein weiteres fadeIn, das bis zu ihr wächst
        Dim _height As Integer = Me.Height
        Me.Top = _rect.Height
        Me.Left = _rect.Width - Me.Width

        For i As Integer = _rect.Height - Me.Height To _rect.Height
            Me.Top = i
            Me.Height = _rect.Height - i
            Thread.Sleep(2)
            Application.DoEvents()
        Next

        Me.Hide()
        Me.Height = _height
    End Sub

End Class
