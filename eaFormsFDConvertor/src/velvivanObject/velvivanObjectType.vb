Namespace velvivanObject
    ''' <summary>
    ''' The kind of repository item that a form shows.
    ''' </summary>
    Public Enum velvivanObjectType
        Element
    End Enum
End Namespace
