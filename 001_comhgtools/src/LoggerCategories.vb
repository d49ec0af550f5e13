Imports System.Collections
Imports System.Reflection

''' <summary>
''' Imports Logger Categories from Referenced Assemblies
''' </summary>
''' <remarks></remarks>
Public Class LoggerCategories
    Public Shared ListCategories As New ArrayList
    Shared Sub InitCategoriesFromAssemblies()
        'Lets check the Entry Assembly
        ListCategories.Clear()
        Dim entryAssembly As Assembly = Assembly.GetEntryAssembly
        'For each referenced assembly
        For Each referencedName As AssemblyName In entryAssembly.GetReferencedAssemblies()
            'Load that referenced assembly
            Dim referencedAssembly As Assembly = Assembly.Load(referencedName.FullName)
            'Load its Custom attributes
            Dim attributen() As Object = referencedAssembly.GetCustomAttributes(GetType(AttributeLoggerCategories), True)
            If Not attributen Is Nothing Then
                'There are Logger Category return them and add them to the internal list
                For Each categoryAttribute As AttributeLoggerCategories In attributen
                    ListCategories.Add(categoryAttribute.Category)
                Next
            End If
        Next


    End Sub

End Class
