' Serializable holder of one list view column's header text, width and position, with an empty
' constructor and one that sets all three fields.
Option Strict Off
Option Explicit On 

Imports System.Windows.Forms

<Serializable()> Public Class ListViewColumn
    Public header As String
    Public width As Integer
    Public order As Integer

    ' XmlSerializer needs a parameterless constructor.
    Public Sub New()
    End Sub

    Public Sub New(ByVal colHeader As String, ByVal colWidth As Integer, ByVal colOrder As Integer)
        Me.header = colHeader
        Me.width = colWidth
        Me.order = colOrder
    End Sub
End Class
