Imports System.IO

''' <summary>
''' Miscellanious useful methods for General purposes
''' </summary>
''' <remarks></remarks>
Public Class Misc

    ''' <summary>
    ''' Sets the value of an Objects specific Property
    ''' </summary>
    ''' <param name="objTarget">Object with the property</param>
    ''' <param name="strProperty">The target property</param>
    ''' <param name="objValue">New value</param>
    ''' <remarks></remarks>
    Public Shared Sub setPropertyValue(ByVal objTarget As Object, ByVal strProperty As String, ByVal objValue As Object)
        'Gets the type of the Property
        Dim objType As Type = objTarget.GetType()
        'Sets the Value
        objType.InvokeMember(strProperty, Reflection.BindingFlags.SetProperty, Nothing, objTarget, New Object() {objValue})
    End Sub

    ''' <summary>
    ''' Gets the value of an Objects specific Property
    ''' </summary>
    ''' <param name="objTarget">Object with the property</param>
    ''' <param name="strProperty">The target Property</param>
    ''' <returns>Value of the property</returns>
    ''' <remarks></remarks>
    Public Shared Function getPropertyValue(ByVal objTarget As Object, ByVal strProperty As String) As Object
        'Gets the type of the Property
        Dim objType As Type = objTarget.GetType
        Return objType.InvokeMember(strProperty, System.Reflection.BindingFlags.GetProperty, Nothing, objTarget, New Object() {})
    End Function


    ''' <summary>
    ''' Retrieves the Encoding-Code of a File
    ''' </summary>
    ''' <param name="strFilename">Filename of the file</param>
    ''' <returns>File encoding as System.Text.Encoding</returns>
    ''' <remarks></remarks>
    Public Shared Function getFileEncoding(ByVal strFilename As String) As System.Text.Encoding
        Dim objEncoding As System.Text.Encoding = Nothing
        Dim bytPreamble(4) As Byte

        Dim fs As New FileStream(strFilename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        If fs.CanSeek Then
            fs.Read(bytPreamble, 0, 4)
            If bytPreamble(0) = &HEF And bytPreamble(1) = &HBB And bytPreamble(2) = &HBF Then
                'UTF8
                objEncoding = System.Text.Encoding.UTF8
            ElseIf bytPreamble(0) = &HFF And bytPreamble(1) = &HFE And bytPreamble(2) = &H0 And bytPreamble(3) = &H0 Then
                'UTF32
                objEncoding = System.Text.Encoding.UTF32
            ElseIf bytPreamble(0) = &HFF And bytPreamble(1) = &HFE Then
                'Unicode
                objEncoding = System.Text.Encoding.Unicode
            ElseIf bytPreamble(0) = &HFE And bytPreamble(1) = &HFF Then
                'Unicode big endian
                objEncoding = System.Text.Encoding.BigEndianUnicode
            ElseIf bytPreamble(0) = &H0 And bytPreamble(1) = &H0 And bytPreamble(2) = &HFE And bytPreamble(3) = &HFF Then
                'UTF32 big endian
                objEncoding = New System.Text.UTF32Encoding(True, True)
            Else
                'ANSI
                objEncoding = System.Text.Encoding.Default
            End If
        End If
        fs.Close()

        Return objEncoding

    End Function

End Class
