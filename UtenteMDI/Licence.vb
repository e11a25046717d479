' Holds one process-wide licence state in Shared fields and reads and writes it through instance
' properties, so every Licence object sees the same values; Value returns one shared instance for
' callers. IsValid and the Configure overloads read that state at call time, so Current, Driver
' and MaxIngr must be set before Configure runs. With no driver set, the licence name chooses a
' preset: LT caps inputs at 6, while VR18 and LORROTEC1400 lock devices to one fixed device name
' and lock addresses. With a driver set, the driver name and MaxIngr are applied instead of the
' preset.
Imports ConfigurazioneCanali

Public Class Licence
  ''' <summary>
  ''' Default licence name; the Current setter restores it when given an empty value.
  ''' </summary>
  Private Shared _sLicence As String = "TRIAL 30 DAYS"
  Private Shared _sDriver As String = ""
  Private Shared _sMaxIngr As Integer = 0
  ''' <summary>
  ''' Shared list; the Options setter replaces the reference, so code holding the old list keeps the
  ''' old object.
  ''' </summary>
  Private Shared _Options As New System.Collections.Generic.List(Of String)
  ''' <summary>
  ''' Single shared instance returned by Value; because every field is Shared, any New Licence reads
  ''' the same state.
  ''' </summary>
  Private Shared _value As New Licence

  Public Property Current As String
    Get
      Return _sLicence
    End Get
    Set(value As String)
      ' Values the helper reports as empty fall back to the trial name; others are upper-cased so
      ' the upper-case comparisons below match, e.g. "pro" becomes "PRO".
      If Peldedor.Adranon.ValueTypes.StringsEx.IsEmptyOrNull(value) Then
        _sLicence = "TRIAL 30 DAYS"
      Else
        _sLicence = value.ToUpper
      End If
    End Set
  End Property

  Public Property Driver As String
    Get
      Return _sDriver
    End Get
    Set(value As String)
      _sDriver = value
    End Set
  End Property

  Public Property MaxIngr As Integer
    Get
      Return _sMaxIngr
    End Get
    Set(value As Integer)
      _sMaxIngr = value
    End Set
  End Property

  Public Property Options As List(Of String)
    Get
      Return _Options
    End Get
    Set(value As List(Of String))
      _Options = value
    End Set
  End Property

  Public ReadOnly Property IsValid As Boolean
    Get
      ' With no driver, only the five listed names are valid and anything else, e.g. "BASIC",
      ' gives False; with a driver set, any licence name passes.
      If _sDriver = "" Then
        Select Case _sLicence
          Case "PRO", "LT", "VR18", "LORROTEC1400", "TRIAL 30 DAYS"
            Return True
          Case Else
            Return False
        End Select
      Else
        'Da gestire eventualmente con una verifica diversa
        Return True
      End If
    End Get
  End Property

  Public Sub Configure(li As cListaIngressi)
    If _sDriver = "" Then
      Select Case _sLicence
        ' For an input list only the cap changes: LT gets 6, while VR18, LORROTEC1400, PRO and
        ' trial leave MaxIngressi untouched.
        Case "LT"
          li.MaxIngressi = 6
        Case "VR18"
        Case "LORROTEC1400"
      End Select
    Else
      ' Driver mode copies MaxIngr as it is, so it is 0 unless it was assigned.
      li.MaxIngressi = _sMaxIngr
    End If
  End Sub

  Public Sub Configure(cc As cConfCanali)
    If _sDriver = "" Then
      Select Case _sLicence
        Case "LT"
          cc.MaxIngressi = 6
        Case "VR18"
          ' VR18 preset: only device DM_VR18, 18 inputs, and both device and address choices
          ' locked.
          cc.BloccoDispositivi = True
          cc.UnicoDispositivo = "DM_VR18"
          cc.MaxIngressi = 18
          cc.BloccoIndirizzi = True
        Case "LORROTEC1400"
          cc.BloccoDispositivi = True
          cc.UnicoDispositivo = "DM_1400"
          cc.MaxIngressi = 10
          cc.BloccoIndirizzi = True
      End Select
    Else
      ' Driver mode locks devices and addresses and makes the driver name the only device.
      cc.MaxIngressi = _sMaxIngr
      cc.BloccoDispositivi = True
      cc.BloccoIndirizzi = True
      cc.UnicoDispositivo = _sDriver
    End If
  End Sub

  ''' <summary>
  ''' Applies the same rules as the cConfCanali overload to the form, so both must be changed
  ''' together.
  ''' </summary>
  Public Sub Configure(fcc As fConfCanali)
    If _sDriver = "" Then
      Select Case _sLicence
        Case "LT"
          fcc.MaxIngressi = 6
        Case "VR18"
          fcc.BloccoDispositivi = True
          fcc.UnicoDispositivo = "DM_VR18"
          fcc.MaxIngressi = 18
          fcc.BloccoIndirizzi = True
        Case "LORROTEC1400"
          fcc.BloccoDispositivi = True
          fcc.UnicoDispositivo = "DM_1400"
          fcc.MaxIngressi = 10
          fcc.BloccoIndirizzi = True
      End Select
    Else
      fcc.MaxIngressi = _sMaxIngr
      fcc.BloccoDispositivi = True
      fcc.BloccoIndirizzi = True
      fcc.UnicoDispositivo = _sDriver
    End If
  End Sub

  ''' <summary>
  ''' Output configurations get no input cap; LT changes nothing here.
  ''' </summary>
  Public Sub Configure(cu As cConfUscite)
    If _sDriver = "" Then
      Select Case _sLicence
        Case "LT"
        Case "VR18"
          cu.BloccoDispositivi = True
          cu.UnicoDispositivo = "DM_VR18"
          cu.BloccoIndirizzi = True
        Case "LORROTEC1400"
          cu.BloccoDispositivi = True
          cu.UnicoDispositivo = "DM_1400"
          cu.BloccoIndirizzi = True
      End Select
    Else
      cu.BloccoDispositivi = True
      cu.BloccoIndirizzi = True
      cu.UnicoDispositivo = _sDriver
    End If
  End Sub

  Public Sub Configure(fcu As fConfUscite)
    If _sDriver = "" Then
      Select Case _sLicence
        Case "LT"
        Case "VR18"
          fcu.BloccoDispositivi = True
          fcu.UnicoDispositivo = "DM_VR18"
          fcu.BloccoIndirizzi = True
        Case "LORROTEC1400"
          fcu.BloccoDispositivi = True
          fcu.UnicoDispositivo = "DM_1400"
          fcu.BloccoIndirizzi = True
      End Select
    Else
      fcu.BloccoDispositivi = True
      fcu.BloccoIndirizzi = True
      fcu.UnicoDispositivo = _sDriver
    End If
  End Sub

  ''' <summary>
  ''' A device list gets only the device lock and device name, not the address lock.
  ''' </summary>
  Public Sub Configure(ld As cListaDispositivi)
    If _sDriver = "" Then
      Select Case _sLicence
        Case "LT"
        Case "VR18"
          ld.BloccoDispositivi = True
          ld.UnicoDispositivo = "DM_VR18"
        Case "LORROTEC1400"
          ld.BloccoDispositivi = True
          ld.UnicoDispositivo = "DM_1400"
      End Select
    Else
      ld.BloccoDispositivi = True
      ld.UnicoDispositivo = _sDriver
    End If
  End Sub

  ''' <summary>
  ''' Shared accessor for the one instance, used as Licence.Value.Configure(...).
  ''' </summary>
  Public Shared ReadOnly Property Value As Licence
    Get
      Return _value
    End Get
  End Property
End Class
