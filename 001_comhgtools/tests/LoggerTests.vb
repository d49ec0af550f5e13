Imports System.IO
Imports Microsoft.Win32

Public Class LoggerTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test writes into a fresh temporary folder
    ''' of its own.
    ''' </summary>
    Private ReadOnly strDir As String = NewTempDir()

    Private Function fileLogger(ByVal level As Logger.lvlLoglevel, ByVal strFile As String) As Logger
        ' The last argument decides failure handling: True lets a failed write throw, False raises
        ' LogError instead (see LogFailureThrowsOrRaisesLogError).
        Return New Logger(level, Logger.modeLogMode.modeFile, Path.Combine(strDir, strFile), "Hello", "LoggerTests", True)
    End Function

    <Fact> Public Sub FileLogFiltersLevelAndCategoryAndWritesHeaderOnce()
        ' The [yyyyMMdd] part of the name is replaced by today's date, so the file read back below
        ' is app_ plus that date plus .log.
        Dim objLogger As Logger = fileLogger(Logger.lvlLoglevel.lvlWarning, "app_[yyyyMMdd].log")
        objLogger.CategoriesAllowed = New String() {"Mail", "Zip"}
        objLogger.log("warning kept", Logger.lvlLoglevel.lvlWarning, "Mail")
        objLogger.log("info dropped", Logger.lvlLoglevel.lvlInformation, "Mail")
        objLogger.log("other category dropped", Logger.lvlLoglevel.lvlError, "Db")
        ' A call without a category passes the category filter and is written with empty brackets,
        ' "<>".
        objLogger.log("no category kept", Logger.lvlLoglevel.lvlError)

        Dim strText As String = File.ReadAllText(Path.Combine(strDir, "app_" & Format(Now, "yyyyMMdd") & ".log"))
        ' Splitting on the header label yields one more piece than there are headers, so a count
        ' of 1 shows the header was written once for the whole file, not once per call.
        Assert.Equal(1, strText.Split(New String() {"Logging Level:"}, StringSplitOptions.None).Length - 1)
        Assert.Contains("Categories: Mail, Zip", strText)
        Assert.Contains("Hello", strText)
        ' Level names are padded to 12 characters: "Warning" plus five spaces, "Error" plus seven.
        Assert.Contains("Warning     <Mail> warning kept", strText)
        Assert.Contains("Error       <> no category kept", strText)
        Assert.DoesNotContain("dropped", strText)
    End Sub

    <Fact> Public Sub BareFileNameGoesIntoTheAssemblyFolder()
        Dim strName As String = Guid.NewGuid().ToString("N") & ".log"
        Dim objLogger As New Logger(Logger.lvlLoglevel.lvlError, Logger.modeLogMode.modeFile, strName, "Hello", "LoggerTests", True)
        objLogger.log("bare", Logger.lvlLoglevel.lvlError)
        ' A name without a folder is placed next to the assembly that contains Logger, not in the
        ' current directory.
        Dim strFile As String = Path.Combine(Path.GetDirectoryName(GetType(Logger).Assembly.Location), strName)
        Assert.Contains("bare", File.ReadAllText(strFile))
        ' That folder is not a temporary one, so the file is removed here.
        File.Delete(strFile)
    End Sub

    <Fact> Public Sub EventLogModesWriteEntries()
        ' Mono's local event log keeps each entry as a file under the given folder, in a subfolder
        ' per log, so entries can be read back as text below.
        Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & strDir)
        Try
            ' The default logger writes errors, and only errors, to the event log.
            Dim objDefault As New Logger()
            objDefault.log("default error", Logger.lvlLoglevel.lvlError)
            objDefault.log("default info", Logger.lvlLoglevel.lvlInformation)
            ' modeBoth writes the same entry to the file and to the event log.
            Dim objBoth As New Logger(Logger.lvlLoglevel.lvlInformation, Logger.modeLogMode.modeBoth, Path.Combine(strDir, "both.log"), "Hello", "LoggerTests", True)
            objBoth.log("both warning", Logger.lvlLoglevel.lvlWarning)

            Dim strEntries As String = String.Join("|", Directory.GetFiles(Path.Combine(strDir, "Application")).Select(Function(f) File.ReadAllText(f)))
            Assert.Contains("default error", strEntries)
            Assert.DoesNotContain("default info", strEntries)
            Assert.Contains("both warning", strEntries)
            Assert.Contains("both warning", File.ReadAllText(Path.Combine(strDir, "both.log")))
        Finally
            ' Cleared in Finally so that later tests use the normal event log again.
            Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", Nothing)
        End Try
    End Sub

    <Fact> Public Sub ExceptionIsLoggedWithInnerExceptionsPastTheFilters()
        ' lvlNothing together with a category list without the default category would drop any
        ' ordinary message; the exception overload still writes.
        Dim objLogger As Logger = fileLogger(Logger.lvlLoglevel.lvlNothing, "exc.log")
        objLogger.CategoriesAllowed = New String() {"Mail"}
        objLogger.log(New InvalidOperationException("outer", New IOException("inner")))
        Dim strText As String = File.ReadAllText(Path.Combine(strDir, "exc.log"))
        Assert.Contains("System.InvalidOperationException: outer", strText)
        Assert.Contains("InnerException (System.IO.IOException)", strText)
        Assert.Contains("System.IO.IOException: inner", strText)
    End Sub

    <Fact> Public Sub LogFailureThrowsOrRaisesLogError()
        Dim strBad As String = Path.Combine(strDir, "missing", "x.log")
        Dim objThrowing As New Logger(Logger.lvlLoglevel.lvlError, Logger.modeLogMode.modeFile, strBad, "Hello", "LoggerTests", True)
        ' With the throwing flag set, the missing folder surfaces as the file system's own
        ' exception.
        Assert.Throws(Of DirectoryNotFoundException)(Sub() objThrowing.log("x", Logger.lvlLoglevel.lvlError))

        Dim objQuiet As New Logger(Logger.lvlLoglevel.lvlError, Logger.modeLogMode.modeFile, strBad, "Hello", "LoggerTests", False)
        Dim objCargo As Object = Nothing
        ' With the flag cleared, the failure comes back only through LogError, whose
        ' ContainerEventArgs carries the exception as Cargo.
        AddHandler objQuiet.LogError, Sub(sender, e) objCargo = CType(e, ContainerEventArgs).Cargo
        objQuiet.log("x", Logger.lvlLoglevel.lvlError)
        Assert.IsType(Of DirectoryNotFoundException)(objCargo)
    End Sub

    <Fact> Public Sub CheckLimitComparesWithLastAccess()
        ' Without a log file there is nothing to check.
        Assert.False(New Logger().checkLimit(Logger.rotateUnit.hours, 3))
        ' A unique application name gives a registry key of its own, removed again in Finally.
        Dim strApp As String = "LoggerTests" & Guid.NewGuid().ToString("N")
        Dim objLogger As New Logger(Logger.lvlLoglevel.lvlError, Logger.modeLogMode.modeFile, Path.Combine(strDir, "limit_[yyyyMMdd].log"), "Hello", strApp, True)
        objLogger.log("0123456789", Logger.lvlLoglevel.lvlError)
        Try
            ' No LastAccess yet: it counts from tomorrow, so no limit is over.
            Assert.False(objLogger.checkLimit(Logger.rotateUnit.hours, 0))
            ' checkLimit closes the key, and Mono then refuses other handles on it: one each time.
            Dim setLastAccess As Action(Of Date) = Sub(datValue) Registry.LocalMachine.OpenSubKey("Software\H&G\" & strApp, True).SetValue("LastAccess", datValue)
            ' Five hours ago against a limit of four: 5 > 4, so the limit is over.
            setLastAccess(DateAdd(DateInterval.Hour, -5, Now))
            Assert.True(objLogger.checkLimit(Logger.rotateUnit.hours, 4))
            ' The limit was reached, so LastAccess counts from now; one not reached leaves it.
            Assert.False(objLogger.checkLimit(Logger.rotateUnit.hours, 4))
            setLastAccess(DateAdd(DateInterval.Day, -3, Now))
            ' Three days against a limit of three is not over; the same three days against two is.
            ' A limit is reached only when it is exceeded.
            Assert.False(objLogger.checkLimit(Logger.rotateUnit.days, 3))
            Assert.True(objLogger.checkLimit(Logger.rotateUnit.days, 2))
            Dim lngLength As Long = New FileInfo(Path.Combine(strDir, "limit_" & Format(Now, "yyyyMMdd") & ".log")).Length
            ' The size limit compares with the file's length: one byte below the length is over,
            ' the length itself is not.
            Assert.True(objLogger.checkLimit(Logger.rotateUnit.size, CInt(lngLength - 1)))
            Assert.False(objLogger.checkLimit(Logger.rotateUnit.size, CInt(lngLength)))
        Finally
            Registry.LocalMachine.DeleteSubKeyTree("Software\H&G\" & strApp)
        End Try
    End Sub

    <Fact> Public Sub CategoriesComeFromReferencedAssemblies()
        ' The new domain reuses this domain's setup, so the test assembly loads there as the entry
        ' assembly and Program.Main runs.
        Dim objDomain As AppDomain = AppDomain.CreateDomain("categories", Nothing, AppDomain.CurrentDomain.SetupInformation)
        objDomain.ExecuteAssembly(GetType(LoggerTests).Assembly.Location)
        ' Example is the only category found, taken from the attribute on the referenced Example
        ' assembly.
        Assert.Equal(New Object() {"Example"}, CType(objDomain.GetData("categories"), Object()))
        AppDomain.Unload(objDomain)
    End Sub
End Class
