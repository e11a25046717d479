' Keeps a keyed list of labels and turns a numeric value into the name of the label that covers
' it.
Imports System.Data.SqlClient

<Serializable()> _
Public Class cListaLabel
    Inherits cMyTableCollPlus(Of cCustomLabel, Integer)
    Implements IListaLabel

    Protected Overrides Sub CompilaParametri(ByVal p As cCustomLabel, ByVal Comm As SqlClient.SqlCommand)

    End Sub

    Protected Overrides Sub RiempiCampi(ByVal p As ClassiBase.cCustomLabel, ByVal myRow As System.Data.DataRow)

    End Sub

    ''' <summary>
    ''' Returns the Nome of the first label whose IsLabel accepts MyVal, or MyVal as text when none
    ''' does.
    ''' </summary>
    Public Function Etichetta(ByVal MyVal As Single) As String Implements IListaLabel.Etichetta
        Dim cItem As cCustomLabel
        Etichetta = MyVal.ToString
        For Each cItem In mTipi.Values
            If cItem.IsLabel(MyVal) Then
                Etichetta = cItem.Nome
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' True when any label other than the one with ID Key matches Etichetta, so a label being
    ''' edited is not compared with its own stored copy.
    ''' </summary>
    Private Function Sovrappone(ByVal Etichetta As cCustomLabel, ByVal Key As Integer) As Boolean Implements IListaLabel.Sovrappone
        Dim cItem As cCustomLabel
        Sovrappone = False
        For Each cItem In mTipi.Values
            If Key <> cItem.ID AndAlso cItem.IsLabel(Etichetta) Then
                Sovrappone = True
                Exit For
            End If
        Next
    End Function
End Class
