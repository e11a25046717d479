' Declares the main window class: designer-created menu, toolbar and status-bar controls, plus
' private state for background threads, locks, user and group settings, and many text strings.
' Being Partial, it merges with any other MainForm declarations into one type, so all these fields
' are shared by every member of that type. Inheriting Form makes it a Windows Forms window. The
' Imports let types such as cUtente, cComandi and cLanguage be written by short name.
Imports ClassiBase
Imports StruttureDati
Imports ConfigurazioneCanali
Imports ClassiGen
Imports ModuloAllarmi
Imports WebConf
Imports ModuloMail
Imports InvioSms
Imports InvioStato
Imports SalvataggioDati
Imports HelpLib
Imports AttivazioneProdotti
Imports Modulo_Sinottici
Imports ModuloStatistiche
Imports ManutenzioneSonde
Imports GestioneUtenti
Imports ModuloGestioneComandi
Imports RiepilogoIngressi
Imports StoricoDati
Imports ConfigurazioneDB
Imports System.Threading
Imports CALRAVEL


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form
    Implements ILanguage

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents lets methods of this class subscribe to each control's events through
    ''' Handles clauses, and makes the fields reachable from anywhere in the same assembly.
    ''' Reassigning such a field moves those Handles subscriptions to the new object automatically.
    ''' </summary>
    Friend WithEvents IndexToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SearchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ArrangeIconsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WindowsMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CascadeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TileVerticalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TileHorizontalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents lUtenti As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents SaveToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents ViewMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolBarToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusBarToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' These menu items and the bConf and bStorico buttons below are plain WithEvents fields. They
    ''' stay Nothing until an instance is assigned, so touching them earlier throws
    ''' NullReferenceException.
    ''' </summary>
    Friend WithEvents AnalogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AllarmiAttiviToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConfiguraToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IngressiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PagineTrendToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MailToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SmsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UtentiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SalvaVisualizzazioneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EsciToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IngressiAnalogiciToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AllarmiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents bConfIngr As System.Windows.Forms.ToolStripButton
    Friend WithEvents bConfTrend As System.Windows.Forms.ToolStripButton
    Friend WithEvents bConfMail As System.Windows.Forms.ToolStripButton
    Friend WithEvents bConfSms As System.Windows.Forms.ToolStripButton
    Friend WithEvents bConfUtenti As System.Windows.Forms.ToolStripButton
    Friend WithEvents bStoricoAna As System.Windows.Forms.ToolStripButton
    Friend WithEvents bStoricoAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents GestioneInterventiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents bScadenze As System.Windows.Forms.ToolStripButton
    Friend WithEvents bStatoIngressiUscite As System.Windows.Forms.ToolStripButton
    Friend WithEvents bInterventi As System.Windows.Forms.ToolStripButton
    Friend WithEvents bConfWeb As System.Windows.Forms.ToolStripButton
    Friend WithEvents WebServerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents bConfAltro As System.Windows.Forms.ToolStripButton
    Friend WithEvents AltroToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Both trace items are WithEvents fields like the others, so their Click or CheckedChanged
    ''' handlers can bind through Handles.
    ''' </summary>
    Friend WithEvents CALRAVELTraceSettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CALRAVELTraceEnabledToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem


#Region "Variabili e properties"
    ''' <summary>
    ''' Holding a Thread reference neither starts nor stops the thread. Start, Join or Abort must be
    ''' called on it explicitly, and a Thread object can be started only once.
    ''' </summary>
    Private mMainThread As Thread
    Private mThreadAzioni As Thread
    ''' <summary>
    ''' Starts as Nothing like every reference field here, and is only usable after an instance is
    ''' assigned.
    ''' </summary>
    Private MyDemo As cDemo
    ''' <summary>
    ''' These arrays are declared without a size, so each is Nothing until it is allocated or
    ''' assigned. Reading Length or any index before then throws NullReferenceException.
    ''' </summary>
    Private MyTSI() As ToolStripMenuItem
    Private MyNomePagina() As String
    Private MySinTSI() As ToolStripMenuItem
    Private MyNomeSinottico() As String
    Private MyTSGruppi() As ToolStripMenuItem
    Private MyNomeGruppo() As String
    ''' <summary>
    ''' Boolean fields start as False, so each of these flags is off until code sets it.
    ''' </summary>
    Private mRicomincia As Boolean
    ''' <summary>
    ''' Assigning a new form to a WithEvents field detaches Handles-bound handlers from the old
    ''' instance and attaches them to the new one. Assigning Nothing detaches them.
    ''' </summary>
    Friend WithEvents MyLogForm As fLog
    Friend WithEvents MyInfoForm As MyInfo
    Friend WithEvents MyAttTemp As ucAttivazioneTemporanea
    Private MySalva As cSalvataggio
    Private mGestioneComandi As cComandi
    Private mAbUtenti As Boolean
    Private mAbGruppi As Boolean
    Private mAbVisPers As Boolean
    Private mCambioAb As Boolean
    ''' <summary>
    ''' Starts at 0 until code assigns a value.
    ''' </summary>
    Private mTempoLogout As Integer
    Private mUtente As cUtente
    Private mFirstLogin As Boolean
    Private mListaGruppi As cListaGruppi
    ''' <summary>
    ''' A System.Threading.Mutex is owned by the thread that acquires it and must be released by
    ''' that same thread. If that thread ends while still holding it, the next waiter gets an
    ''' AbandonedMutexException. Each of the three mutex fields is a separate lock, and each stays
    ''' Nothing until created.
    ''' </summary>
    Private mMailMutex As Mutex
    Private mSmsMutex As Mutex
    Private _MutexCALRAVELAction As Mutex
    ''' <summary>
    ''' The List is Nothing until created. It is not thread-safe, so if several threads add or read
    ''' results, they must coordinate access.
    ''' </summary>
    Private mListaComandi As List(Of cCommandResult)
    ''' <summary>
    ''' Integer field, 0 until first changed.
    ''' </summary>
    Private m_ChildFormNumber As Integer
    Private UserDir As String

    'Variabili lingue
    Private mLang As cLanguage
    ''' <summary>
    ''' These language-related strings, together with the mExMess message fields, are Nothing until
    ''' filled. VB string concatenation treats Nothing as an empty string, so unfilled messages show
    ''' as blank text rather than throwing.
    ''' </summary>
    Private mLangFile As String
    Private mDateFormat As String
    Private mCulture As String
    Private mExMessGenIngr As String
    Private mExMessAggIngr As String
    Private mExMessAll As String
    Private mExMessSalva As String
    Private mExMessStato As String
    Private mExMessBlog As String
    Private mExMessComm As String
    Private mExMessReadComm As String
    Private mExMessWriteAcc As String
    Private mExMessAllGen As String
    Private mExMessAggAllGen As String
    Private mExMessScad As String
    Private mExMessCambiaStato As String
    Private mExMessRegInt As String
    Private mExMessExecAz As String
    Private mExMessMainThread As String
    Private mExMessActionThread As String
    Private mExMessMainFunction As String
    Private mExMessActionFunction As String
    ''' <summary>
    ''' Like the language strings above, this is Nothing until a value is assigned.
    ''' </summary>
    Private mAttTitle As String

    ''' <summary>
    ''' Unlike a Mutex, a Semaphore has no owning thread, so any thread may call Release. Releasing
    ''' past the maximum count throws SemaphoreFullException.
    ''' </summary>
    Private semaphore As Semaphore

    ''' <summary>
    ''' Holds a cAltreImpostazioni instance once assigned; Nothing until then.
    ''' </summary>
    Private mAltreImpostazioni As cAltreImpostazioni

    ''' <summary>
    ''' This block of strings (error, title, status and label texts) is also Nothing until assigned.
    ''' Messages built from them before loading show blank parts.
    ''' </summary>
    Private mErrCreaVar As String
    Private mIndNull As String
    Private mMsgBoxTitle As String
    Private mMsgBoxCap As String
    Private mErrAggSt As String
    Private mErrCarModIngr As String
    Private mErrCarUsc As String
    Private mErrCarIngr As String
    Private mErrCarDisp As String
    Private mErrCarMail As String
    Private mErrCarSms As String
    Private mErrCarStato As String
    Private mErrCarAll As String
    Private mErrCarMan As String
    Private mErrCarAllAtt As String
    Private mErrCarRitAll As String
    Private mErrCarRipAll As String
    Private mErrCarSalva As String
    Private mErrCarGr As String
    ''' <summary>
    ''' mGestUtDis and mGestGrDis, like the other fields here, hold text only; the Boolean flags
    ''' mAbUtenti and mAbGruppi are separate fields.
    ''' </summary>
    Private mGestUtDis As String
    Private mErrCarPag As String
    Private mErrCarSin As String
    Private mErrCarSer As String
    Private mRiepilogo As String
    Private mUscProg As String
    Private mChiusProg As String
    Private mNoIstSql As String
    Private mTitleDemo As String
    Private mTitle As String
    Private mAvvioDemo As String
    Private mAvvio As String
    Private mErrAtt As String
    Private mNoAtt As String
    Private mAttEff As String
    Private mTutti As String
    Private mErrSalvaVis As String
    Private mVisSalvata As String
    Private mErrCarVis As String
    Private mVisCaricata As String
    Private mGruppoStr As String
    Private mGestGrDis As String
    Private mErrDirPers As String
    Private mErrSalvaDirPers As String
    Private mInvioMailFal As String
    Private mInvioSmsFal As String
    Private mErrCarUt As String
    ''' <summary>
    ''' The login and logout strings are text only. The current user object itself is kept in
    ''' mUtente, and mFirstLogin starts as False.
    ''' </summary>
    Private mLogoutUt As String
    Private mUtLogin As String
    Private mLoginUt As String
    Private mUtStr As String
    Private mTitleUscita As String
    Private mTitleSonoro As String
    Private mTacita As String
    ''' <summary>
    ''' These mTi strings are separate fields with no shared storage, so each must be assigned on
    ''' its own.
    ''' </summary>
    Private mTiInizio As String
    Private mTiFine As String
    Private mTiAcc As String
    Private mTiAccFine As String
    Private mTiFineRel As String
    Private mTiRip As String
    Private mErrChCul As String
    Private mErrore As String
    Private mLocNonConf As String
    Private mProcNonConf As String
    Private mVarNonConf As String
    ''' <summary>
    ''' mWebCam1NonConf and mWebCam2NonConf are two independent fields, not an indexed set, so code
    ''' choosing between them must name each directly.
    ''' </summary>
    Private mWebCam1NonConf As String
    Private mWebCam2NonConf As String
    Private mDeviceWindowNonConf As String
    Private mRimangono As String
    Private mStrGiorni As String
    Private mLicInval As String
    Private mOpData As String
    Private mAcqCor As String
    Private mSalvCor As String
    Private mAzCor As String
    Private mAllGen As String
    Private mComFal As String
    Private mComEs As String
    Private mNoLevel As String
    Private mIngressoStr As String
    Private mUscitaStr As String
    Private mManutStr As String
    Private mCalibrStr As String
    Private mScadStr As String
    Private mScadFutStr As String
    ''' <summary>
    ''' The mModConf strings, along with mModScadManut, are independent String fields with no
    ''' grouping structure. Each one starts as Nothing and has to be assigned separately.
    ''' </summary>
    Private mModConfIngr As String
    Private mModConfUsc As String
    Private mModConfTrend As String
    Private mModConfSinottici As String
    Private mModConfMail As String
    Private mModConfSms As String
    Private mModConfWeb As String
    Private mModConfUt As String
    Private mModConfOthers As String
    Private mModConfDB As String
    Private mModConfStato As String
    Private mModScadManut As String

#End Region

End Class
