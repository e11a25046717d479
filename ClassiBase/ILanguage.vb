''' <summary>
''' Lets a component update its visible texts from a cLanguage.
''' </summary>
Public Interface ILanguage
  Sub UpdateLanguage(ByVal Lang As cLanguage)

End Interface
