''' <summary>
''' Calls Genera on each cDemoCan stored as a value in Tipi. Keys are ignored and each Boolean
''' result is discarded.
''' </summary>
Public Class cDemo
    Private mTipi As New Hashtable

    Public Property Tipi() As Hashtable
        Get
            Return mTipi
        End Get
        Set(ByVal value As Hashtable)
            mTipi = value
        End Set
    End Property

    Public Sub Genera()
        For Each oCan As cDemoCan In mTipi.Values
            oCan.Genera()
        Next
    End Sub
End Class
