Imports System.IO

Public Class WinTailTests
    Implements IDisposable
    ''' <summary>
    ''' A unique file in the temporary folder per test; Dispose deletes it.
    ''' </summary>
    Private ReadOnly strFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".log")
    ''' <summary>
    ''' 5000 ASCII letters, each repeated seven times in order a to z, so each letter run lies at a
    ''' known offset in a 182-character cycle and byte positions equal character positions.
    ''' </summary>
    Private ReadOnly strText As String = String.Concat(Enumerable.Range(0, 5000).Select(Function(i) ChrW(97 + (i \ 7) Mod 26)))
    Private ReadOnly objForm As WinTail.WinTail

    Public Sub New()
        File.WriteAllText(strFile, strText)
        ' Each test gets a new main window, shown so that its Load handler has run.
        objForm = showMain()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        objForm.Close()
        File.Delete(strFile)
    End Sub

    ' Start with kBytes 1, so a page is 1024 bytes.
    Private Sub startTailing(Optional ByVal strName As String = Nothing)
        objForm.txtFilename.Text = If(strName, strFile)
        objForm.txtBytes.Text = "1"
        ' Button 1 starts tailing; buttons 2 to 9, enabled after that, stop, clear, find and move
        ' through the file.
        clickButton(objForm, 1)
    End Sub

    Private Shared Function enabledButtons(ByVal objWindow As WinTail.WinTail) As String
        Return String.Join(" ", objWindow.ToolBar1.Buttons.Cast(Of ToolBarButton).Select(Function(b) b.Enabled))
    End Function

    Private Sub assertShows(ByVal intFrom As Integer, ByVal intTo As Integer)
        ' Positions are shown with group separators, the "###,##0" format of the current culture.
        Assert.Equal(intFrom.ToString("###,##0") & "-" & intTo.ToString("###,##0"), objForm.txtPositionVon.Text & "-" & objForm.txtPositionBis.Text)
        Assert.Equal(strText.Substring(intFrom, intTo - intFrom), objForm.txtContent.Text)
    End Sub

    <Fact> Public Sub StartUpShowsSplashTitleToolbarAndIcon()
        ' The fixture's window already went through start-up, so it is closed and a second one is
        ' shown while the splash is watched.
        objForm.Close()
        Dim strSplash As String = Nothing
        ' Armed before showMain, because the splash appears and goes again while the window loads.
        whenShown("frmSplash", Sub(objSplash) strSplash = CType(objSplash, WinTail.frmSplash).lblName.Text)
        Dim objMain As WinTail.WinTail = showMain()
        Dim objVersion As Version = GetType(WinTail.WinTail).Assembly.GetName().Version
        Assert.Equal("WinTail - " & objVersion.Major & "." & objVersion.Minor & "." & objVersion.Build, strSplash)
        Assert.Equal(strSplash, objMain.Text)
        Assert.Equal(10, objMain.ImageList1.Images.Count)
        Assert.NotNull(objMain.Icon)
        ' Before tailing only Open, Start, Clear and Find are enabled.
        Assert.Equal("True True False True True False False False False False", enabledButtons(objMain))
        ' The first program argument fills the Filename box.
        Assert.Equal(Environment.GetCommandLineArgs()(1), objMain.txtFilename.Text)
        objMain.Close()
    End Sub

    <Fact> Public Sub OpenAndDropFillTheFilename()
        whenShown("DialogForm", Sub(objDialog)
                                    ' The open dialog is answered through its private name box and
                                    ' open button, since it runs modally inside clickButton.
                                    CType(field(objForm.OpenFileDialog1, "fileNameComboBox"), ComboBox).Text = strFile
                                    CType(field(objForm.OpenFileDialog1, "openSaveButton"), Button).PerformClick()
                                End Sub)
        clickButton(objForm, 0)
        Assert.Equal(strFile, objForm.txtFilename.Text)

        ' Two files are dropped; only the first goes into the box.
        Dim objData As New DataObject(DataFormats.FileDrop, New String() {"/tmp/dropped.log", "/tmp/second.log"})
        Dim objArgs As New DragEventArgs(objData, 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
        raise(objForm.txtFilename, "OnDragEnter", objArgs)
        Assert.Equal(DragDropEffects.All, objArgs.Effect)
        raise(objForm.txtFilename, "OnDragDrop", objArgs)
        Assert.Equal("/tmp/dropped.log", objForm.txtFilename.Text)
    End Sub

    <Fact> Public Sub StartShowsTheLastKBytesAndEnterWithoutFileComplains()
        objForm.txtFilename.Text = ""
        ' The timer is armed before the key press, because the message box blocks inside the
        ' KeyPress handler until it is closed.
        Dim objMessage As Func(Of String) = nextMessage()
        raise(objForm.txtFilename, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Assert.Equal("Please select a file for tailing", objMessage())
        objForm.txtFilename.Text = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "x.log")
        objMessage = nextMessage()
        raise(objForm.txtFilename, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Assert.Equal("Could not open file.", objMessage())

        objForm.txtFilename.Text = strFile
        objForm.txtBytes.Text = "1 kB"
        raise(objForm.txtFilename, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        ' "1 kB" shows the last 1024 bytes: positions 3,976 to 5,000.
        assertShows(5000 - 1024, 5000)
        Assert.StartsWith("Encoding: ", objForm.StatusBar1.Panels(1).Text)
        Assert.Equal("Watching " & strFile, objForm.StatusBar1.Panels(0).Text)
        ' While tailing, Open and Start are disabled and every other button is enabled.
        Assert.Equal("False False True True True True True True True True", enabledButtons(objForm))
    End Sub

    <Fact> Public Sub LiveTailAppendsAndKeepsTheLastKBytes()
        ' A name relative to the current directory, as on the command line.
        Environment.CurrentDirectory = Path.GetTempPath()
        startTailing(Path.GetFileName(strFile))
        Dim strUpdate As String = objForm.StatusBar1.Panels(2).Text
        ' Appending more than a second later lets the last-update panel show a different time.
        Threading.Thread.Sleep(1100)
        Dim strLine As String = vbLf & New String("z"c, 700) & " appended"
        File.AppendAllText(strFile, strLine)
        pumpUntil(Function() objForm.txtContent.Text.EndsWith(" appended"))
        Dim strAll As String = strText & strLine
        ' The file now has 5000 + 1 + 700 + 9 = 5710 characters, so the view shows 4,686 to 5,710.
        Assert.Equal(strAll.Substring(strAll.Length - 1024), objForm.txtContent.Text)
        Assert.Equal((strAll.Length - 1024).ToString("###,##0") & "-" & strAll.Length.ToString("###,##0"), objForm.txtPositionVon.Text & "-" & objForm.txtPositionBis.Text)
        Assert.NotEqual(strUpdate, objForm.StatusBar1.Panels(2).Text)
    End Sub

    <Fact> Public Sub StopEndsWatchingAndClearEmptiesTheView()
        startTailing()
        clickButton(objForm, 3)
        Assert.Equal("", objForm.txtContent.Text)
        clickButton(objForm, 2)
        Assert.False(objForm.watcher.EnableRaisingEvents)
        Assert.True(objForm.txtFilename.Enabled AndAlso objForm.txtBytes.Enabled)
        ' After Stop the buttons return to the start-up pattern, and the two input boxes are
        ' usable again.
        Assert.Equal("True True False True True False False False False False", enabledButtons(objForm))
        Assert.Equal("Stopped tailing " & strFile, objForm.StatusBar1.Panels(0).Text)
    End Sub

    <Fact> Public Sub FindSelectsEachMatchFromTheCaretOn()
        startTailing()
        ' The view starts at 3976, which is offset 154 of a cycle; the next "k" run starts at
        ' 4074, index 98, and the one after it at 4256, index 280.
        Dim intFirst As Integer = objForm.txtContent.Text.IndexOf("kkkkkkk")
        Dim strSelections As String = ""
        Dim objMessage As Func(Of String) = Nothing
        whenShown("frmFind", Sub(objDialog)
                                 Dim objFind As WinTail.frmFind = CType(objDialog, WinTail.frmFind)
                                 ' Upper case while the text is lower case: the search ignores
                                 ' case.
                                 objFind.txtFind.Text = "KKKKKKK"
                                 objFind.cmdFindNext.PerformClick()
                                 strSelections = objForm.txtContent.SelectionStart & "+" & objForm.txtContent.SelectionLength
                                 objFind.cmdFindNext.PerformClick()
                                 strSelections &= " " & objForm.txtContent.SelectionStart
                                 ' Armed before the third click, since its modal message box
                                 ' blocks PerformClick until it is closed.
                                 objMessage = nextMessage()
                                 objFind.txtFind.Text = "not there"
                                 objFind.cmdFindNext.PerformClick()
                                 objFind.cmdClose.PerformClick()
                             End Sub)
        clickButton(objForm, 4)
        Assert.Equal(intFirst & "+7 " & objForm.txtContent.Text.IndexOf("kkkkkkk", intFirst + 1), strSelections)
        Assert.Equal("No more ""not there"" found.", objMessage())
        ' formFind is one form kept for the whole program, so the last search text stays in it
        ' after closing.
        Assert.Equal("not there", WinTail.formFind.txtFind.Text)
    End Sub

    <Fact> Public Sub NavigationMovesByPagesWithinTheFile()
        startTailing()
        ' First page, then Next, Previous twice (the second stays at 0), Last, and Next at the
        ' end, which stays there.
        clickButton(objForm, 5)
        assertShows(0, 1024)
        clickButton(objForm, 8)
        assertShows(1024, 2048)
        clickButton(objForm, 6)
        assertShows(0, 1024)
        clickButton(objForm, 6)
        assertShows(0, 1024)
        clickButton(objForm, 9)
        assertShows(5000 - 1024, 5000)
        clickButton(objForm, 8)
        assertShows(5000 - 1024, 5000)

        Dim strOffered As String = Nothing
        whenShown("frmGoto", Sub(objDialog)
                                 Dim objGoto As WinTail.frmGoto = CType(objDialog, WinTail.frmGoto)
                                 strOffered = objGoto.txtPosition.Text
                                 ' Typed with group separators as a user would; frmGoto removes
                                 ' them before parsing.
                                 objGoto.txtPosition.Text = (2000).ToString("###,##0")
                                 objGoto.cmdOK.PerformClick()
                             End Sub)
        clickButton(objForm, 7)
        ' The dialog offers the end of the current view, 5,000, after the last page.
        Assert.Equal((5000).ToString("###,##0"), strOffered)
        ' A jump to 2000 shows one page from there, 2,000 to 3,024.
        assertShows(2000, 3024)
        ' Cancel leaves intPosition unused and the view where it was.
        whenShown("frmGoto", Sub(objDialog) CType(objDialog, WinTail.frmGoto).cmdCancel.PerformClick())
        clickButton(objForm, 7)
        assertShows(2000, 3024)
    End Sub

    <Fact> Public Sub InvalidFilenameOrKBytesMarksTheFieldAndDisablesStart()
        objForm.txtFilename.Text = ""
        ' OnValidating is raised directly, as when focus leaves the box.
        raise(objForm.txtFilename, "OnValidating", New ComponentModel.CancelEventArgs())
        Assert.Equal("Please select a file for tailing...", objForm.ErrorProvider1.GetError(objForm.txtFilename))
        Assert.Equal("Please select a file for tailing...", objForm.StatusBar1.Panels(0).Text)
        Assert.False(objForm.cmdStart.Enabled)

        objForm.txtFilename.Text = strFile
        ' Zero, 101 and a non-number are all rejected with the same message; 1 and 100, the
        ' bounds, are accepted below.
        For Each strBytes As String In New String() {"0", "101", "x"}
            objForm.txtBytes.Text = strBytes
            raise(objForm.txtBytes, "OnValidating", New ComponentModel.CancelEventArgs())
            Assert.Equal("Please enter a byte amount between 1 and 100 to display...", objForm.ErrorProvider1.GetError(objForm.txtBytes))
            Assert.False(objForm.cmdStart.Enabled)
        Next
        For Each strBytes As String In New String() {"1", "100"}
            objForm.txtBytes.Text = strBytes
            raise(objForm.txtBytes, "OnValidating", New ComponentModel.CancelEventArgs())
            Assert.Equal("", objForm.ErrorProvider1.GetError(objForm.txtBytes))
            Assert.True(objForm.cmdStart.Enabled)
        Next
    End Sub

    <Fact> Public Sub StayOnTopAndFilenameTooltip()
        objForm.chkTopMost.Checked = True
        Assert.True(objForm.TopMost)
        objForm.chkTopMost.Checked = False
        Assert.False(objForm.TopMost)
        objForm.txtFilename.Text = strFile
        ' The label's tooltip follows the text in the file name box.
        Assert.Equal(strFile, objForm.ToolTip1.GetToolTip(objForm.lblFilename))
    End Sub
End Class
