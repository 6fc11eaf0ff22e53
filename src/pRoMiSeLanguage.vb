Namespace pRoMiSeLanguage
    ''' <summary>
    ''' An empty class with no fields or members.
    ''' </summary>
    Public Class Language_Data
    End Class
End Namespace
