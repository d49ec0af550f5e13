''' <summary>
''' Assembly-level attribute, allowed several times per assembly, that holds one category string,
''' set by the constructor and read through Category.
''' </summary>
<AttributeUsage(AttributeTargets.Assembly, AllowMultiple:=True)> _
Public Class AttributeLoggerCategories
    Inherits Attribute
    Dim strCategory As String

    Public Sub New(ByVal str_Category As String)
        strCategory = str_Category
    End Sub
    Public ReadOnly Property Category() As String
        Get
            Return strCategory
        End Get
    End Property

End Class
