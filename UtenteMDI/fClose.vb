''' <summary>
''' Declares the fClose class, which defines no members of its own.
''' </summary>
Public Class fClose

End Class
