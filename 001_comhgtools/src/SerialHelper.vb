Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' Methods for (de)serializing objects into/from files
''' </summary>
''' <remarks></remarks>
Public Class SerialHelper

    ''' <summary>
    ''' Serialize an object and save it to a file
    ''' </summary>
    ''' <param name="Typ">Serialization Type</param>
    ''' <param name="obj">The object that has to be serialized</param>
    ''' <param name="datei">The filename of the target file</param>
    ''' <remarks>In order to use binary serialization your object needs to be marked with the <Serializable()> attribute</remarks>
    Shared Sub save(ByVal Typ As SerialTyp, ByVal obj As Object, ByVal datei As String)

        Dim fs As New FileStream(datei, FileMode.Create, FileAccess.Write, FileShare.None)
        Dim bf As Object

        Try
            'je nach serialisierungstyp einen anderen serialisierer erstellen
            Select Case Typ
                Case SerialTyp.BINARY
                    bf = New BinaryFormatter
                Case SerialTyp.SOAP
                    bf = New SoapFormatter
                Case SerialTyp.XML
                    bf = New XmlSerializer(obj.GetType)
                Case Else
                    Throw New Exception("Serializer not supported")
            End Select

            ' Die eigentliche Serialisierung
            ' Ahh!!! *QUICK-AND-DIRTY* :^) 
            ' Dieses Verfahren ist sehr ineffizient, so klappt 
            ' es nur, wenn sich die Methode "Serialize" immer noch 
            ' am selben Platze befindet... 
            Dim mi As System.Reflection.MethodInfo = bf.GetType.GetMethod("Serialize", New Type() {GetType(System.IO.Stream), GetType(Object)})
            mi.Invoke(bf, New Object() {fs, obj})

        Finally
            fs.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Load an object from an existing serialization file
    ''' </summary>
    ''' <param name="typ">Serialization-Type</param>
    ''' <param name="Datei">Filename of the serialization file</param>
    ''' <param name="Objekttyp">When using the XML Serializer this parameter needs to be set to the exact type of the object for deserialization.</param>
    ''' <returns>The deserialized object</returns>
    ''' <remarks></remarks>
    Overloads Shared Function load(ByVal typ As SerialTyp, ByVal Datei As String, Optional ByVal Objekttyp As Type = Nothing) As Object
        Dim bf As Object
        Dim deserializedObj As Object

        'Eine Datei-Connection zum Lesen öffnen
        Dim fs As New FileStream(Datei, FileMode.Open)

        Try
            'Einen passenden Deserializer wählen
            Select Case typ
                Case SerialTyp.BINARY
                    bf = New BinaryFormatter
                Case SerialTyp.SOAP
                    bf = New SoapFormatter
                Case SerialTyp.XML
                    If Objekttyp Is Nothing Then
                        MsgBox("Fehler: Für den XML-Deserialisierer muss der zu deserialisierende Objekttyp bekannt sein!")
                    End If
                    bf = New XmlSerializer(Objekttyp)
                Case Else
                    Throw New Exception("Deserializer not supported")
            End Select

            ' Die eigentliche Deserialisierung
            ' Ahh!!! *QUICK-AND-DIRTY* :^) 
            ' Dieses Verfahren ist sehr ineffizient, so klappt 
            ' es nur, wenn sich die Methode "Deserialize" immer noch 
            ' am selben Platze befindet... 
            Dim mi As System.Reflection.MethodInfo = bf.GetType.GetMethod("Deserialize", New Type() {GetType(System.IO.Stream)})
            deserializedObj = mi.Invoke(bf, New Object() {fs})

            ' Alles klar! 
        Finally
            fs.Close()
        End Try
        Return deserializedObj

    End Function

End Class
