''' <summary>
''' Event arguments carrying one arbitrary object as Cargo; Logger raises LogError with one, passing
''' the caught exception.
''' </summary>
Public Class ContainerEventArgs

    Inherits EventArgs

    Private objCargo As Object

    Public Property Cargo() As Object

        Get

            Return objCargo

        End Get

        Set(ByVal Value As Object)

            objCargo = Value

        End Set

    End Property

    Public Sub New(ByVal obj As Object)
        objCargo = obj
    End Sub

End Class
