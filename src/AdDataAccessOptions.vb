Namespace Pelravia
    ''' <summary>
    ''' Options for a data access call. The page creates one for a search and sets none.
    ''' </summary>
    Public Class AdDataAccessOptions
    End Class
End Namespace
