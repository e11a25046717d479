Namespace Exceptions
    ''' <summary>
    ''' Empty class. Not the same type as the CALRAVEL.fException form.
    ''' </summary>
    Public Class fException

End Class
End Namespace
