Imports System.IO

Public Class ToolsTests
    Private ReadOnly strDir As String = NewTempDir()

    <Fact> Public Sub SerialHelperRoundTripsAListViewColumn()
        ' The same column is saved and loaded once in each of the three formats, each into a file
        ' of its own.
        For Each typ As SerialTyp In New SerialTyp() {SerialTyp.SOAP, SerialTyp.XML, SerialTyp.BINARY}
            Dim strFile As String = Path.Combine(strDir, typ.ToString())
            SerialHelper.save(typ, New ListViewColumn("Name", 120, 2), strFile)
            Dim objColumn As ListViewColumn = CType(SerialHelper.load(typ, strFile, GetType(ListViewColumn)), ListViewColumn)
            ' Header, width and order are joined into one string so that a single assertion checks
            ' all three.
            Assert.Equal("Name|120|2", objColumn.header & "|" & objColumn.width & "|" & objColumn.order)
        Next
    End Sub

    <Fact> Public Sub MiscGetsAndSetsPropertiesByName()
        Dim objMail As New Mail
        ' The property is found by its name at run time, set, then read back through the same
        ' lookup.
        Misc.setPropertyValue(objMail, "Subject", "Hi")
        Assert.Equal("Hi", Misc.getPropertyValue(objMail, "Subject"))
    End Sub

    <Fact> Public Sub GetFileEncodingReadsTheByteOrderMark()
        Dim strFile As String = Path.Combine(strDir, "enc.txt")
        ' A UTF-8 file with a byte order mark is reported as Encoding.UTF8.
        File.WriteAllText(strFile, "x", New Text.UTF8Encoding(True))
        Assert.Equal(Text.Encoding.UTF8, Misc.getFileEncoding(strFile))
        ' UTF-16 little and big endian and UTF-32 little and big endian, each written with its
        ' byte order mark, are recognised again.
        For Each objEncoding As Text.Encoding In {Text.Encoding.Unicode, Text.Encoding.BigEndianUnicode, Text.Encoding.UTF32, New Text.UTF32Encoding(True, True)}
            File.WriteAllText(strFile, "x", objEncoding)
            Assert.Equal(objEncoding, Misc.getFileEncoding(strFile))
        Next
        File.WriteAllText(strFile, "plain", New Text.UTF8Encoding(False))
        ' Without a byte order mark the answer falls back to Encoding.Default.
        Assert.Equal(Text.Encoding.Default, Misc.getFileEncoding(strFile))
    End Sub

    <Fact> Public Sub ExampleLogsTheTextGivenAsArguments()
        Dim strLog As String = Path.Combine(strDir, "example.log")
        ' The quoted "text=Hello a=b" arrives as a single argument; its value keeps the space and
        ' the second "=".
        Dim objInfo As New ProcessStartInfo("mono", """" & ExampleExe() & """ logfile=" & strLog & " ""text=Hello a=b""")
        objInfo.UseShellExecute = False
        objInfo.RedirectStandardOutput = True
        objInfo.RedirectStandardError = True
        Dim objProcess As Process = Process.Start(objInfo)
        ' Reading stderr to the end also waits until the process has closed its output.
        Assert.Equal("", objProcess.StandardError.ReadToEnd())
        ' The program prints Logger.Logfile, which for a full path is the path as given.
        Assert.Equal(strLog, objProcess.StandardOutput.ReadToEnd().Trim())
        Assert.Contains("<Example> Hello a=b", File.ReadAllText(strLog))
        ' Unknown names give "".
        Assert.Equal("", New Commandline().getValue("nothing"))
    End Sub

    <Fact> Public Sub StringCollectionChecksTheIndexOnRemove()
        Dim objCollection As New StringCollection
        objCollection.Add("a")
        objCollection.Add("b")
        Assert.Equal("b", objCollection(1))
        ' Assert.Throws needs exactly System.Exception, so an index equal to the count fails with
        ' that type and the message "Invalid index".
        Assert.Equal("Invalid index", Assert.Throws(Of Exception)(Sub() objCollection.Remove(2)).Message)
        Assert.Throws(Of Exception)(Sub() objCollection.Remove(-1))
        objCollection.Remove(0)
        ' Removing index 0 moves "b" up to the front.
        Assert.Equal(New String() {"b"}, objCollection.Cast(Of String)())
    End Sub

    <Fact> Public Sub AdvancedErrorProviderSeesErrorsOnLeafControlsOnly()
        Dim objForm As New Form
        Dim objPanel As New Panel
        Dim objText As New TextBox
        objPanel.Controls.Add(objText)
        objForm.Controls.Add(objPanel)
        Dim objProvider As New AdvancedErrorProvider
        objProvider.Form = objForm
        objForm.Show()
        Assert.False(objProvider.isActive())
        objProvider.SetError(objPanel, "on the container")
        ' An error on the panel, which has a child control, does not count; only the text box
        ' without children makes the provider active.
        Assert.False(objProvider.isActive())
        objProvider.SetError(objText, "on the leaf")
        Assert.True(objProvider.isActive())
        objForm.Close()
    End Sub

    <Fact> Public Sub ToastFadesInAndStandardToastFadesOutWhenClicked()
        Dim objToast As New StandardToastForm
        objToast.Infotext = "Saved"
        objToast.fadeIn()
        Assert.True(objToast.Visible)
        ' Wholly on the screen, at its bottom right, at the size it is shown with.
        Dim rctArea As Drawing.Rectangle = Screen.GetWorkingArea(objToast)
        Dim rctBounds As Drawing.Rectangle = objToast.Bounds
        Assert.True(rctArea.Contains(rctBounds), rctBounds.ToString())
        Assert.Equal(New Drawing.Point(rctArea.Right, rctArea.Bottom), New Drawing.Point(rctBounds.Right, rctBounds.Bottom))
        Dim objLabel As Control = objToast.Controls(0)
        Assert.Equal("Saved", objLabel.Text)
        ' OnClick is protected, so reflection raises the label's click as a mouse click would.
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(objLabel, New Object() {EventArgs.Empty})
        Assert.False(objToast.Visible)
        ' Hidden, not closed: a second fadeIn shows it whole again.
        objToast.fadeIn()
        ' The second fadeIn brings back the same bounds, not a smaller or shifted window.
        Assert.Equal(rctBounds, objToast.Bounds)
        objToast.Dispose()
    End Sub
End Class
