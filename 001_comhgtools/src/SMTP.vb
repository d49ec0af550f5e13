Imports System.Net
Imports System.Text
Imports System.Net.Sockets
Imports System.IO

''' <summary>
''' Simple SMTP class
''' </summary>
''' <remarks></remarks>
Public Class SMTP

    Private Const BOUNDARY As String = "s8ndicv63dfjsz3bndos"

    Private ASCII As Encoding = Encoding.ASCII
    Private uni As Encoding = Encoding.Unicode

    Private strServer As String

    Private objLogger As Logger
    ''' <summary>
    ''' SMTP-Server
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Server() As String
        Get
            Return strServer
        End Get
        Set(ByVal Value As String)
            strServer = Value
        End Set
    End Property

    ''' <summary>
    ''' DEPRECATED: Logforschreibung. Anstelle den Logger einer Mail-Instanz mit Werten zu füllen, sind die entsprechenden Methoden des Loggers anzuwenden (siehe "hg.tools.Logger").
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Logfile() As Logger
        Get
            Return objLogger
        End Get
        Set(ByVal Value As Logger)
            objLogger = Value
        End Set
    End Property

    ''' <summary>
    ''' Creates a new SMTP instance
    ''' </summary>
    ''' <param name="strMailServer">Address of the SMTP Server, e.g. 'smtp.mydomain.com'</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal strMailServer As String)
        strServer = strMailServer
    End Sub

#Region "Mail S&T"

    ''' <summary>
    ''' Send a Mail
    ''' </summary>
    ''' <param name="email">Mail to be sent</param>
    ''' <returns>Success (Boolean)</returns>
    ''' <remarks></remarks>
    Public Function sendMail(ByVal email As Mail) As Boolean

        'Boolean Flag, set when the last MIME part has been sent
        Dim MIMEDone As Boolean = False
        Dim soc As Socket = Nothing

        Try

            'Initiate the Socket Connection to the Server at Port 25
            Dim qEndPoint As New IPEndPoint(Dns.Resolve(strServer).AddressList(0), 25)
            soc = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            soc.Connect(qEndPoint)

            If Not soc.Connected Then Throw New System.Exception("Could not create connection")
            'Receive the services ready report
            If receive(soc) <> 220 Then Throw New System.Exception("Server did respond with an error")

            'Send the HELO command to the server
            send(soc, "HELO " & Dns.GetHostName)
            If receive(soc) <> 250 Then Throw New System.Exception("Could not log in")

            'Select the Account of the Mail sender
            send(soc, "MAIL FROM:<" & email.From & ">")
            If receive(soc) <> 250 Then Throw New System.Exception("Server did not accept sender")

            'Send the addressees, CC and BCC included, to the server
            For Each colRcpt As StringCollection In New StringCollection() {email.SendTo, email.CC, email.BCC}
                If Not colRcpt Is Nothing Then
                    For Each strRcpt As String In colRcpt
                        send(soc, "RCPT TO:<" & strRcpt & ">")
                        If receive(soc) <> 250 Then Throw New System.Exception("Server did not accept recipient")
                    Next
                End If
            Next

            'Ready to send the data
            send(soc, "DATA")
            If receive(soc) <> 354 Then Throw New System.Exception("Server did not accept data")

            send(soc, "MIME-Version: 1.0")
            send(soc, "Content-Type: multipart/mixed; boundary=" & BOUNDARY)

            'Send Header
            Dim strTempstring As String = ""
            For Each strRcpt As String In email.SendTo
                strTempstring += strRcpt & ","
            Next
            strTempstring = strTempstring.Remove(strTempstring.Length - 1, 1)

            send(soc, "To: " & strTempstring)

            If Not email.CC Is Nothing Then
                strTempstring = ""
                For Each strRcpt As String In email.CC
                    strTempstring += strRcpt & ","
                Next
                If strTempstring <> "" Then strTempstring = strTempstring.Remove(strTempstring.Length - 1, 1)

                If Not strTempstring = "" Then send(soc, "CC: " & strTempstring)
            End If

            'BCC addresses are hidden: they get their RCPT TO above, and no header

            send(soc, "Subject: " & email.Subject)

            send(soc, "")
            send(soc, "This is a multi-part message in MIME format.")
            send(soc, "")

            send(soc, "--" & BOUNDARY)
            If email.Attachments Is Nothing Then MIMEDone = True

            If Not email.Body Is Nothing Then
                send(soc, "Content-Type: text/plain; charset=" & Chr(34) & "iso-8859-1" & Chr(34))
                send(soc, "Content-Transfer-Encoding: quoted-printable")
                send(soc, "")
                'Soft line breaks after every 25 characters, encoded ones taking 3: lines of at most 76;
                'a line-initial "." is doubled, as SMTP takes it away again (RFC 5321, 4.5.2)
                send(soc, System.Text.RegularExpressions.Regex.Replace(System.Text.RegularExpressions.Regex.Replace(toQuotedPrintable(email.Body), "(?:=[0-9A-F]{2}|[^=]){25}(?=.)", "$0=" & vbCrLf), "(?m)^\.", ".."))
                send(soc, "")

                If MIMEDone Then
                    send(soc, "--" & BOUNDARY & "--")
                Else
                    send(soc, "--" & BOUNDARY)
                End If

            End If

            'Real attachments are handled here
            If Not email.Attachments Is Nothing Then

                For i As Integer = 0 To email.Attachments.Count - 1

                    'Build the filename
                    Dim strFileName As String = email.Attachments.Item(i)
                    Dim strFile As String
                    If strFileName.LastIndexOf(Path.DirectorySeparatorChar) <> -1 Then
                        strFile = strFileName.Substring(strFileName.LastIndexOf(Path.DirectorySeparatorChar) + 1, strFileName.Length - strFileName.LastIndexOf(Path.DirectorySeparatorChar) - 1)
                    Else
                        strFile = strFileName
                    End If

                    send(soc, "Content-Type: application/octet-stream; name=" & Chr(34) & strFile & Chr(34))
                    send(soc, "Content-Transfer-Encoding: base64")
                    send(soc, "")

                    'Base64 lines of at most 76 characters (RFC 2045); SMTP refuses lines over 1000
                    send(soc, System.Text.RegularExpressions.Regex.Replace(New String(toBase64(strFileName)), ".{76}(?=.)", "$0" & vbCrLf))
                    send(soc, "")

                    If i = email.Attachments.Count - 1 Then
                        send(soc, "--" & BOUNDARY & "--")
                    Else
                        send(soc, "--" & BOUNDARY)
                    End If
                Next

            End If


            'Ends the Mail
            send(soc, ".")
            If receive(soc) <> 250 Then Throw New System.Exception("Server could not send message")

            'Quits the Connection
            send(soc, "QUIT")
            If receive(soc) <> 221 Then Throw New System.Exception("Could not log off")
            soc.Close()

            sendMail = True

        Catch ex As Exception
            If Not objLogger Is Nothing Then objLogger.log(ex)
            If Not soc Is Nothing Then soc.Close()
            sendMail = False

        End Try

    End Function

    Private Function toBase64(ByVal strFilename As String) As Char()
        Dim intBase64Length As Integer
        Dim Binary() As Byte, Base64() As Char

        Try
            'Datei laden
            Dim fs As New System.IO.FileStream(strFilename, FileMode.Open, FileAccess.Read)
            ReDim Binary(CInt(fs.Length) - 1)
            fs.Read(Binary, 0, CInt(fs.Length))
            fs.Close()

        Catch ex As System.Exception
            If Not objLogger Is Nothing Then objLogger.log(ex)
            'An attachment that can't be read fails the whole mail
            Throw
        End Try

        'Speicherbedarf der Base64 Daten berechnen (3 Byte = 4 Bytes)
        intBase64Length = CInt((4 / 3) * Binary.Length)
        'und ggf. auf 4 aufrunden
        If intBase64Length Mod 4 <> 0 Then intBase64Length += 4 - intBase64Length Mod 4

        'Speicher des Base64 Arrays festlegen
        ReDim Base64(intBase64Length - 1)

        'Konvertieren, bei Fehlern eine Fehlerbehandlung durchführen
        Try
            Convert.ToBase64CharArray(Binary, 0, Binary.Length, Base64, 0)


        Catch ex As ArgumentNullException
            If Not objLogger Is Nothing Then objLogger.log("Binary data array is null.", Logger.lvlLoglevel.lvlError)
            Return Nothing
        Catch ex As ArgumentOutOfRangeException
            If Not objLogger Is Nothing Then objLogger.log("Char Array is not large enough.", Logger.lvlLoglevel.lvlError)
            Return Nothing
        End Try

        Return Base64
    End Function

    Private Function toQuotedPrintable(ByVal strText As String) As String
        Dim intCounter, intAsciiValue As Integer

        For intCounter = 0 To strText.Length - 1
            intAsciiValue = Asc(strText.Substring(intCounter, 1))
            If intAsciiValue < 33 Or intAsciiValue = 61 Or intAsciiValue > 126 Then
                toQuotedPrintable += "=" & Hex(intAsciiValue).PadLeft(2, "0"c)
            Else
                toQuotedPrintable += Chr(intAsciiValue)
            End If
        Next
    End Function

    'Receive the SMTP server's response
    Private Function receive(ByVal soc As Socket) As Integer
        Dim intBytesReceived As Integer
        Dim b(256) As Byte
        Dim strResponse As String

        intBytesReceived = soc.Receive(b, b.Length, SocketFlags.None)
        'returns the response message
        strResponse = ASCII.GetString(b, 0, intBytesReceived)
        If Not objLogger Is Nothing Then objLogger.log(strResponse, Logger.lvlLoglevel.lvlInformation)

        'but here we need just the result code
        receive = CInt(strResponse.Substring(0, 3))

    End Function

    Private Sub send(ByVal soc As Socket, ByVal strMessage As String)
        If Not objLogger Is Nothing Then objLogger.log(strMessage, Logger.lvlLoglevel.lvlInformation)
        Dim b() As Byte = ASCII.GetBytes(strMessage & vbCrLf)
        soc.Send(b, b.Length, SocketFlags.None)
    End Sub

#End Region


End Class
