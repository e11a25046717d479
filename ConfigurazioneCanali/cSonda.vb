''' <summary>
''' Fields an input and an output share: identity, address on the device, groups and the
''' maintenance settings read through IManutenzione.
''' </summary>
<Serializable()> _
Public MustInherit Class cSonda
    Inherits ClassiBase.cMyCollObjGroup(Of String)
    Implements IManutenzione

    ''' <summary>
    ''' mID is also the key of the object in its collection.
    ''' </summary>
    Private mID As String = ""
    Private mDescrizione As String = ""
    ''' <summary>
    ''' New probes start enabled. The cConfUscite and cListaDispositivi loaders may then disable or
    ''' drop them depending on the device lock.
    ''' </summary>
    Private mAbilitato As Boolean = True
    ''' <summary>
    ''' The default is ANALOGICO, which the cUscita constructor replaces with DIGITALE.
    ''' </summary>
    Private mTipoIngresso As cIngresso.TIPO_INGRESSO = cIngresso.TIPO_INGRESSO.ANALOGICO
    Private mDispositivo As String = ""
    Private mFullAddress As String = ""
    Private mAbManut, mAbCalibr, mMailManut, mSmsManut, mInManut, mInCalibr As Boolean
    ''' <summary>
    ''' These defaults (24, 24, 365) apply only to objects not yet filled by LeggiSonda, which
    ''' overwrites every field.
    ''' </summary>
    Private mPrimaNotifica As Integer = 24
    Private mOgniNotifica As Integer = 24
    Private mMTBM As Integer = 365

    Public Property ID() As String Implements IManutenzione.ID
        Get
            Return mID
        End Get
        Set(ByVal value As String)
            mID = value
        End Set
    End Property
    Public Property Descrizione() As String Implements IManutenzione.Descrizione
        Get
            Return mDescrizione
        End Get
        Set(ByVal value As String)
            mDescrizione = value
        End Set
    End Property
    Public Property Abilitato() As Boolean Implements IManutenzione.Abilitato
        Get
            Return mAbilitato
        End Get
        Set(ByVal value As Boolean)
            mAbilitato = value
        End Set
    End Property
    Public Property TipoIngresso() As cIngresso.TIPO_INGRESSO
        Get
            Return mTipoIngresso
        End Get
        Set(ByVal value As cIngresso.TIPO_INGRESSO)
            mTipoIngresso = value
        End Set
    End Property
    ''' <summary>
    ''' Device model code (as DM_VR18); with the licence's device lock only UnicoDispositivo is
    ''' accepted.
    ''' </summary>
    Public Property Dispositivo() As String
        Get
            Return mDispositivo
        End Get
        Set(ByVal value As String)
            mDispositivo = value
        End Set
    End Property
    ''' <summary>
    ''' The variable's address in the driver's Vars collection.
    ''' </summary>
    Public Property FullAddress() As String
        Get
            Return mFullAddress
        End Get
        Set(ByVal value As String)
            mFullAddress = value
        End Set
    End Property
    Public Property AbilitaManutenzione() As Boolean Implements IManutenzione.AbilitaManutenzione
        Get
            Return mAbManut
        End Get
        Set(ByVal value As Boolean)
            mAbManut = value
        End Set
    End Property
    Public Property AbilitaCalibrazione() As Boolean Implements IManutenzione.AbilitaCalibrazione
        Get
            Return mAbCalibr
        End Get
        Set(ByVal value As Boolean)
            mAbCalibr = value
        End Set
    End Property
    Public Property PrimaNotificaManutenzione() As Integer Implements IManutenzione.PrimaNotificaManutenzione
        Get
            Return mPrimaNotifica
        End Get
        Set(ByVal value As Integer)
            mPrimaNotifica = value
        End Set
    End Property
    Public Property OgniNotificaManutenzione() As Integer Implements IManutenzione.OgniNotificaManutenzione
        Get
            Return mOgniNotifica
        End Get
        Set(ByVal value As Integer)
            mOgniNotifica = value
        End Set
    End Property
    Public Property InviaMailManutenzione() As Boolean Implements IManutenzione.InviaMailManutenzione
        Get
            Return mMailManut
        End Get
        Set(ByVal value As Boolean)
            mMailManut = value
        End Set
    End Property
    Public Property InviaSmsManutenzione() As Boolean Implements IManutenzione.InviaSmsManutenzione
        Get
            Return mSmsManut
        End Get
        Set(ByVal value As Boolean)
            mSmsManut = value
        End Set
    End Property
    Public Property InManutenzione() As Boolean Implements IManutenzione.InManutenzione
        Get
            Return mInManut
        End Get
        Set(ByVal value As Boolean)
            mInManut = value
        End Set
    End Property
    Public Property InCalibrazione() As Boolean Implements IManutenzione.InCalibrazione
        Get
            Return mInCalibr
        End Get
        Set(ByVal value As Boolean)
            mInCalibr = value
        End Set
    End Property
    Public Property MTBM() As Integer Implements IManutenzione.MTBM
        Get
            Return mMTBM
        End Get
        Set(ByVal value As Integer)
            mMTBM = value
        End Set
    End Property

    ''' <summary>
    ''' The key is the ID, overriding the base class key.
    ''' </summary>
    Public Overrides ReadOnly Property Key() As String
        Get
            Return mID
        End Get
    End Property

    ''' <summary>
    ''' This is Private, so the groups are reachable through IManutenzione.Gruppi. It returns the
    ''' mGruppi list itself, not a copy, so a change made through the interface changes the probe.
    ''' </summary>
    Private ReadOnly Property IM_Gruppi() As SortedList Implements IManutenzione.Gruppi
        Get
            Return mGruppi
        End Get
    End Property
    ''' <summary>
    ''' Fields shared by ConfCanali (prefix CC) and ConfUscite (prefix CU).
    ''' </summary>
    Friend Sub LeggiSonda(ByVal r As DataRow, ByVal pre As String)
        ' The column names are built as pre & name. For example, pre "CU_" reads "CU_ID" and
        ' "CU_MTBM". A NULL in any converted column makes CBool or CInt throw.
        mID = r(pre & "ID").ToString.Trim
        mDescrizione = r(pre & "Descrizione").ToString.Trim
        mAbilitato = CBool(r(pre & "Abilitato"))
        ' The integer goes into the enum without a range check.
        mTipoIngresso = CInt(r(pre & "TipoIngresso"))
        mDispositivo = r(pre & "Dispositivo").ToString.Trim
        mFullAddress = r(pre & "FullAddress").ToString.Trim
        mAbManut = CBool(r(pre & "AbilitaManutenzione"))
        mAbCalibr = CBool(r(pre & "AbilitaCalibrazione"))
        mPrimaNotifica = CInt(r(pre & "PrimaNotifica"))
        mOgniNotifica = CInt(r(pre & "OgniNotifica"))
        mMailManut = CBool(r(pre & "MailManutenzione"))
        mSmsManut = CBool(r(pre & "SmsManutenzione"))
        mInManut = CBool(r(pre & "InManutenzione"))
        mInCalibr = CBool(r(pre & "InCalibrazione"))
        mMTBM = CInt(r(pre & "MTBM"))
    End Sub

    ''' <summary>
    ''' The names carry no table prefix, so one set of parameters serves both tables. Callers add
    ''' their own parameters after it, as cConfUscite.CompilaParametri does.
    ''' </summary>
    Friend Sub ScriviSonda(ByVal c As SqlClient.SqlCommand)
        With c.Parameters
            .Add("@ID", SqlDbType.VarChar, 20).Value = mID
            .Add("@Descrizione", SqlDbType.VarChar, 100).Value = mDescrizione
            .Add("@Abilitato", SqlDbType.Bit).Value = mAbilitato
            ' CByte overflows when the enum holds a value outside 0–255.
            .Add("@TipoIngresso", SqlDbType.TinyInt).Value = CByte(mTipoIngresso)
            .Add("@Dispositivo", SqlDbType.VarChar, 50).Value = mDispositivo
            .Add("@FullAddress", SqlDbType.VarChar, 100).Value = mFullAddress
            .Add("@AbilitaManutenzione", SqlDbType.Bit).Value = mAbManut
            .Add("@AbilitaCalibrazione", SqlDbType.Bit).Value = mAbCalibr
            .Add("@PrimaNotifica", SqlDbType.Int).Value = mPrimaNotifica
            .Add("@OgniNotifica", SqlDbType.Int).Value = mOgniNotifica
            .Add("@MailManutenzione", SqlDbType.Bit).Value = mMailManut
            .Add("@SmsManutenzione", SqlDbType.Bit).Value = mSmsManut
            .Add("@InManutenzione", SqlDbType.Bit).Value = mInManut
            .Add("@InCalibrazione", SqlDbType.Bit).Value = mInCalibr
            .Add("@MTBM", SqlDbType.Int).Value = mMTBM
        End With
    End Sub

End Class
