''' <summary>
''' Keeps an ordered list of strings in CollectionBase's inner list: Add appends at the end, Remove
''' throws unless the index is from 0 to Count-1, and the default indexer reads by position.
''' </summary>
Public Class StringCollection
    Inherits System.Collections.CollectionBase
    Public Sub Add(ByVal item As String)
        List.Add(item)
    End Sub

    Public Sub Remove(ByVal index As Integer)
        If index > Count - 1 Or index < 0 Then Throw New Exception("Invalid index")
        List.RemoveAt(index)
    End Sub
    Default Public ReadOnly Property Item(ByVal index As Integer) As String
        Get
            Item = List(index)
        End Get
    End Property
End Class
