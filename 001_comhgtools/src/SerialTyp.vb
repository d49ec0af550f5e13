''' <summary>
''' Names three serialization formats, SOAP, XML and binary, numbered 0 to 2.
''' </summary>
Public Enum SerialTyp
    SOAP = 0
    XML = 1
    BINARY = 2
End Enum
