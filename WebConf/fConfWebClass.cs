/*
 * Loads and saves the web server configuration as one unit: the footer links, which the base class
 * lists in the grid and edits through fLinkDlg, and three numbers of cSettings, shown in the
 * numeric fields handed over by Campi. CaricaDati reads the settings into the fields before the
 * base class loads the links. On Salva and on closing, MySalva copies the fields back before the
 * base class runs, and CustomElementiSalvati then writes the settings. Each link dialog receives
 * SaveDirectory, so that a chosen image lands under that folder.
 */
using System;
using System.Windows.Forms;
using ClassiBase;

namespace WebConf
{
    /// <summary>
    /// The work of the web server window: the footer links of WebServerLinks and the settings of
    /// cSettings, saved together.
    /// </summary>
    public class fConfWebClass : cFormClassPlus<cLink, cListaLink, fLinkDlg, string>
    {
        /// <summary>
        /// Holds the three numbers between load and save; its connection string arrives through
        /// CustomConnectionString.
        /// </summary>
        private cSettings mSettings = new cSettings();
        private string mSaveDirectory = "";
        private NumericUpDown nudRefresh;
        private NumericUpDown nudShort;
        private NumericUpDown nudLong;

        private string mErrCar = "Errore nel caricamento della configurazione web. ";
        private string mErrSalva = "Errore nel salvataggio della configurazione web. ";
        private string mElLink = "Elimina il link?";

        public fConfWebClass()
        {
            // The base class gets the messages at construction, so they are in place before any
            // UpdateLanguage call.
            ErrCarica = mErrCar;
            ErrSalva = mErrSalva;
            StringElimina = mElLink;
        }

        public string SaveDirectory
        {
            get { return mSaveDirectory; }
            set { mSaveDirectory = value; }
        }

        public void Campi(NumericUpDown iRefresh, NumericUpDown iShort, NumericUpDown iLong)
        {
            nudRefresh = iRefresh;
            nudShort = iShort;
            nudLong = iLong;
        }

        protected override void CustomConnectionString(string iStr)
        {
            mSettings.ConnectionString = iStr;
        }

        public override bool CaricaDati()
        {
            // When the settings fail to load, the message is shown with mSettings.ExMessage
            // appended, and false is returned before the links are loaded, so the grid stays
            // empty.
            if (!mSettings.CaricaDati())
            {
                Microsoft.VisualBasic.Interaction.MsgBox(mErrCar + mSettings.ExMessage, Microsoft.VisualBasic.MsgBoxStyle.Exclamation, mMsgBoxCap);
                return false;
            }
            // This assumes Campi has already run. A stored value outside a field's
            // Minimum..Maximum range makes NumericUpDown.Value throw ArgumentOutOfRangeException.
            nudRefresh.Value = mSettings.MainRefresh;
            nudShort.Value = mSettings.ShortCommandTimeout;
            nudLong.Value = mSettings.LongCommandTimeout;
            return base.CaricaDati();
        }

        /// <summary>
        /// Copies the fields into the settings; a changed value counts as a change to save.
        /// </summary>
        private void MySalva()
        {
            // This only ever sets mMod, never clears it, so a pending link change survives
            // unchanged fields. For example, MainRefresh stored as 30 with the field at 45 gives
            // mMod true. The (int) cast drops any fraction, so 2.7 in a field compares and saves
            // as 2.
            if (mSettings.MainRefresh != (int)nudRefresh.Value || mSettings.ShortCommandTimeout != (int)nudShort.Value || mSettings.LongCommandTimeout != (int)nudLong.Value)
                mMod = true;
            mSettings.MainRefresh = (int)nudRefresh.Value;
            mSettings.ShortCommandTimeout = (int)nudShort.Value;
            mSettings.LongCommandTimeout = (int)nudLong.Value;
        }

        public override void Salva(EventArgs e)
        {
            // The fields are copied first, so the settings hold the shown values when the base
            // save ends in CustomElementiSalvati.
            MySalva();
            base.Salva(e);
        }

        public override void BaseFormClosing(FormClosingEventArgs e)
        {
            // Copies the fields before the base closing step, so edits made only in the numeric
            // fields are not lost.
            MySalva();
            base.BaseFormClosing(e);
        }

        /// <summary>
        /// Runs once the links are saved, on Salva and on the closing prompt.
        /// </summary>
        protected override void CustomElementiSalvati()
        {
            // A failed settings write only shows the message with ExMessage appended; the links
            // saved before it stay saved.
            if (!mSettings.SalvaDati())
                Microsoft.VisualBasic.Interaction.MsgBox(mErrSalva + mSettings.ExMessage, Microsoft.VisualBasic.MsgBoxStyle.Exclamation, mMsgBoxCap);
        }

        protected override int AddToGrid(cLink myObj, string str)
        {
            Dgw.Rows.Add(new object[] { myObj.Nome, myObj.Descrizione, myObj.Link });
            // Gives 0 when the row just added has a Nome equal to str, compared ordinally and
            // case-sensitively, and 1 otherwise.
            return myObj.Nome == str ? 0 : 1;
        }

        protected override void CustomNuovo(cLink MyCollObj, fLinkDlg fNI)
        {
            // bSfoglia in the dialog copies the picked image into this folder.
            fNI.SaveDirectory = mSaveDirectory;
        }

        protected override bool CustomModifica(cLink MyCollObj, fLinkDlg fNI)
        {
            // Edit and copy prepare the dialog exactly as a new link does.
            CustomNuovo(MyCollObj, fNI);
            return true;
        }

        protected override void CustomCopia(cLink MyCollObj, fLinkDlg fNI)
        {
            CustomNuovo(MyCollObj, fNI);
        }

        public override void UpdateLanguage(cLanguage Lang)
        {
            base.UpdateLanguage(Lang);
            if (Lang.SetSection("fConfWebClass"))
            {
                // A message whose key is missing keeps its current text. The three are passed to
                // the base class again even when the section is absent.
                mErrCar = Lang.CercaVoce("ErrCar", mErrCar);
                mErrSalva = Lang.CercaVoce("ErrSalva", mErrSalva);
                mElLink = Lang.CercaVoce("ElLink", mElLink);
            }
            ErrCarica = mErrCar;
            ErrSalva = mErrSalva;
            StringElimina = mElLink;
        }
    }
}
