Imports System.IO

''' <summary>
''' Starts the SMTP server that stands in here (aiosmtpd) on localhost port 25, storing each
''' mail it accepts in a Maildir.
''' </summary>
Public Class SmtpServer
    Implements IDisposable
    Public ReadOnly strMaildir As String = Path.Combine(NewTempDir(), "mail")
    Private ReadOnly objProcess As Process

    Public Sub New()
        ' aiosmtpd's Mailbox handler stores each accepted message in strMaildir, while -l sets the
        ' address and port it listens on.
        objProcess = Process.Start("/usr/bin/python3", "-m aiosmtpd -n -l localhost:25 -c aiosmtpd.handlers.Mailbox " & strMaildir)
        ' Tries to connect up to 100 times, 100 ms apart, so construction waits about ten seconds
        ' at most for the server to listen.
        For i As Integer = 1 To 100
            Try
                Using objClient As New Net.Sockets.TcpClient("localhost", 25)
                End Using
                Exit For
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    Public Function mailWith(ByVal strText As String) As String
        ' Single fails on no match or on several matches, so each test gives its mail a subject no
        ' other mail has.
        Return Directory.GetFiles(Path.Combine(strMaildir, "new")).Select(Function(f) File.ReadAllText(f)).Single(Function(m) m.Contains(strText))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs when xUnit disposes the class fixture after the last test of SmtpTests.
        objProcess.Kill()
    End Sub
End Class

Public Class SmtpTests
    Implements IClassFixture(Of SmtpServer)
    Private ReadOnly objServer As SmtpServer
    Private ReadOnly strDir As String = NewTempDir()

    Public Sub New(ByVal server As SmtpServer)
        objServer = server
    End Sub

    Private Shared Function collection(ByVal ParamArray strItems() As String) As StringCollection
        Dim objCollection As New StringCollection
        For Each strItem As String In strItems
            objCollection.Add(strItem)
        Next
        Return objCollection
    End Function

    Private Shared Function attachmentBase64(ByVal strMail As String, ByVal strName As String) As String
        ' Starts at the attachment's name parameter, skips the part's headers up to the first
        ' blank line, then takes the text up to the marker that ends the part.
        Dim strPart As String = strMail.Substring(strMail.IndexOf("name=""" & strName & """"))
        strPart = strPart.Substring(strPart.IndexOf(vbLf & vbLf) + 2)
        ' The Base64 lines are joined back into one string by removing the line feeds.
        Return strPart.Substring(0, strPart.IndexOf("--s8ndicv63dfjsz3bndos")).Replace(vbLf, "")
    End Function

    <Fact> Public Sub SendMailDeliversBodyAndAttachmentToAllRecipients()
        Dim strAttachment As String = Path.Combine(strDir, "data.bin")
        File.WriteAllBytes(strAttachment, New Byte() {0, 1, 2, 250, 251, 252})
        Dim objMail As New Mail
        objMail.From = "sender@example.com"
        objMail.SendTo = collection("to1@example.com", "to2@example.com")
        objMail.CC = collection("cc@example.com")
        objMail.BCC = collection("bcc@example.com")
        objMail.Subject = "Mail " & strDir
        objMail.Body = "a=b äö" & New String("x"c, 1000)
        objMail.Attachments = collection(strAttachment)
        Dim objSMTP As New SMTP("localhost")
        objSMTP.Logfile = New Logger(Logger.lvlLoglevel.lvlInformation, Logger.modeLogMode.modeFile, Path.Combine(strDir, "smtp.log"), "Hello", "SmtpTests", True)

        Assert.True(objSMTP.sendMail(objMail))
        Dim strMail As String = objServer.mailWith(objMail.Subject)
        ' The server adds X-RcptTo with every envelope recipient, so the BCC address was delivered
        ' although no BCC header is written.
        Assert.Contains("X-RcptTo: to1@example.com, to2@example.com, cc@example.com, bcc@example.com", strMail)
        Assert.Contains("To: to1@example.com,to2@example.com", strMail)
        Assert.Contains("CC: cc@example.com", strMail)
        Assert.DoesNotContain("BCC:", strMail)
        ' Quoted-printable encodes "=" as =3D, the space as =20 and ä ö as =E4 =F6, and wraps
        ' after 25 source characters: six of "a=b äö" plus 19 x, then 25 x per line, each ending
        ' in a soft break "=".
        Assert.Contains(vbLf & "a=3Db=20=E4=F6" & New String("x"c, 19) & "=" & vbLf & New String("x"c, 25) & "=" & vbLf, strMail)
        Assert.Equal("AAEC+vv8", attachmentBase64(strMail, "data.bin"))
        Dim strLog As String = File.ReadAllText(Path.Combine(strDir, "smtp.log"))
        ' The SMTP dialogue is logged, including the RCPT TO for the hidden recipient and the
        ' server's 221 reply to QUIT.
        Assert.Contains("RCPT TO:<bcc@example.com>", strLog)
        Assert.Contains("221", strLog)
    End Sub

    <Fact> Public Sub SendMailKeepsLineInitialDotsAndSkipsAnEmptyCC()
        ' Wrapped after 25 characters, the body's "." starts a line; the second one's is a line of its own.
        For Each strBody As String In {"The server restarted fine. Nothing else to report.", "The server restarted fine."}
            Dim objMail As New Mail
            objMail.From = "sender@example.com"
            objMail.SendToString = "to@example.com"
            objMail.CC = New StringCollection
            objMail.Subject = "Dots " & Guid.NewGuid().ToString()
            objMail.Body = strBody
            Assert.True(New SMTP("localhost").sendMail(objMail))
            Dim strMail As String = objServer.mailWith(objMail.Subject)
            Assert.DoesNotContain("CC:", strMail)
            ' 18 skips "quoted-printable" (16 characters) and the two line feeds that end the
            ' part's headers.
            Dim strPart As String = strMail.Substring(strMail.IndexOf("quoted-printable" & vbLf & vbLf) + 18)
            ' Removing "=" plus line feed undoes the soft breaks before the =XX codes are decoded
            ' back.
            strPart = strPart.Substring(0, strPart.IndexOf(vbLf & vbLf & "--s8ndicv63dfjsz3bndos")).Replace("=" & vbLf, "")
            Assert.Equal(strBody, Text.RegularExpressions.Regex.Replace(strPart, "=[0-9A-F]{2}", Function(m) Chr(Convert.ToInt32(m.Value.Substring(1), 16))))
        Next
    End Sub

    <Fact> Public Sub SendMailIsFalseWhenRefusedOrUnreachable()
        Dim objMail As New Mail
        objMail.From = "sender@example.com"
        ' The server refuses this recipient, so sendMail reports False rather than throwing.
        objMail.SendToString = "not<valid"
        objMail.Subject = "Refused " & strDir
        Assert.False(New SMTP("localhost").sendMail(objMail))
        objMail.SendToString = "to@example.com"
        objMail.Attachments = collection(Path.Combine(strDir, "missing.bin"))
        Assert.False(New SMTP("localhost").sendMail(objMail))
        ' The .invalid top-level domain never resolves, which makes the host unreachable.
        Assert.False(New SMTP("nohost.invalid").sendMail(objMail))
        ' All three attempts share one subject, and none of them may reach the mailbox.
        Assert.False(Directory.GetFiles(Path.Combine(objServer.strMaildir, "new")).Any(Function(f) File.ReadAllText(f).Contains(objMail.Subject)))
    End Sub

    <Fact> Public Sub ZipAndMailSendsTheLogZipped()
        ' The application name appears in the mail's subject, so a unique name lets mailWith find
        ' exactly this mail.
        Dim objLogger As New Logger(Logger.lvlLoglevel.lvlInformation, Logger.modeLogMode.modeFile, Path.Combine(strDir, "app.log"), "Hello", "Zip" & Guid.NewGuid().ToString("N"), True)
        ' Enough text that does not compress well, so the attachment is longer than one SMTP line.
        Dim strLine As String = ""
        For i As Integer = 1 To 100
            strLine = Guid.NewGuid().ToString()
            objLogger.log(strLine, Logger.lvlLoglevel.lvlInformation)
        Next
        objLogger.zipAndMail("sender@example.com", "admin@example.com", "localhost")

        ' The zip is made beside the log and is no longer there once it has been mailed.
        Assert.False(File.Exists(Path.Combine(strDir, "app.zip")))
        Dim strMail As String = objServer.mailWith("Logfile for " & objLogger.Application & " attached")
        Dim objZip As New ICSharpCode.SharpZipLib.Zip.ZipInputStream(New MemoryStream(Convert.FromBase64String(attachmentBase64(strMail, "app.zip"))))
        objZip.GetNextEntry()
        ' The log goes on with the SMTP conversation after it was zipped.
        Dim strZipped As String = New StreamReader(objZip).ReadToEnd()
        ' The archive holds the log up to the last line written before zipAndMail.
        Assert.EndsWith(strLine & Environment.NewLine, strZipped)
        Assert.StartsWith(strZipped, File.ReadAllText(objLogger.Logfile))
    End Sub
End Class
