' Process-wide state shared by the application's forms and threads: configuration lists,
' connection strings, helper objects for mail, status, SMS and maintenance deadlines, licensing
' flags, message texts and coordination flags. Every member is shared because it belongs to a
' Module, and all initializers run before the module is first used. A second set of constants
' exists only in Debug builds.
Imports System.Windows.Forms
Imports ConfigurazioneCanali
Imports Modulo_Sinottici
Imports ModuloMail
Imports InvioStato
Imports InvioSms
Imports GestioneUtenti
Imports Microsoft.Win32

Partial Public Module VariabiliGlobali
    Public ListaIngressi As cListaIngressi = New cListaIngressi
	Public ListaUscite As cConfUscite = New cConfUscite
	Public ListaPagine As cConfTrend = New cConfTrend
	Public ListaSinottici As cListaSinottici = New cListaSinottici
	''' <summary>
	''' Declared without a size, so these form arrays are Nothing until code elsewhere dimensions
	''' them.
	''' </summary>
	Public MySinForm() As fSinottico
    Public MyTrendForm() As fTrend
    Public gInstallTime As DateTime
    ''' <summary>
    ''' Connection string for the data database; ConnStrConf below points to a separate
    ''' configuration catalog on the same instance.
    ''' </summary>
    Public ConnStr As String = "Data Source=.\sqlexpress;" & _
                    "Initial Catalog=CEAMTF;" & _
                    "User ID=<db_user>;" & _
                    "Password=<db_password>"

    'Connection String per la Dataset di Configurazione
    Public ConnStrConf As String = "Data Source=.\sqlexpress;" & _
             "Initial Catalog=CEAMTF_CONFIG;" & _
             "User ID=<db_user>;" & _
             "Password=<db_password>"

    Public DataSource As String = "sqlexpress"

	Public LangFolder As String = "Ita\"
	Public CALRAVELSimulation As Boolean = False
    Public MyMail As cInvioMail = New cInvioMail
    Public MyStato As cGestioneInvioStato = New cGestioneInvioStato
    Public MyListaScad As ManutenzioneSonde.cListaScadenze = New ManutenzioneSonde.cListaScadenze
    Public MySms As cSms = New cSms
    Public ForzaDemoApp As Boolean = False
    Public DemoApp As Boolean = False
    Public Registrato As Boolean = False
    Public Trial As Boolean = False
    Public Debug As Boolean = False
    Public g_DriverVerbose As Boolean = False
    Public RiavviaGenera As Boolean = True
    Public gErrGen As String = "Errore di comunicazione generico"
    Public gErrIngr As String = "Errore nella lettura della configurazione ingressi: "
    Public gMsgBoxCap As String = "Attenzione"
    Public gNessuno As String = "Nessuno"
    Public gLog As Boolean = False 'Stabilisce se memorizzare o meno il log dei comandi ricevuti
    Public gAllAtt As Boolean = False 'Allarmi Attivi?
    Public gReloadManut As Boolean = False ' Per ricaricare gli ingressi di manutenzione senza aspettare
    ''' <summary>
    ''' Stop flags are plain shared Booleans, set by one thread and polled by another.
    ''' </summary>
    Public gStopIngThr As Boolean = False ' Per fermare il thread di aggiornamento valori ingressi
    Public gStopAzThr As Boolean = False
    Public gCaricaStato As Boolean = False
    Public gAllarmeGenerale As Boolean = False
    Public gManutenzione As Boolean = False 'Stato di manutenzione
    Public gReloadAll As Boolean = False
	''' <summary>
	''' Set to Now when the module is first used, not when the program starts.
	''' </summary>
	Public gLastValidValue As DateTime = Now

	Public gBigPolling As Integer = 0
	Public gReloadAltreImp As Boolean = False
	''' <summary>
	''' Without explicit values, TR_SECONDI is 0 and TR_VOLTE is 1.
	''' </summary>
	Public Enum TIPO_RESTART
		TR_SECONDI
		TR_VOLTE
	End Enum
#Const MANUT = True
#Const NODEMO = True
#If DEBUG Then
	''' <summary>
	''' Exists only when the DEBUG compilation constant is defined. The public Boolean named Debug
	''' above is a separate runtime field and does not affect this block.
	''' </summary>
	Public Const CALRAVEL_IDLE_ALLOWED = False
	Public Const CALRAVEL_THREAD_PRIORITY As System.Threading.ThreadPriority = Threading.ThreadPriority.Normal

	''' <summary>
	''' These constants are absent from Release builds, so any code that references them must sit
	''' inside a matching #If DEBUG.
	''' </summary>
	Public Const DEBUG_DATA_PATH = "C:\VS2005\Telecontrollo Frigoriferi\"
	Public Const DEBUG_ASSEMBLY_FILE_PATH = "C:\VS2005\CWS\CALRAVEL\Drivers\Debug\"
	Public Const DEBUG_LISTA_DISP_PATH = "C:\VS2005\Telecontrollo Frigoriferi\Modulo Interfaccia MDI\1.8.1\UtenteMDI\Drivers\Ita\"
	Public Const DEBUG_HELP_PATH = "C:\VS2005\Telecontrollo Frigoriferi\Help\1.8.1\Ita\"
	Public Const DEBUG_LANG_PATH = "C:\VS2005\Telecontrollo Frigoriferi\Modulo Interfaccia MDI\1.8.1\UtenteMDI\Lang\"

#IF NODEMO = True THEN
		''' <summary>
		''' NODEMO is set True above, so this branch is the one compiled.
		''' </summary>
		Public Const DEBUG_DEMO As Boolean = False
#ELSE
		Public Const DEBUG_DEMO As Boolean = True
#END IF

#IF MANUT = True THEN
    ''' <summary>
    ''' Defined only because MANUT is set True above; changing that constant removes DEBUG_MANUT
    ''' entirely.
    ''' </summary>
    Public Const DEBUG_MANUT As Boolean = True
#END IF
#End If

End Module
