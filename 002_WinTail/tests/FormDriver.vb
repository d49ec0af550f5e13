Imports System.Reflection

''' <summary>
''' Drives the WinTail window as a user would: toolbar clicks, keys and events raised on its
''' controls, and dialogs answered from a timer while their modal loop runs.
''' </summary>
Public Module FormDriver
    Private Const NONPUBLIC As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ' Shown, as Application.Run in Main shows it, so that WinTail_Load runs.
    Public Function showMain() As WinTail.WinTail
        Dim objForm As New WinTail.WinTail
        objForm.Show()
        Return objForm
    End Function

    Public Sub clickButton(ByVal objForm As WinTail.WinTail, ByVal intIndex As Integer)
        raise(objForm.ToolBar1, "OnButtonClick", New ToolBarButtonClickEventArgs(objForm.ToolBar1.Buttons(intIndex)))
    End Sub

    Public Sub raise(ByVal objControl As Object, ByVal strMethod As String, ByVal objArgs As EventArgs)
        objControl.GetType().GetMethod(strMethod, NONPUBLIC, Nothing, New Type() {objArgs.GetType()}, Nothing).Invoke(objControl, New Object() {objArgs})
    End Sub

    Public Function field(ByVal objOwner As Object, ByVal strName As String) As Object
        Dim objType As Type = objOwner.GetType()
        While objType.GetField(strName, NONPUBLIC) Is Nothing
            objType = objType.BaseType
        End While
        Return objType.GetField(strName, NONPUBLIC).GetValue(objOwner)
    End Function

    ' Calls objAnswer with the first visible open form whose type name is strType.
    Public Sub whenShown(ByVal strType As String, ByVal objAnswer As Action(Of Form))
        Dim objTimer As New Timer()
        objTimer.Interval = 50
        AddHandler objTimer.Tick, Sub()
                                      For Each objOpen As Form In Application.OpenForms
                                          If objOpen.GetType().Name = strType AndAlso objOpen.Visible Then
                                              objTimer.Stop()
                                              objAnswer(objOpen)
                                              Exit For
                                          End If
                                      Next
                                  End Sub
        objTimer.Start()
    End Sub

    ' Closes the next message box and gives its text.
    Public Function nextMessage() As Func(Of String)
        Dim strText As String = Nothing
        whenShown("MessageBoxForm", Sub(objBox)
                                        strText = CStr(field(objBox, "msgbox_text"))
                                        objBox.Close()
                                    End Sub)
        Return Function() strText
    End Function

    Public Sub pumpUntil(ByVal objDone As Func(Of Boolean))
        Dim datEnd As Date = Now.AddSeconds(10)
        While Not objDone() AndAlso Now < datEnd
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub
End Module
