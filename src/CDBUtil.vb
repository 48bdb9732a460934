Namespace POSControl
    ''' <summary>
    ''' Declares no members, so it adds only the type name to the POSControl namespace.
    ''' </summary>
    Public Class CDBUtil
    End Class
End Namespace
