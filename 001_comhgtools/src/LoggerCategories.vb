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
        Dim assemblytest As Assembly = Assembly.GetEntryAssembly
        'For each referenced assembly
        For Each Assemblies As AssemblyName In assemblytest.GetReferencedAssemblies()
            'Load that referenced assembly
            Dim test As Assembly = Assembly.Load(Assemblies.FullName)
            'Load its Custom attributes
            Dim attributen() As Object = test.GetCustomAttributes(GetType(AttributeLoggerCategories), True)
            If Not attributen Is Nothing Then
                'There are Logger Category return them and add them to the internal list
                For Each attributecode As AttributeLoggerCategories In attributen
                    ListCategories.Add(attributecode.Category)
                Next
            End If
        Next


    End Sub

End Class
