''' <summary>
''' Entry point for LoggerTests.CategoriesComeFromReferencedAssemblies: executed in its own
''' AppDomain, this assembly is the entry assembly, and it references Example, which declares a
''' logger category.
''' </summary>
Public Module Program
    Sub Main()
        LoggerCategories.InitCategoriesFromAssemblies()
        AppDomain.CurrentDomain.SetData("categories", LoggerCategories.ListCategories.ToArray())
    End Sub

    Public Function ExampleExe() As String
        Return New Uri(GetType(Example.Example).Assembly.CodeBase).LocalPath
    End Function

    Public Function NewTempDir() As String
        Return IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
    End Function
End Module
