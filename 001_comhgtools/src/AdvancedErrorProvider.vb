' Extends the WinForms ErrorProvider to report whether any control on an assigned form currently
' shows an error. isActive first walks the form's control tree and calls Focus on every leaf
' control except radio buttons. It then walks the tree again and returns True at the first leaf
' whose GetError text is not empty. Containers with children are only descended into, never
' queried themselves. The Form property must be set before isActive is called.
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class AdvancedErrorProvider
    Inherits ErrorProvider

    Private objForm As Form

    Public Sub New()

    End Sub

    <DescriptionAttribute("Form to provides errors on")> _
    Public Property Form() As Form
        Get
            Return objForm
        End Get
        Set(ByVal Value As Form)
            objForm = Value
        End Set
    End Property

    Public Function isActive() As Boolean
        If Form Is Nothing Then
            Throw New Exception("Form must not be null")
        End If

        For Each cntBase As Control In Form.Controls
            doFocus(cntBase)

        Next

        ' Copies of the collections are checked: Mono's GetError adds an error icon control to
        ' the parent of each control it is asked about.
        For Each cntBase As Control In New ArrayList(Form.Controls)
            If checkContainer(cntBase) Then
                Return True
            End If
        Next

        Return False
    End Function

    Private Sub doFocus(ByVal cntBase As Control)
        If cntBase.Controls.Count > 0 Then
            For Each cntSub As Control In cntBase.Controls
                doFocus(cntSub)
            Next
        Else
            ' TypeName compares the exact runtime class name, so a control derived from
            ' RadioButton under another name is still focused.
            If TypeName(cntBase) <> "RadioButton" Then
                cntBase.Focus()
            End If

        End If
    End Sub

    Private Function checkContainer(ByVal cntBase As Control) As Boolean
        If cntBase.Controls.Count > 0 Then
            For Each cntSub As Control In New ArrayList(cntBase.Controls)
                If checkContainer(cntSub) Then
                    Return True
                End If
            Next
        Else
            If GetError(cntBase) <> "" Then
                Return True
            End If
        End If

        Return False
    End Function

End Class
