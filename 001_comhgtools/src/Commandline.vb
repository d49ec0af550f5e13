''' <summary>
''' Collects name=value arguments once, when the instance is created.
''' </summary>
Public Class Commandline

    Private parameter As New Collection

    Public Sub New()

        Dim arg As String

        Dim i As Integer = 0

        Dim pos As Integer

        Dim key As String, wert As String

        For Each arg In System.Environment.GetCommandLineArgs()

            pos = InStr(arg, "=")

            ' i > 0 skips the program path. The split is at the first "=", so "a=b=c" gives
            ' key "a" and value "b=c". A repeated key, in any letter case, takes the last value.
            If pos > 0 And i > 0 Then

                key = Left(arg, pos - 1)

                wert = Right(arg, Len(arg) - pos)

                If parameter.Contains(key) Then parameter.Remove(key)
                parameter.Add(wert, key)

            End If

            i = i + 1

        Next

    End Sub

    ''' <summary>
    ''' Returns "" for an unknown key. Collection keys are case-insensitive.
    ''' </summary>
    Public Function getValue(ByVal strKey As String) As String
        Try
            Return parameter(strKey).ToString()
        Catch exc As Exception
            Return ""
        End Try
    End Function

End Class
