' A Windows Forms tail viewer that opens a chosen file for shared reading, shows its last intShow
' bytes and arms a FileSystemWatcher whose Changed handler appends whatever the same StreamReader
' can read next, trimming the display to intShow characters. The toolbar dispatches by button
' index to browse, start, stop, clear, find and navigation commands. Navigation reseeks that
' shared reader through readByPosition, which also moves the point where the next watcher read
' continues. The from/to boxes hold offsets with thousands separators, and getCurrentPosition
' parses the "from" box back. Start must open the reader before Stopp, navigation or a watcher
' event use it.
Option Strict Off
Option Explicit On
Imports System.IO

Public Class WinTail
    Inherits System.Windows.Forms.Form
#Region "Variablen"

    ''' <summary>
    ''' After Start this holds only the name part, used as the watcher filter.
    ''' </summary>
    Private strFilename As String
    ''' <summary>
    ''' The directory part including its trailing separator, so strPath &amp; strFilename rebuilds
    ''' the full path.
    ''' </summary>
    Private strPath As String
    Private intShow As Integer
    Private intLastPosition As Integer
    ''' <summary>
    ''' One reader shared by Start, watcher_Changed and readByPosition; its position decides where
    ''' the next appended read begins.
    ''' </summary>
    Private input As StreamReader

#End Region

    Public Sub New()

        MyBase.New()

        InitializeComponent()
    End Sub

#Region "LogTail"

#Region "Original Tail Code"
    Public Shared Sub Main()
        Application.Run(New WinTail)
    End Sub


    ''' <summary>
    ''' Panel 0 carries messages, panel 1 the encoding and panel 2 the last update time.
    ''' </summary>
    Private Sub showStatus(ByVal strText As String)
        StatusBar1.Panels(0).Text = strText
    End Sub
    ''' <summary>
    ''' Start checks only for an empty name; the kB range is enforced through the Start button, not
    ''' here.
    ''' </summary>
    Private Sub Start()
        Dim enc As System.Text.Encoding
        Try
            strFilename = txtFilename.Text
            If strFilename = "" Then
                MsgBox("Please select a file for tailing", MsgBoxStyle.Exclamation, "Error")
                Exit Sub
            End If
            ' 2.0.6.0 start
            ' A relative name is taken from the current directory, so the path is never empty
            strFilename = Path.GetFullPath(strFilename)
            ' Split in Path und Filename
            Dim intPos As Integer = strFilename.LastIndexOf(Path.DirectorySeparatorChar)
            ' The watcher needs directory and name apart.
            strPath = strFilename.Substring(0, intPos + 1)
            strFilename = strFilename.Substring(intPos + 1)
            ' The encoding is detected on the full path first and then given to the StreamReader
            ' opened below with FileShare.ReadWrite, so the writing program can keep the file
            ' open.
            enc = com.hg.tools.Misc.getFileEncoding(strPath & strFilename)
            ' 2.0.6.0 end
            input = New StreamReader(New FileStream(strPath & strFilename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite), enc)
            StatusBar1.Panels(1).Text = "Encoding: " & input.CurrentEncoding.EncodingName
            ' kBytes to show times 1024, e.g. 10 gives 10240; this one value also caps the text
            ' kept on screen and sets the page step when navigating. Val reads the number as
            ' checkStartButton does, so "10 kB" gives 10 too.
            intShow = CInt(Val(txtBytes.Text)) * 1024
            intLastPosition = CInt(input.BaseStream.Length)
            ' Example with a 10 kB window: a 4,000-byte file is read from 0, and a 50,000-byte
            ' file from 50,000 - 10,240 = 39,760.
            If intShow > input.BaseStream.Length Then
                input.BaseStream.Position = 0
            Else
                input.BaseStream.Position = input.BaseStream.Length - intShow
            End If
            ' Taken before ReadToEnd so the from/to boxes show the byte range just read.
            Dim pos1 As Integer = CInt(input.BaseStream.Position)
            Dim strContent As String = input.ReadToEnd()
            txtContent.Text = ""
            txtContent.Text = strContent
            Me.scrollToEnd()
            Dim pos2 As Integer = CInt(input.BaseStream.Position)
            ' Only LastWrite and Size changes on this one file raise Changed.
            watcher.Filter = strFilename
            watcher.Path = strPath
            watcher.EnableRaisingEvents = True
            watcher.NotifyFilter = IO.NotifyFilters.LastWrite Or IO.NotifyFilters.Size
            ' While tailing, the inputs, Browse and Start are locked and Stop and navigation (5 to
            ' 9) are enabled; clear (3) and find (4) are left as they are.
            txtFilename.Enabled = False
            txtBytes.Enabled = False
            ToolBar1.Buttons(0).Enabled = False
            ToolBar1.Buttons(1).Enabled = False
            ToolBar1.Buttons(2).Enabled = True
            ToolBar1.Buttons(5).Enabled = True
            ToolBar1.Buttons(6).Enabled = True
            ToolBar1.Buttons(7).Enabled = True
            ToolBar1.Buttons(8).Enabled = True
            ToolBar1.Buttons(9).Enabled = True
            txtPositionVon.Text = pos1.ToString("###,##0")
            txtPositionBis.Text = pos2.ToString("###,##0")

            Call showStatus("Watching " & strPath & strFilename)
            updateTime()
        Catch ex As Exception When TypeOf ex Is IOException Or TypeOf ex Is UnauthorizedAccessException
            MsgBox("Could not open file.", MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    Private Sub Stopp()
        ' The watcher is switched off before the reader closes, so fewer events reach a closed
        ' reader.
        watcher.EnableRaisingEvents = False
        input.Close()
        ToolBar1.Buttons(0).Enabled = True
        ' Start is re-enabled only if the current inputs still pass checkStartButton.
        checkStartButton()
        ToolBar1.Buttons(2).Enabled = False
        ToolBar1.Buttons(5).Enabled = False
        ToolBar1.Buttons(6).Enabled = False
        ToolBar1.Buttons(7).Enabled = False
        ToolBar1.Buttons(8).Enabled = False
        ToolBar1.Buttons(9).Enabled = False
        txtFilename.Enabled = True
        txtBytes.Enabled = True
        Call showStatus("Stopped tailing " & strPath & strFilename)

    End Sub


    ''' <summary>
    ''' Reads from the reader's current position to the end, adds that to the shown text and keeps
    ''' only the last intShow characters. Example: intShow 10,240, 10,000 chars shown, 500 new gives
    ''' 10,500, so Substring(260, 10240) is kept.
    ''' </summary>
    Private Sub watcher_Changed(ByVal sender As Object, ByVal e As FileSystemEventArgs) Handles watcher.Changed
        Try
            Dim strContent As String = input.ReadToEnd()
            Dim pos1 As Integer
            Dim pos2 As Integer
            If strContent <> "" Then
                Dim intNewPosition As Integer
                strContent = txtContent.Text & strContent
                If strContent.Length > intShow Then
                    strContent = strContent.Substring(strContent.Length - intShow, intShow)
                End If
                txtContent.Text = ""
                txtContent.Text = strContent
                Me.scrollToEnd()
                intNewPosition = CInt(input.BaseStream.Position)
                ' The from offset is the reader position minus the kept text length, e.g. 50,500 -
                ' 10,240 = 40,260.
                pos1 = intNewPosition - txtContent.Text.Length
                pos2 = intNewPosition
                txtPositionVon.Text = pos1.ToString("###,##0")
                txtPositionBis.Text = pos2.ToString("###,##0")
            End If
        Catch ex As System.ObjectDisposedException
        End Try
        Call updateTime()
    End Sub

    Private Sub Browse()
        ' The dialog opens on the current name, and its FileName is copied back afterwards.
        Me.OpenFileDialog1.FileName = txtFilename.Text
        Me.OpenFileDialog1.ShowDialog()
        txtFilename.Text = OpenFileDialog1.FileName
        ' Focusing the name box and then moving focus away lets its Validating handler check the
        ' new name.
        Me.txtFilename.Focus()
        Me.txtContent.Focus()
    End Sub

    ''' <summary>
    ''' Validating never sets e.Cancel, so focus always leaves; it only shows or clears the error
    ''' and refreshes Start.
    ''' </summary>
    Private Sub txtFilename_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtFilename.Validating
        If txtFilename.Text = "" Then
            Dim strMeldung As String = "Please select a file for tailing..."
            ErrorProvider1.SetError(txtFilename, strMeldung)
            showStatus(strMeldung)
            checkStartButton()
        Else
            ErrorProvider1.SetError(txtFilename, "")
            showStatus("")
            checkStartButton()
        End If
    End Sub

    Private Sub txtBytes_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtBytes.Validating
        ' Val reads the leading number, so "abc" gives 0 and fails; the largest window is 100 kB,
        ' or 102,400 bytes.
        If Val(txtBytes.Text) < 1 Or Val(txtBytes.Text) > 100 Then
            Dim strMeldung As String = "Please enter a byte amount between 1 and 100 to display..."
            ErrorProvider1.SetError(Me.txtBytes, strMeldung)
            showStatus(strMeldung)
            checkStartButton()
        Else
            ErrorProvider1.SetError(Me.txtBytes, "")
            showStatus("")
            checkStartButton()
        End If
    End Sub

    ''' <summary>
    ''' Shared by both Validating handlers, both TextChanged handlers, Stopp and Load, so the Start
    ''' button always reflects the current inputs.
    ''' </summary>
    Private Sub checkStartButton()
        Dim blnOK As Boolean = True
        If Val(txtBytes.Text) < 1 Or Val(txtBytes.Text) > 100 Then blnOK = False
        If txtFilename.Text = "" Then blnOK = False
        Me.ToolBar1.Buttons(1).Enabled = blnOK
    End Sub


#End Region

#End Region

#Region "Private Sub's"

    Private Sub WinTail_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Splashsreen anzeigen
        Dim oSplash As New frmSplash

        ' 2.0.5.6 start
        ' Title setzen
        Dim Major As Integer = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major
        ' The title becomes the assembly name with Major.Minor.Build.
        Dim Minor As Integer = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor
        Dim Build As Integer = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Build
        Dim strTitel As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name & " - " & Major.ToString & "." & Minor.ToString & "." & Build.ToString
        Me.Text = strTitel
        oSplash.lblName.Text = strTitel
        ' 2.0.5.6 end

        oSplash.Show()
        Application.DoEvents()
        ' Keeps the splash visible about two seconds (200 × 10 ms), pumping messages so it paints.
        For i As Integer = 1 To 200
            Application.DoEvents()
            System.Threading.Thread.Sleep(10)
        Next
        ' 1.0.5.6 start
        ' Commandline checken
        If Environment.GetCommandLineArgs.Length > 1 Then
            txtFilename.Text = Environment.GetCommandLineArgs()(1)
        End If
        ' 1.0.5.6 end
        Me.ToolBar1.Buttons(2).Enabled = False
        Me.ToolBar1.Buttons(5).Enabled = False
        Me.ToolBar1.Buttons(6).Enabled = False
        Me.ToolBar1.Buttons(7).Enabled = False
        Me.ToolBar1.Buttons(8).Enabled = False
        Me.ToolBar1.Buttons(9).Enabled = False

        Call checkStartButton()
        formMain = Me
        oSplash.fadeOut()
        oSplash.Hide()
        oSplash.Dispose()
    End Sub
    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        ' Commands are chosen by the button's position in the toolbar, the same indices Start and
        ' Stopp enable and disable.
        Select Case ToolBar1.Buttons.IndexOf(e.Button)
            Case 0
                Call Browse()
            Case 1
                Call Start()
            Case 2
                Call Stopp()
            Case 3
                Me.txtContent.Clear()
            Case 4
                Call Find()
            Case 5
                Call gotoBegin()
            Case 6
                Call backward()
            Case 7
                Call gotoPosition()
            Case 8
                Call forward()
            Case 9
                Call gotoEnd()
        End Select

    End Sub
    ''' <summary>
    ''' Steps one window back from the current "from" offset, e.g. 40,960 - 10,240 = 30,720;
    ''' readByPosition clamps below 0.
    ''' </summary>
    Private Sub backward()
        readByPosition(getCurrentPosition() - intShow)
    End Sub
    Private Sub forward()
        readByPosition(getCurrentPosition() + intShow)
    End Sub
    Private Sub gotoPosition()
        Dim oGoto As New frmGoto

        ' The dialog is prefilled with the offset a forward step would reach.
        Dim pos As String = (getCurrentPosition() + intShow).ToString("###,##0")
        oGoto.txtPosition.Text = pos
        If oGoto.ShowDialog() = DialogResult.OK Then
            readByPosition(oGoto.intPosition)
        End If
        oGoto.Dispose()
    End Sub
    Private Sub gotoBegin()
        readByPosition(0)
    End Sub
    Private Sub gotoEnd()
        ' For files shorter than the window this is negative, and readByPosition raises it to 0.
        readByPosition(CInt(input.BaseStream.Length - intShow))
    End Sub
    Private Sub Find()
        formFind.ShowDialog(Me)
    End Sub

    Private Sub updateTime()
        StatusBar1.Panels(2).Text = "Last update: " & Format(Now, "HH:mm:ss")
    End Sub

    Private Sub txtFilename_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtFilename.DragDrop
        Dim Dateien() As String
        Dateien = CType(e.Data.GetData("FileDrop", False), String())
        ' Only the first of several dropped files is used.
        txtFilename.Text = Dateien(0)
    End Sub

    Private Sub txtFilename_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtFilename.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.All
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub txtFilename_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFilename.KeyPress
        ' Enter starts tailing directly, bypassing the Start button's enabled state.
        If e.KeyChar = ChrW(13) Then
            Call Start()
        End If
    End Sub

    Private Sub txtFilename_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFilename.TextChanged
        checkStartButton()
        ' The full path is shown as a tooltip on the label, since the box may be too narrow.
        Me.ToolTip1.SetToolTip(Me.lblFilename, txtFilename.Text)

    End Sub

    Private Sub txtBytes_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBytes.TextChanged
        checkStartButton()
    End Sub

    Private Sub chkTopMost_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTopMost.CheckedChanged
        Me.TopMost = chkTopMost.Checked
    End Sub

    Private Function getCurrentPosition() As Integer
        ' Removing "." before parsing with AllowThousands turns "40.960" into 40960; separators of
        ' the current culture are accepted by the parse itself.
        Dim strPos As String = txtPositionVon.Text.Replace(".", "")
        getCurrentPosition = Integer.Parse(strPos, Globalization.NumberStyles.Integer Or Globalization.NumberStyles.AllowThousands)
    End Function
    ''' <summary>
    ''' Clamps the start into 0 to Length - intShow, seeks there and shows one window. Example:
    ''' Length 50,000, intShow 10,240, a request for 45,000 becomes 39,760.
    ''' </summary>
    Private Sub readByPosition(ByVal intFrom As Integer)
        ' VB arrays take the upper bound, so this holds intShow + 1 chars; ReadBlock fills at most
        ' intShow, and only the intRead chars read are shown.
        Dim content(intShow) As Char
        Dim intTo As Integer
        Dim intRead As Integer
        If intFrom >= (input.BaseStream.Length - intShow) Then
            intFrom = CInt(input.BaseStream.Length - intShow)
        End If
        If intFrom < 0 Then intFrom = 0

        input.BaseStream.Seek(intFrom, SeekOrigin.Begin)
        ' Without discarding, the reader would return text still buffered from its previous
        ' position.
        input.DiscardBufferedData()
        intRead = input.ReadBlock(content, 0, intShow)
        ' The to offset adds the count of characters read to a byte offset.
        intTo = intFrom + intRead

        Dim strContent As String = New String(content, 0, intRead)
        txtContent.Text = ""
        txtContent.AppendText(strContent)
        txtPositionVon.Text = intFrom.ToString("###,##0")
        txtPositionBis.Text = intTo.ToString("###,##0")
    End Sub

    ''' <summary>
    ''' Putting the caret on the last character with no selection and scrolling to it shows the
    ''' newest lines; an empty box is left alone.
    ''' </summary>
    Private Sub scrollToEnd()
        If txtContent.TextLength > 0 Then
            txtContent.SelectionStart = txtContent.TextLength - 1
            txtContent.SelectionLength = 0
            txtContent.ScrollToCaret()
        End If
    End Sub
#End Region

End Class
