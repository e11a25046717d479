''' <summary>
''' Friend form class, sharing its name with the public CALRAVEL.Exceptions.fException.
''' </summary>
Friend Class fException

End Class
