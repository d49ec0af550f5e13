' Writes log messages to the Windows Application event log, to a text file, or to both, filtering
' by a configured level and an optional list of allowed categories. Every property setter raises
' LogPropertyChange. Failures inside log calls are either rethrown or reported through LogError
' with the exception wrapped in ContainerEventArgs, depending on ThrowExceptions. The file name
' may hold a bracketed date format that currentFilename expands on each write; every file write
' opens, appends and closes the file under a lock. zipAndMail compresses the current file for
' mailing, and checkLimit keeps a rotation timestamp in the registry.
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Collections.Specialized

<Serializable()> Public Class Logger

    ' Loglevel
    Public Enum lvlLoglevel
        ''' <summary>
        ''' Higher values are more verbose: log passes a message when its level is at most the
        ''' configured one, so a configured lvlWarning (2) accepts Error (1) and Warning (2) but
        ''' drops Information (3). A message at lvlNothing passes any configuration but has no event
        ''' log entry type.
        ''' </summary>
        lvlNothing = 0
        lvlError = 1
        lvlWarning = 2
        lvlInformation = 3
    End Enum

    ' Logmode
    Public Enum modeLogMode
        ''' <summary>
        ''' The write paths test for modeBoth or the single mode, so modeBoth sends each message to
        ''' both targets.
        ''' </summary>
        modeEventlog = 0
        modeFile = 1
        modeBoth = 2
    End Enum

    Public Enum rotateUnit
        ''' <summary>
        ''' Used by checkLimit: hours and days measure time since the registry timestamp, size
        ''' compares the current file length in bytes.
        ''' </summary>
        hours = 0
        days = 1
        [size] = 2
    End Enum

    ' Variables
    Private mLogLevel As lvlLoglevel
    Private mLogMode As modeLogMode
    Private strLogFile As String
    Private strHello As String
    Private strApplication As String
    ''' <summary>
    ''' Nothing or an empty array means acceptsCategory lets every category through.
    ''' </summary>
    Private strArrCategoriesAllowed() As String
    Private bolThrowExceptions As Boolean
    <NonSerialized()> Private eventlog As EventLog
    ''' <summary>
    ''' True from construction until the first file write, which writes the header block and then
    ''' clears it.
    ''' </summary>
    Private bolFileNew As Boolean
    ''' <summary>
    ''' Level names indexed by the lvlLoglevel value and filled in the constructor; each text is
    ''' padded to 11 characters so the columns of file lines align.
    ''' </summary>
    Private strLevelText(4) As String
    ''' <summary>
    ''' Lives only for one WriteToFile call: fileOpen creates it and fileClose closes it.
    ''' </summary>
    Private output As System.IO.StreamWriter
    ' Variables to create the file(s)
    Private strFilename1 As String
    ''' <summary>
    ''' Together with strFilename1, the Logfile split into prefix, bracketed date format and suffix;
    ''' without brackets the whole name sits in strFilename1 and the other two stay empty.
    ''' </summary>
    Private strFilename2 As String
    Private strFilename3 As String

    ' Events
    Public Event LogPropertyChange As EventHandler
    ''' <summary>
    ''' Raised instead of throwing when ThrowExceptions is False; the ContainerEventArgs Cargo holds
    ''' the caught exception.
    ''' </summary>
    Public Event LogError As EventHandler

    ' Properties
    ' --- LogLevel --- 
    <CategoryAttribute("Common"), DescriptionAttribute("Stufe des Loggings. Information protokolliert am ausführlichsten")> _
    Public Property Level() As lvlLoglevel
        Get
            Return mLogLevel
        End Get
        Set(ByVal Value As lvlLoglevel)
            mLogLevel = Value
            RaiseEvent LogPropertyChange(Me, EventArgs.Empty)
        End Set
    End Property

    ' --- Modus --- 
    <CategoryAttribute("Common"), DescriptionAttribute("Wohin soll geschrieben werden?")> _
    Public Property Mode() As modeLogMode
        Get
            Return mLogMode
        End Get
        Set(ByVal Value As modeLogMode)
            mLogMode = Value
            RaiseEvent LogPropertyChange(Me, EventArgs.Empty)
        End Set
    End Property

    ' --- Datei --- 
    <CategoryAttribute("Common"), DescriptionAttribute("Der Name der Datei beim File-Logging")> _
    Public Property Logfile() As String
        Get
            Return strLogFile
        End Get
        Set(ByVal Value As String)
            ' A bare file name with no directory part is placed in the folder of the executing
            ' assembly, so "app.log" becomes that folder plus "\app.log".
            If Value <> "" AndAlso System.IO.Path.GetDirectoryName(Value) = "" Then
                strLogFile = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + "\" + Value
            Else
                strLogFile = Value
            End If
            ' First, find out if a datestring [ ] is already in place
            If (strLogFile.IndexOf("[") <> -1) And (strLogFile.IndexOf("]") <> -1) Then
                ' Splits at the first "[" and the first "]": "C:\logs\app_[yyyyMM].log" gives
                ' prefix "C:\logs\app_", format "yyyyMM" and suffix ".log".
                strFilename1 = strLogFile.Substring(0, strLogFile.IndexOf("["))
                strFilename2 = strLogFile.Substring(strLogFile.IndexOf("[") + 1, strLogFile.IndexOf("]") - strLogFile.IndexOf("[") - 1)
                strFilename3 = strLogFile.Substring(strLogFile.IndexOf("]") + 1, strLogFile.Length - strLogFile.IndexOf("]") - 1)
            Else
                strFilename1 = strLogFile
                strFilename2 = ""
                strFilename3 = ""
            End If
            RaiseEvent LogPropertyChange(Me, EventArgs.Empty)
        End Set
    End Property

    ' --- Hello --- 
    <CategoryAttribute("Common"), DescriptionAttribute("Die Begrüßung wird beim Beginn des Loggings ausgegeben")> _
    Public Property Hello() As String
        Get
            Return strHello
        End Get
        Set(ByVal Value As String)
            strHello = Value
            RaiseEvent LogPropertyChange(Me, EventArgs.Empty)
        End Set
    End Property

    ' --- Application --- 
    <CategoryAttribute("Common"), DescriptionAttribute("Hier kann der Name der loggenden Applikation vermerkt werden")> _
    Public Property Application() As String
        Get
            Return strApplication
        End Get
        Set(ByVal Value As String)
            strApplication = Value
            RaiseEvent LogPropertyChange(Me, EventArgs.Empty)
        End Set
    End Property

    ' --- ThrowExceptions --- 
    <CategoryAttribute("Common"), DescriptionAttribute("Sollen bei Log-Fehlern Exceptions geworfen werden?")> _
    Public Property ThrowExceptions() As Boolean
        Get
            Return bolThrowExceptions
        End Get
        Set(ByVal Value As Boolean)
            bolThrowExceptions = Value
            RaiseEvent LogPropertyChange(Me, EventArgs.Empty)
        End Set
    End Property

    ' --- Categories --- 
    <CategoryAttribute("Common"), DescriptionAttribute("Stufe des Loggings. Information protokolliert am ausführlichsten")> _
    Public Property CategoriesAllowed() As String()
        Get
            Return strArrCategoriesAllowed
        End Get
        Set(ByVal Value() As String)
            strArrCategoriesAllowed = Value
            RaiseEvent LogPropertyChange(Me, EventArgs.Empty)
        End Set
    End Property

    ' Methods
    ' --- Constructor ---
    Public Sub New(ByVal level As lvlLoglevel, ByVal mode As modeLogMode, ByVal logfile As String, ByVal hello As String, ByVal application As String, ByVal throwexceptions As Boolean)
        ' Assigning through the properties runs the Logfile path resolution and split.
        Me.Level = level
        Me.Mode = mode
        Me.Logfile = logfile
        Me.Hello = hello
        Me.Application = application
        Me.ThrowExceptions = throwexceptions
        bolFileNew = True
        ' Created after Application is set, so the event log source is the given application name.
        eventlog = New EventLog("Application", ".", strApplication)
        ' Text für Level bereitstellen
        strLevelText(lvlLoglevel.lvlNothing) = "Nothing    "
        strLevelText(lvlLoglevel.lvlInformation) = "Information"
        strLevelText(lvlLoglevel.lvlWarning) = "Warning    "
        strLevelText(lvlLoglevel.lvlError) = "Error      "
    End Sub

    ' --- Alternative Constructor --- 
    Public Sub New()
        ' Defaults: errors only, event log only, no file, a fixed application name as source, and
        ' exceptions thrown.
        Me.New(lvlLoglevel.lvlError, modeLogMode.modeEventlog, "", "Restart", "Contoso Application", True)
    End Sub

    ' --- Name des aktuellen Logfiles ---
    Private Function currentFilename() As String
        If strFilename2 <> "" Then
            ' The name is rebuilt on every call, so a dated pattern switches to a new file
            ' when the formatted date changes.
            Return strFilename1 + Format(Now, strFilename2) + strFilename3
        Else
            ' An empty date format means the resolved name is used unchanged.
            Return strFilename1
        End If
    End Function

    ' --- Logfile öffnen ---
    Private Sub fileOpen()
        If strLogFile <> "" Then
            ' FileMode.Append creates the file when missing and writes at its end;
            ' FileShare.ReadWrite lets other processes read or write the file while it is open.
            ' Text goes out in the system's default code page.
            output = New System.IO.StreamWriter(New System.IO.FileStream(currentFilename(), System.IO.FileMode.Append, System.IO.FileAccess.Write, System.IO.FileShare.ReadWrite), System.Text.Encoding.Default)
            output.BaseStream.Seek(0, System.IO.SeekOrigin.End)
        End If
    End Sub

    ' --- Logfile schließen ---
    Private Sub fileClose()
        ' The writer is closed but the field keeps the reference; the next WriteToFile replaces it
        ' through fileOpen.
        If Not output Is Nothing Then
            output.Flush()
            output.Close()
        End If
    End Sub

    ' --- Schreibe in Datei ---
    Private Sub WriteToFile(ByVal strText As String, ByVal Level As lvlLoglevel, ByVal str_Category As String)
        ' Locking the instance serializes file writes from several threads, so the header and
        ' message lines never interleave and the file is never opened twice at once.
        SyncLock Me
            fileOpen()
            Dim strCat As String

            ' The header is written once per instance; when the file already has content, it is
            ' appended after that content.
            If bolFileNew Then
                output.WriteLine("############################")
                ' The configured level, not the level of this message.
                output.WriteLine("Logging Level: " + strLevelText(mLogLevel))

                If strArrCategoriesAllowed Is Nothing Then
                    strCat = "<all>"
                Else
                    ' strCat starts as Nothing, which VB concatenation treats as empty, so {"db",
                    ' "net"} yields "db, net"; an empty array leaves "Categories: " with nothing
                    ' after it.
                    For intInd As Integer = 0 To strArrCategoriesAllowed.Length - 1
                        If intInd > 0 Then
                            strCat += ", "
                        End If
                        strCat += strArrCategoriesAllowed(intInd)
                    Next
                End If

                output.WriteLine("Categories: " + strCat)

                ' The Hello text closes the header, stamped like the message lines.
                output.WriteLine(Format(Now, "dd.MM.yyyy HH:mm") + " " + strHello)
                bolFileNew = False
            End If

            ' A warning in category "db" becomes the timestamp, "Warning    ", "<db>" and the
            ' text; an empty or Nothing category shows as "<>".
            output.WriteLine(Format(Now, "dd.MM.yyyy HH:mm") + " " + strLevelText(Level) + " <" + str_Category + "> " + strText)

            fileClose()
        End SyncLock
    End Sub

    ' --- Overload uses Category default = Nothing ---
    Public Sub log(ByVal strText As String, ByVal Level As lvlLoglevel)
        ' An empty category always passes acceptsCategory, so only the level filter applies.
        log(strText, Level, "")
    End Sub

    ' --- Logfile schreiben ---
    Public Sub log(ByVal strText As String, ByVal Level As lvlLoglevel, ByVal str_Category As String)
        Try
            ' Both filters must pass: with lvlWarning configured, an Information message (3 > 2)
            ' is dropped whatever its category.
            If Level <= mLogLevel AndAlso acceptsCategory(str_Category) Then
                If mLogMode = modeLogMode.modeBoth Or mLogMode = modeLogMode.modeEventlog Then
                    ' Recreated before every write, so the source follows the current Application
                    ' value rather than the one at construction.
                    eventlog.Dispose()
                    eventlog = New EventLog("Application", ".", strApplication)
                    ' lvlNothing has no case here, so such a message reaches only the file.
                    Select Case Level
                        Case lvlLoglevel.lvlInformation
                            eventlog.WriteEntry(strText, EventLogEntryType.Information)
                        Case lvlLoglevel.lvlWarning
                            eventlog.WriteEntry(strText, EventLogEntryType.Warning)
                        Case lvlLoglevel.lvlError
                            eventlog.WriteEntry(strText, EventLogEntryType.Error)
                    End Select
                End If
                If mLogMode = modeLogMode.modeBoth Or mLogMode = modeLogMode.modeFile Then
                    WriteToFile(strText, Level, str_Category)
                End If
            End If
        Catch exc As Exception
            ' A failure writing the event log in modeBoth jumps here and skips the file write.
            If bolThrowExceptions Then
                Throw exc
            Else
                RaiseEvent LogError(Me, New ContainerEventArgs(exc))
            End If
        End Try
    End Sub

    ' --- Logfile schreiben ---
    Public Sub log(ByVal exc As Exception)
        ' Level and category filters are not applied: an exception is always written as an error
        ' to every target the mode selects.
        Try
            If mLogMode = modeLogMode.modeBoth Or mLogMode = modeLogMode.modeEventlog Then
                eventlog.Dispose()
                eventlog = New EventLog("Application", ".", strApplication)
                eventlog.WriteEntry(convertExceptionToString(exc, 0), EventLogEntryType.Error)
            End If
            If mLogMode = modeLogMode.modeBoth Or mLogMode = modeLogMode.modeFile Then
                ' The Nothing category shows as "<>" in the file line.
                WriteToFile(convertExceptionToString(exc, 0), lvlLoglevel.lvlError, Nothing)
            End If
        Catch e As Exception
            If bolThrowExceptions Then
                Throw e
            Else
                RaiseEvent LogError(Me, New ContainerEventArgs(e))
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Nothing, empty or whitespace-only categories are always accepted, as is any category when
    ''' the allowed list is Nothing or empty; otherwise Array.IndexOf needs an exact, case-sensitive
    ''' match, so {"db"} rejects "DB" and "net".
    ''' </summary>
    Public Function acceptsCategory(ByVal str_Category As String) As Boolean
        If str_Category Is Nothing Then
            Return True
        End If
        If str_Category.Trim.Length = 0 Then
            Return True
        End If
        If strArrCategoriesAllowed Is Nothing Then
            Return True
        End If
        If strArrCategoriesAllowed.Length = 0 Then
            Return True
        End If
        If Array.IndexOf(strArrCategoriesAllowed, str_Category) <> -1 Then
            Return True
        End If
        Return False
    End Function

    ' --- Convert exceptions recursive to string ---
    Private Function convertExceptionToString(ByVal exc As Exception, ByVal int_Level As Integer) As String
        Dim strLog As String = ""
        ' Depth 0 is the outer exception and gets no heading; each inner exception gets a heading
        ' with its type and depth, so one inner exception yields the outer message and stack, then
        ' a depth-1 block.
        If int_Level > 0 Then
            strLog += Environment.NewLine + "InnerException (" + exc.GetType().ToString + ") : Tiefe " + int_Level.ToString + Environment.NewLine
        End If
        strLog += "Message: " + exc.GetType().ToString + ": " + exc.Message
        If TypeOf exc Is System.Runtime.InteropServices.ExternalException Then
            ' Subclasses of ExternalException, such as COMException and Win32Exception, also get
            ' their ErrorCode appended.
            strLog += ", ErrorCode: " + CType(exc, System.Runtime.InteropServices.ExternalException).ErrorCode.ToString
        End If
        strLog += Environment.NewLine + Environment.NewLine + "StackTrace:" + Environment.NewLine + exc.StackTrace + Environment.NewLine
        If Not (exc.InnerException Is Nothing) Then
            strLog += convertExceptionToString(exc.InnerException, int_Level + 1)
        End If
        Return strLog
    End Function

    ''' <summary>
    ''' Order: zip the current log file, build a mail to one recipient with the zip attached, hand
    ''' this logger to the SMTP object as its Logfile, send, then delete the zip.
    ''' </summary>
    Public Sub zipAndMail(ByVal strFrom As String, ByVal strRecipient As String, ByVal strMailServer As String)
        ' Create the SMTP-Object
        Dim objSMTP As New SMTP(strMailServer)
        Dim objMail As New Mail
        Dim objStrCol_recipients As New StringCollection
        Dim objStrCol_attachment As New StringCollection

        ' Logfile zippen
        Dim strZipfile As String = zip()

        objStrCol_recipients.Add(strRecipient)
        objMail.SendTo = objStrCol_recipients

        objStrCol_attachment.Add(strZipfile)
        objMail.Attachments = objStrCol_attachment

        ' Subject for the message
        objMail.Subject = "Logfile for " + strApplication + " attached"
        objMail.From = strFrom

        ' set Logfile
        objSMTP.Logfile = Me

        ' Send the message
        objSMTP.sendMail(objMail)

        ' delete the zipfile
        System.IO.File.Delete(strZipfile)
    End Sub

    ' --- ZIP ---
    Private Function zip() As String
        ' Create the CRC instance
        Dim crc As New ICSharpCode.SharpZipLib.Checksum.Crc32
        ' Instantiate and open the logfile
        ' The name fileOpen uses, so the zipped file is the one currently being written.
        Dim strFilename As String = currentFilename()

        ' Generate the zipfile name
        Dim strZipfile As String = System.IO.Path.ChangeExtension(strFilename, ".zip")

        ' Open the logfile first, so that a missing one leaves no open zipfile behind
        Dim fs As System.IO.FileStream = System.IO.File.OpenRead(strFilename)
        ' Create the ZipOutputStream
        Dim s As New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(System.IO.File.Create(strZipfile))

        s.SetLevel(9) ' 0-9, 9 being the highest level of compression
        Dim intFilesize As Integer = CInt(fs.Length)
        ' The upper bound is size minus one, giving exactly fs.Length bytes; an empty file gives a
        ' zero-length buffer. CInt limits the file to the Integer range.
        Dim buffer(intFilesize - 1) As Byte
        ' this reads all the file's bytes
        fs.Read(buffer, 0, buffer.Length)
        fs.Close()

        ' Create a ZipEntry for this file
        Dim entry As New ICSharpCode.SharpZipLib.Zip.ZipEntry(strFilename)
        entry.DateTime = DateTime.Now
        entry.Size = intFilesize

        ' Set Crc and Size of stream so ZipOutputStream knows which Crc belongs to which entry
        crc.Reset()
        crc.Update(buffer)
        entry.Crc = crc.Value

        ' Add file to zipstream
        s.PutNextEntry(entry)
        s.Write(buffer, 0, buffer.Length)

        ' Clean up
        s.Finish()
        s.Close()

        ' The zip sits next to the log file with its extension replaced, so "app.log" gives
        ' "app.zip".
        Return strZipfile
    End Function

    ' --- Check Limit ---
    Public Function checkLimit(ByVal interval As rotateUnit, ByVal intValue As Integer) As Boolean
        ' Only the file modes are checked; in event log mode this returns False without touching
        ' the registry.
        Dim RegVar As RegistryKey = Registry.LocalMachine
        Dim dateLastAccess As Date
        Dim bolCheckLimit As Boolean = False


        ' First check for the registry entry with the last access
        If mLogMode = modeLogMode.modeBoth Or mLogMode = modeLogMode.modeFile Then
            ' --- First Characteristics then the Registry-Entry ---
            ' Logging is done AT LEAST one day after the latest Logfile-Generation
            dateLastAccess = DateAdd(DateInterval.Day, 1, Now)

            ' The subkey is named after Application under the machine's Software key and opened
            ' writable because LastAccess may be updated below. On a first call the key is missing
            ' and dateLastAccess stays one day ahead, so the hours and days tests give a negative
            ' difference and return False. A key without a LastAccess value yields Nothing, which
            ' converts to the minimum Date, so those limits count as reached.
            Dim keyRead As Microsoft.Win32.RegistryKey = RegVar.OpenSubKey("Software\H&G\" + strApplication, True)

            ' Check if the registry entry exists
            If Not keyRead Is Nothing Then
                ' Key already exists => Get Datetime
                dateLastAccess = keyRead.GetValue("LastAccess")
            Else
                ' Create Key complete
                keyRead = RegVar.CreateSubKey("Software\H&G\" + strApplication)
            End If

            ' Then compare
            If interval = rotateUnit.hours Then
                ' we want to check if the given time span is over
                If DateDiff(DateInterval.Hour, dateLastAccess, Now) > intValue Then
                    ' DateDiff counts calendar boundaries crossed, and the test is strictly
                    ' greater: for days with limit 1, a LastAccess from yesterday gives 1 and is
                    ' not over, one from two days back gives 2 and is.
                    bolCheckLimit = True
                End If
            ElseIf interval = rotateUnit.days Then
                ' we want to check if the given time span is over
                If DateDiff(DateInterval.Day, dateLastAccess, Now) > intValue Then
                    bolCheckLimit = True
                End If
            Else
                ' we want to check if the file currently written is bigger than the given size
                Dim thisFile As New System.IO.FileInfo(currentFilename())
                ' Length is in bytes; FileInfo.Length throws FileNotFoundException if the current
                ' file does not exist yet.
                If (thisFile.Length > intValue) Then
                    bolCheckLimit = True
                End If
            End If

            ' Update LastAccess when the limit is reached, or when there is none yet, so the
            ' span counts from the latest Logfile-Generation
            If bolCheckLimit Or keyRead.GetValue("LastAccess") Is Nothing Then
                dateLastAccess = Now()
                keyRead.SetValue("LastAccess", dateLastAccess)
            End If
            keyRead.Close()
            RegVar.Close()
        End If

        ' For hours and days a True result resets LastAccess, so later calls count from now; for
        ' size the timestamp is reset but unused, so True repeats while the current file stays
        ' over the limit.
        Return bolCheckLimit
    End Function

End Class
