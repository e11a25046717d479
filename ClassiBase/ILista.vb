' Declares contracts for collections of keyed, cloneable items that load and save their data and
' group membership through SqlClient connections and transactions, plus the label list that
' ucEtichette edits.
Imports System.Data.SqlClient

''' <summary>
''' An item of the collections, stored under its Key.
''' </summary>
Public Interface IMyCollObj(Of T)
  Inherits ICloneable

  ReadOnly Property Key() As T
End Interface

''' <summary>
''' An item that also records the groups it belongs to in a SortedList.
''' </summary>
Public Interface IMyCollObjGroup(Of T As IComparable)
  Inherits IMyCollObj(Of T)

  Function Appartiene(ByVal igruppi As SortedList) As Boolean
  Property Gruppi() As SortedList
End Interface

''' <summary>
''' Group-aware collection; TIPO_PARAMETRO tells whether Parametro is handled as an integer or a
''' string.
''' </summary>
Public Interface IMyTableCollGroup(Of T1 As IMyCollObj(Of T2), T2 As IComparable)
  Inherits IMyTableCollPlus(Of T1, T2)

  Enum TIPO_PARAMETRO
    TP_INTEGER = 0
    TP_STRING = 1
  End Enum

  Property CampoGruppo() As String
  Property StoredProcedureGruppi() As String
  Property Parametro() As String
  Property TipoParametro() As TIPO_PARAMETRO

End Interface

Public Interface IMyTableCollPlus(Of T1 As IMyCollObj(Of T2), T2 As IComparable)
  Inherits IMyTableColl(Of T1, T2)

  ReadOnly Property ExMessage() As String
  Function CaricaDati() As Boolean
  Function SalvaDati() As Boolean

  Sub CaricaGruppi(ByVal cnn As SqlConnection)
  Sub SalvaGruppi(ByVal p As T1, ByVal sqlTran As SqlTransaction, ByVal cnn As SqlConnection)
End Interface

Public Interface IListaLabel
  Inherits IMyTableCollPlus(Of cCustomLabel, Integer)

  Function Etichetta(ByVal MyVal As Single) As String
  ''' <summary>
  ''' ucEtichette passes 0 for a new label and the edited label's own key otherwise.
  ''' </summary>
  Function Sovrappone(ByVal Etichetta As cCustomLabel, ByVal Key As Integer) As Boolean
End Interface
