''' <summary>
''' A dialog that edits a T object and can be translated; the group variant adds groups and a user.
''' </summary>
Public Interface IMyDlgForm(Of T)
  Inherits ILanguage

  Property CustomObj() As T

  Function MyShowDialog(ByVal iNuovo As Boolean) As DialogResult
End Interface

Public Interface IMyDlgFormGroup(Of T1, T2, T3)
  Inherits IMyDlgForm(Of T1)

  Property ListaGruppi() As T2
  Property Utente() As T3
End Interface
