Imports CALRAVEL.Metabase

''' <summary>
''' Implementa metabase componente
''' </summary>
''' <remarks></remarks>
Public Class Metabase
    Inherits Meta

#Region "Fields"
    ''' <summary>
    ''' Uso strutturato delle metabasi.
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared _value As New Metabase
#End Region 'Fields

#Region "Properties"
    ''' <summary>
    ''' Restituisce l'istanza unica della metabase.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property Value() As Metabase
        Get
            ' The single instance is created when the class is first used. The private
            ' constructor keeps others from making more.
            Return _value
        End Get
    End Property

#End Region 'Properties
    ''' <summary>
    ''' Uso strutturato delle metabasi.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub New()

    End Sub
End Class
