''' <summary>
''' Simple class for containing a Mail
''' </summary>
''' <remarks></remarks>
Public Class Mail

    Private strSubject As String
    Private strBody As String
    Private strFrom As String
    Private colTo As com.hg.tools.StringCollection
    Private colCC As com.hg.tools.StringCollection
    Private colBCC As com.hg.tools.StringCollection
    Private colAttachments As com.hg.tools.StringCollection

    ''' <summary>
    ''' Subject of the Mail
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Subject() As String
        Get
            Return strSubject
        End Get
        Set(ByVal Value As String)
            strSubject = Value
        End Set
    End Property

    ''' <summary>
    ''' Body of the Mail
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Body() As String
        Get
            Return strBody
        End Get
        Set(ByVal Value As String)
            strBody = Value
        End Set
    End Property

    ''' <summary>
    ''' Sender of the Mail
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property From() As String
        Get
            Return strFrom
        End Get
        Set(ByVal Value As String)
            strFrom = Value
        End Set
    End Property

    ''' <summary>
    ''' Addresses the Mail is sent to (one or more)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SendTo() As com.hg.tools.StringCollection
        Get
            Return colTo
        End Get
        Set(ByVal Value As com.hg.tools.StringCollection)
            colTo = Value
        End Set
    End Property

    ''' <summary>
    ''' Write-only Support for to-Property for one single recipient
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public WriteOnly Property SendToString() As String
        Set(ByVal Value As String)
            Dim coll As New com.hg.tools.StringCollection()
            coll.Add(Value)
            SendTo = coll
        End Set
    End Property

    ''' <summary>
    ''' Addresses the Mail is CCed to (zero, one or more)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CC() As com.hg.tools.StringCollection
        Get
            Return colCC
        End Get
        Set(ByVal Value As com.hg.tools.StringCollection)
            colCC = Value
        End Set
    End Property

    ''' <summary>
    ''' Addresses the Mail is BCCed to (zero, one or more)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property BCC() As com.hg.tools.StringCollection
        Get
            Return colBCC
        End Get
        Set(ByVal Value As com.hg.tools.StringCollection)
            colBCC = Value
        End Set
    End Property

    ''' <summary>
    ''' Files the Mail contains (none, one or more)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Attachments() As com.hg.tools.StringCollection
        Get
            Return colAttachments
        End Get
        Set(ByVal Value As com.hg.tools.StringCollection)
            colAttachments = Value
        End Set
    End Property

End Class
