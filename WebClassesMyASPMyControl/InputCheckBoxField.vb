''' <summary>
''' Grid column holding one check box per data row (ID "CheckBoxButton", the only control of
''' its cell); raises CheckChanged when a box changes on postback.
''' </summary>
Public Class InputCheckBoxField
    Inherits DataControlField

    Public Event CheckChanged As EventHandler

    Private mReadOnly As Boolean

    Public Property [ReadOnly]() As Boolean
        Get
            Return mReadOnly
        End Get
        Set(ByVal value As Boolean)
            mReadOnly = value
        End Set
    End Property

    Protected Overrides Function CreateField() As DataControlField
        Return New InputCheckBoxField()
    End Function

    Public Overrides Sub InitializeCell(ByVal cell As DataControlFieldCell, ByVal cellType As DataControlCellType, ByVal rowState As DataControlRowState, ByVal rowIndex As Integer)
        MyBase.InitializeCell(cell, cellType, rowState, rowIndex)
        If cellType = DataControlCellType.DataCell Then
            Dim chk As New CheckBox()
            chk.ID = "CheckBoxButton"
            AddHandler chk.CheckedChanged, AddressOf Box_CheckedChanged
            cell.Controls.Add(chk)
        End If
    End Sub

    Private Sub Box_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent CheckChanged(sender, e)
    End Sub
End Class
