/*
 * Holds the per-session settings of an ASP.NET web application: connection strings, user and group
 * switches, refresh and command timeouts, maintenance mode, the current user and localized UI
 * strings. The constructor builds the defaults and connection strings from registry values.
 * CaricaImpostazioniUtenti is the per-request entry point. It loads timeouts, then activation
 * options, then the user and group flags. Each value is cached in the session, so the database is
 * read again only when the session lacks the key. The alert helpers inject JavaScript into the
 * page. RefreshClick and RefreshPage share one session item that holds the refresh period in
 * seconds.
 */
using System;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Web.SessionState;

public class cGlobal : ClassiBase.ILanguage
{
  public string mDataSource;
  public string mCulture;
  /// <summary>
  /// Short date pattern with a two-digit year; LoadLanguage derives it from the culture, e.g.
  /// it-IT's dd/MM/yyyy becomes dd/MM/yy.
  /// </summary>
  public string mDateFormat;
  public string mLangFile;

  public string gConnStrConf;
  public string gConnStr;
  public bool gAbUtenti;
  public bool gAbGruppi;
  /// <summary>
  /// Read from the TempoLogout property, with 10 used when it is empty; a non-numeric value makes
  /// ToInteger throw.
  /// </summary>
  public int gTempoLogout;
  /// <summary>
  /// Set only when users are enabled and the session's CurrentUser matches an entry in
  /// ListaUtenti.Tipi; otherwise it keeps its previous value, null on a new instance, which
  /// ForzaGruppo would dereference.
  /// </summary>
  public GestioneUtenti.cUtente gUtente;
  public string gImagesPath;
  public ClassiBase.cLanguage mLang;
  public string mAttTitle;
  public DateTime gInstallTime;
  public bool gManutenzione;
  /// <summary>
  /// Defaults of 30, 3 and 10 set in the constructor, replaced by CaricaImpostazioni from session
  /// values.
  /// </summary>
  public int gRefreshMain;
  public int gShortCommandTimeout;
  public int gLongCommandTimeout;
  private GestioneUtenti.cListaUtenti mListaUtenti;
  private GestioneUtenti.cListaGruppi mListaGruppi;
  public GestioneUtenti.cListaGruppi ListaGruppi
  {
    get { return mListaGruppi; }
    set { mListaGruppi = value; }
  }

  public GestioneUtenti.cListaUtenti ListaUtenti
  {
    get { return mListaUtenti; }
    set { mListaUtenti = value; }
  }

  /// <summary>
  /// CaricaImpostazioni and ControllaOpzioni must run first, because gManutenzione is handed to the
  /// user list below.
  /// </summary>
  public void CaricaImpostazioniUtenti(HttpSessionState MySes)
  {
    string MyVal;

    MyVal = "";
    CaricaImpostazioni(MySes); // Indipendenti dagli utenti
    ControllaOpzioni(MySes);

    // The three keys are added together, so AbilitaUtenti alone marks them as cached;
    // HttpSessionState.Add overwrites an existing key.
    if (MySes["AbilitaUtenti"] == null)
    {
      ClassiGen.cGen MyGen = new ClassiGen.cGen();

      MyGen.ConnectionString = gConnStrConf;
      MyGen.LeggiProprieta("AbilitaUtenti", ref MyVal);
      // Only the exact text "Si" enables the flag; an empty or missing property yields false.
      if (String.Compare(MyVal, "Si") == 0)
        gAbUtenti = true;
      else
        gAbUtenti = false;
      MyVal = "";
      MyGen.LeggiProprieta("AbilitaGruppi", ref MyVal);
      if (String.Compare(MyVal, "Si") == 0)
        gAbGruppi = true;
      else
        gAbGruppi = false;
      MyVal = "";
      MyGen.LeggiProprieta("TempoLogout", ref MyVal);
      if (String.Compare(MyVal, "") == 0)
        MyVal = "10";
      gTempoLogout = Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(MyVal);

      MySes.Add("AbilitaUtenti", gAbUtenti);
      MySes.Add("AbilitaGruppi", gAbGruppi);
      MySes.Add("TempoLogout", gTempoLogout);
    }
    else
    {
      gAbUtenti = Convert.ToBoolean(MySes["AbilitaUtenti"]);
      gAbGruppi = Convert.ToBoolean(MySes["AbilitaGruppi"]);
      gTempoLogout = Convert.ToInt32(MySes["TempoLogout"]);
    }
    if (gAbUtenti)
    {
      if (MySes["CurrentUser"] != null)
      {
        MyVal = MySes["CurrentUser"].ToString();
        // The user list is reloaded from the config database on every call where a user is logged
        // in.
        mListaUtenti.ConnectionString = gConnStrConf;
        mListaUtenti.AbilitaManutenzione = gManutenzione;
        mListaUtenti.CaricaDati();
        if (mListaUtenti.Tipi.Contains(MyVal))
        {
          gUtente = (GestioneUtenti.cUtente)(mListaUtenti.Tipi[MyVal]);
          if (gAbGruppi)
          {
            // On first use the forced-group state defaults to false and an empty group name, and
            // both are cached. Later calls copy them back onto the freshly loaded user object.
            if (MySes["ForzaGruppo"] == null)
            {
              gUtente.ForzaGruppo = false;
              MySes.Add("ForzaGruppo", gUtente.ForzaGruppo);
            }
            else
              gUtente.ForzaGruppo = Convert.ToBoolean(MySes["ForzaGruppo"]);

            if (MySes["GruppoForzato"] == null)
              MySes.Add("GruppoForzato", "");
            else
              gUtente.GruppoForzato = MySes["GruppoForzato"].ToString();
          }
        }
      }
    }
  }

  /// <summary>
  /// Requires gUtente to be set. The values go to both the user object and the session, so the next
  /// CaricaImpostazioniUtenti restores them onto the reloaded user.
  /// </summary>
  public void ForzaGruppo(HttpSessionState MySes, bool Forza, string Gruppo)
  {
    gUtente.ForzaGruppo = Forza;
    gUtente.GruppoForzato = Gruppo;
    if (MySes["ForzaGruppo"] == null)
      MySes.Add("ForzaGruppo", gUtente.ForzaGruppo);
    else
    {
      MySes.Remove("ForzaGruppo");
      MySes.Add("ForzaGruppo", gUtente.ForzaGruppo);
    }
    if (MySes["GruppoForzato"] == null)
      MySes.Add("GruppoForzato", gUtente.GruppoForzato);
    else
    {
      MySes.Remove("GruppoForzato");
      MySes.Add("GruppoForzato", gUtente.GruppoForzato);
    }
  }

  /// <summary>
  /// Only the first message per request is shown: once the "Dialog" block is registered, later
  /// calls are skipped. JavaScriptStringEncode keeps quotes and line breaks in Text from ending the
  /// alert string early.
  /// </summary>
  public void VisMess(string Text, Type T, Page MyPage)
  {
    string MyStr;
    string MyText;
    ClientScriptManager cs;

    cs = MyPage.ClientScript;
    if (!cs.IsClientScriptBlockRegistered("Dialog"))
    {
      MyText = HttpUtility.JavaScriptStringEncode(Text);

      MyStr = "alert('" + MyText + "');";
      cs.RegisterClientScriptBlock(T, "Dialog", MyStr, true);
    }
  }

  /// <summary>
  /// Goes through ScriptManager, so the alert is also emitted during partial (UpdatePanel)
  /// postbacks; there is no check for an existing "Dialog" block here.
  /// </summary>
  public void VisMessMan(Control C, string Text)
  {
    string MyStr;
    string MyText;

    MyText = HttpUtility.JavaScriptStringEncode(Text);
    MyStr = "alert('" + MyText + "');";
    ScriptManager.RegisterClientScriptBlock(C, C.GetType(), "Dialog", MyStr, true);
  }

  /// <summary>
  /// Same as VisMessMan, but registered as a startup script, so it runs after the page content has
  /// loaded.
  /// </summary>
  public void VisMessManStartup(Control C, string Text)
  {
    string MyStr;
    string MyText;

    MyText = HttpUtility.JavaScriptStringEncode(Text);
    MyStr = "alert('" + MyText + "');";
    ScriptManager.RegisterStartupScript(C, C.GetType(), "Dialog", MyStr, true);
  }


  private string mSecondi = "il campo 'Secondi' deve essere un numero";
  private const string MyRefreshUrl = "~/Immagini/RefreshDocView.bmp";
  private const string MyCancelUrl = "~/Immagini/Refresh_Cancel.bmp";
  private string MyAttStr = "Attiva Refresh Automatico";
  private string MyCancStr = "Disattiva Refresh Automatico";

  /// <summary>
  /// Toggles auto-refresh. When the session item is absent or "0", the entered seconds are stored
  /// and the button switches to "cancel". Otherwise the item is removed and the button switches to
  /// "activate". E.g. entering 15 with no item stores "15"; a second click removes it.
  /// </summary>
  public void RefreshClick(TextBox tbsec, HttpSessionState MySes, ImageButton bRefresh, string ItemSession, Type T, Page MyPage)
  {
    int ISec;

    // IsNumeric also accepts decimals, which ToInteger rounds. Negative values are refused.
    if (!Microsoft.VisualBasic.Information.IsNumeric(tbsec.Text.Trim()) || Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(tbsec.Text.Trim()) < 0)
    {
      VisMess(mSecondi, T, MyPage);
    }
    else
    {
      ISec = Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(tbsec.Text.Trim());
      if (MySes[ItemSession] == null)
      {
        MySes.Add(ItemSession, ISec.ToString());
        bRefresh.ToolTip = MyCancStr;
        bRefresh.ImageUrl = MyCancelUrl;
      }
      else if (String.Compare(MySes[ItemSession].ToString(), "0") == 0)
      {
        MySes.Remove(ItemSession);
        MySes.Add(ItemSession, ISec.ToString());
        bRefresh.ToolTip = MyCancStr;
        bRefresh.ImageUrl = MyCancelUrl;
     }
      else
      {
        MySes.Remove(ItemSession);
        bRefresh.ToolTip = MyAttStr;
        bRefresh.ImageUrl = MyRefreshUrl;
      }
    }
  }

  /// <summary>
  /// Rebuilds the timers on each request from the item RefreshClick maintains, e.g. "20" gives an
  /// interval of 20000 ms on both timers. Seconds above 2147483 make the checked multiply throw
  /// OverflowException.
  /// </summary>
  public void RefreshPage(TextBox tbsec, HttpSessionState MySes, System.Web.UI.Timer MyTimer, System.Web.UI.Timer MasterTimer, ImageButton bRefresh, string ItemSession)
  {
    if (MySes[ItemSession] == null)
    {
      bRefresh.ToolTip = MyAttStr;
      bRefresh.ImageUrl = MyRefreshUrl;
      MyTimer.Enabled = false;
      MasterTimer.Enabled = false;
    }
    else if (String.Compare(MySes[ItemSession].ToString(), "0") == 0)
    {
      bRefresh.ToolTip = MyAttStr;
      bRefresh.ImageUrl = MyRefreshUrl;
      MyTimer.Enabled = false;
      MasterTimer.Enabled = false;
    }
    else
    {
      bRefresh.ToolTip = MyCancStr;
      bRefresh.ImageUrl = MyCancelUrl;
      tbsec.Text = MySes[ItemSession].ToString();
      MyTimer.Interval = checked(Convert.ToInt32(MySes[ItemSession].ToString()) * 1000);
      MyTimer.Enabled = true;
      MasterTimer.Interval = MyTimer.Interval;
      MasterTimer.Enabled = true;
    }
  }

  public void UpdateLanguage(ClassiBase.cLanguage Lang)
  {
    // Lookups run only when the language file has a cGlobal section; otherwise the Italian
    // defaults stay.
    if (Lang.SetSection("cGlobal"))
    {
      MyAttStr = Lang.CercaVoce("MyAttStr", MyAttStr);
      MyCancStr = Lang.CercaVoce("MyCancStr", MyCancStr);

      mSecondi = Lang.CercaVoce("Secondi", mSecondi);

      mTitle = Lang.CercaVoce("Title", mTitle);
    }
  }

  /// <summary>
  /// mLangFile comes from the registry and is resolved under ~/Lang/. If reading fails, mCulture
  /// and mDateFormat keep their constructor defaults and an alert shows the error.
  /// </summary>
  public void LoadLanguage(HttpServerUtility Server, Type T, Page MyPage)
  {
    string LangFile;

    mLang = new ClassiBase.cLanguage();
    LangFile = Server.MapPath("~/Lang/" + mLangFile);
    if (mLang.ReadLangFromXml(LangFile))
    {
      UpdateLanguage(mLang);
      mCulture = mLang.Culture;
      // CreateSpecificCulture throws if the file's culture name is not recognized.
      mDateFormat = System.Globalization.CultureInfo.CreateSpecificCulture(mCulture).DateTimeFormat.ShortDatePattern.Replace("yyyy", "yy");
    }
    else
      VisMess("Error loading language: " + mLang.ExMessage, T, MyPage);
  }

  private const bool ControllaManut = true;


  public string gVersion;
  public string mTitle;

  /// <summary>
  /// Each registry read has its own try. If the key is absent, GetValue returns null and ToString
  /// throws, so the catch applies the same fallback as the default argument.
  /// </summary>
  public cGlobal()
	{
    mCulture = "it-IT";
    mDateFormat = "dd/MM/yy";
    gImagesPath = "";
    mAttTitle = "Telecontrollo";
    gManutenzione = false;
    gRefreshMain = 30;
    gShortCommandTimeout = 3;
    gLongCommandTimeout = 10;
    mListaUtenti = new GestioneUtenti.cListaUtenti();
    mListaGruppi = new GestioneUtenti.cListaGruppi();
    gVersion = "Vers. 1.8.0";
    mTitle = "Ralravik Telecontrollo";

    try
    {
      mDataSource = My.MyProject.Computer.Registry.GetValue(@"HKEY_LOCAL_MACHINE\Software\Ralravik\Telecontrollo", "Data Source", "sqlexpress").ToString();
    }
    catch (Exception)
    {
      mDataSource = "sqlexpress";
    }

    try
    {
      mLangFile = My.MyProject.Computer.Registry.GetValue(@"HKEY_LOCAL_MACHINE\Software\Ralravik\Telecontrollo", "Language", "").ToString();
    }
    catch (Exception)
    {
      mLangFile = "";
    }

    try
    {
      // The registry Path is concatenated directly with Immagini\, so it needs a trailing
      // separator; an empty value gives the relative "Immagini\".
      gImagesPath = My.MyProject.Computer.Registry.GetValue(@"HKEY_LOCAL_MACHINE\Software\Ralravik\Telecontrollo", "Path", "").ToString() + @"Immagini\";
    }
    catch (Exception)
    {
      gImagesPath = "";
    }

    // Both strings target a named instance on the local machine. gConnStrConf (the CONFIG catalog)
    // serves the settings, users and activation data; gConnStr serves the data catalog.
    gConnStrConf = "Data Source=.\\" + mDataSource + ";Initial Catalog=CEAMTF_CONFIG;User ID=RalravikTele;Password=DB_PASSWORD_PLACEHOLDER";
    gConnStr = "Data Source=.\\" + mDataSource + ";Initial Catalog=CEAMTF;User ID=RalravikTele;Password=DB_PASSWORD_PLACEHOLDER";
  }

  /// <summary>
  /// Runs the activation check once per session and then reuses the cached maintenance flag.
  /// ControllaProva must run before InstallTime is copied into the activation object.
  /// </summary>
  public void ControllaOpzioni(HttpSessionState MySes)
  {
    AttivazioneProdotti.cAttivazione MyAtt;
    if (MySes["gManutenzione"] == null)
    {
      MyAtt = new AttivazioneProdotti.cAttivazione();
      MyAtt.SoftwareKey = mAttTitle;
      ControllaProva();
      MyAtt.InstallTime = gInstallTime;
      switch (MyAtt.ControllaAttivazione())
      {
        case AttivazioneProdotti.cAttivazione.STATO_ATTIVAZIONE.SA_ACT:
          string[] MyOpzioni;
          string MyStrOpzioni;

          // Takes the licence text before the first ';' and splits it on '+'. Element 0 is
          // skipped, and any later "MAN" enables maintenance. E.g. "BASE+MAN;..." gives
          // ["BASE","MAN"] and sets the flag.
          MyOpzioni = MyAtt.Licenza.Split(";".ToCharArray())[0].Split(new string[] { "+" }, StringSplitOptions.RemoveEmptyEntries);
          // With a single element nothing is cached, so the activation check repeats on the next
          // call.
          if (MyOpzioni.Length > 1)
          {
            for (int i = 1; i <= MyOpzioni.Length - 1; i++)
            {
              MyStrOpzioni = MyOpzioni[i];
              if (String.Compare(MyStrOpzioni, "MAN") == 0)
              {
                gManutenzione = true;
              }
            }
            MySes["gManutenzione"] = gManutenzione;
          }
          break;

        // A product in its running trial enables maintenance; any other activation state leaves
        // gManutenzione as it was and caches nothing in the session.
        case AttivazioneProdotti.cAttivazione.STATO_ATTIVAZIONE.SA_TRIAL_ACT:
          gManutenzione = true;
          MySes["gManutenzione"] = gManutenzione;
          break;
      }
    }
    else
    {
      gManutenzione = Convert.ToBoolean(MySes["gManutenzione"]);
    }
  }

  /// <summary>
  /// Reads the encrypted Install property, decrypts it and parses the number as a DateTime binary
  /// value into gInstallTime. A decryption failure or non-numeric text leaves gInstallTime
  /// unchanged. The caller ignores the return value.
  /// </summary>
  private bool ControllaProva()
  {
    bool Result;
    ClassiGen.cGen MyGen;
    string MyStr;
    ClassiBase.cCrypto MyCrypt;
    DateTime TD;

    MyGen = new ClassiGen.cGen();
    MyGen.ConnectionString = gConnStrConf;
    Result = false;
    MyStr = "";
    if (MyGen.LeggiProprieta("Install", ref MyStr) >= 0)
    {
      MyCrypt = new ClassiBase.cCrypto("CRYPTO_KEY_PLACEHOLDER");
      try
      {
        MyStr = MyCrypt.DecryptData(MyStr);
      }
      catch
      {
        MyStr = "";
      }
      if (Microsoft.VisualBasic.Information.IsNumeric(MyStr))
      {
        TD = DateTime.FromBinary(Microsoft.VisualBasic.CompilerServices.Conversions.ToLong(MyStr));
        gInstallTime = TD;
      }
    }
    return Result;
  }

  /// <summary>
  /// Any of the three keys missing reloads all three from the config database. If loading fails,
  /// the method returns and the fields keep their previous values.
  /// </summary>
  private void CaricaImpostazioni(HttpSessionState MySes)
  {
    WebConf.cSettings MySettings;

    if (MySes["gRefreshMain"] == null)
    {
      MySettings = new WebConf.cSettings();
      MySettings.ConnectionString = gConnStrConf;
      if (MySettings.CaricaDati())
      {
        // la sessione non e' satata mai inizializzata
        MySes["gRefreshMain"] = MySettings.MainRefresh;
        MySes["gShortCommandTimeout"] = MySettings.ShortCommandTimeout;
        MySes["gLongCommandTimeout"] = MySettings.LongCommandTimeout;
      }
      else
      {
        return;
      }
    }
    if (MySes["gShortCommandTimeout"] == null)
    {
      MySettings = new WebConf.cSettings();
      MySettings.ConnectionString = gConnStrConf;
      if (MySettings.CaricaDati())
      {
        // la sessione non e' satata mai inizializzata
        MySes["gRefreshMain"] = MySettings.MainRefresh;
        MySes["gShortCommandTimeout"] = MySettings.ShortCommandTimeout;
        MySes["gLongCommandTimeout"] = MySettings.LongCommandTimeout;
      }
      else
      {
        return;
      }
    }

    if (MySes["gLongCommandTimeout"] == null)
    {
      MySettings = new WebConf.cSettings();
      MySettings.ConnectionString = gConnStrConf;
      if (MySettings.CaricaDati())
      {
        // la sessione non e' satata mai inizializzata
        MySes["gRefreshMain"] = MySettings.MainRefresh;
        MySes["gShortCommandTimeout"] = MySettings.ShortCommandTimeout;
        MySes["gLongCommandTimeout"] = MySettings.LongCommandTimeout;
      }
      else
      {
        return;
      }
    }
    // A failed conversion is swallowed; fields assigned before the failing one keep their new
    // values and the rest keep their old ones.
    try
    {
      gRefreshMain = Convert.ToInt32(MySes["gRefreshMain"]);
      gShortCommandTimeout = Convert.ToInt32(MySes["gShortCommandTimeout"]);
      gLongCommandTimeout = Convert.ToInt32(MySes["gLongCommandTimeout"]);
    }
    catch
    {
    }
  }
}
