' Writes one text to a log file with com.hg.tools.Logger and prints the file's name:
'   mono Example.exe logfile=/tmp/example.log text="Hello"
<Assembly: com.hg.tools.AttributeLoggerCategories("Example")>

Public Module Example

    Sub Main()
        Dim objArgs As New com.hg.tools.Commandline
        Dim objLogger As New com.hg.tools.Logger(com.hg.tools.Logger.lvlLoglevel.lvlInformation, com.hg.tools.Logger.modeLogMode.modeFile, objArgs.getValue("logfile"), "Example started", "Example", True)
        objLogger.log(objArgs.getValue("text"), com.hg.tools.Logger.lvlLoglevel.lvlInformation, "Example")
        Console.WriteLine(objLogger.Logfile)
    End Sub

End Module
