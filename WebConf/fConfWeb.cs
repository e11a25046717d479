/*
 * Runs the web server settings window by handing its work to one fConfWebClass instance. The
 * constructor gives that instance the three numeric fields. CaricaDati gives it the link grid and
 * the status label just before it loads. Nuovo, Modifica, Copia, Elimina and Salva each run the
 * base form's handler first and then the instance's. ExitSalva, Modificato and the Applica getter
 * are read from the instance, so the window reports the instance's state rather than its own.
 */
using System;
using System.Windows.Forms;
using ClassiBase;

namespace WebConf
{
    /// <summary>
    /// Configura > Web Server: the web site's settings and its footer links. ConnectionString is
    /// the configuration database; SaveDirectory the program folder, whose Immagini folder
    /// receives the link images.
    /// </summary>
    public partial class fConfWeb : fCollPlus
    {
        private fConfWebClass Contenuto = new fConfWebClass();
        private string mPronto = "Pronto";

        public fConfWeb()
        {
            InitializeComponent();
            // Campi has to run before CaricaDati, because the instance's load writes the stored
            // numbers into these fields and its save reads them back.
            Contenuto.Campi(nudRefresh, nudShort, nudLong);
            FormClosing += fConfWeb_FormClosing;
            dgwLink.CellDoubleClick += dgwLink_CellDoubleClick;
        }

        public string SaveDirectory
        {
            get { return Contenuto.SaveDirectory; }
            set { Contenuto.SaveDirectory = value; }
        }

        protected override void CustomConnectionString(string Str)
        {
            Contenuto.ConnectionString = Str;
        }

        public override bool ExitSalva
        {
            get { return Contenuto.ExitSalva; }
            set { Contenuto.ExitSalva = value; }
        }

        public override bool Applica
        {
            get { return Contenuto.Applica; }
            protected set { base.Applica = value; }
        }

        public override bool Modificato
        {
            get { return Contenuto.Modificato; }
        }

        private void fConfWeb_FormClosing(object sender, FormClosingEventArgs e)
        {
            // The instance first copies the numeric fields into its settings, so a value changed
            // only in those fields still counts as a change at closing.
            Contenuto.BaseFormClosing(e);
        }

        protected override void Nuovo(EventArgs e)
        {
            base.Nuovo(e);
            Contenuto.Nuovo(e);
        }

        protected override void Modifica(EventArgs e)
        {
            base.Modifica(e);
            Contenuto.Modifica(e);
        }

        protected override void Copia(EventArgs e)
        {
            base.Copia(e);
            Contenuto.Copia(e);
        }

        protected override void Elimina(EventArgs e)
        {
            base.Elimina(e);
            Contenuto.Elimina(e);
        }

        protected override void Salva(EventArgs e)
        {
            base.Salva(e);
            Contenuto.Salva(e);
        }

        public override bool CaricaDati()
        {
            // The grid and the label are handed over on every load and before the instance's
            // CaricaDati, which fills Dgw through AddToGrid.
            Contenuto.Dgw = dgwLink;
            Contenuto.StatusLabel = StatusLabel();
            return Contenuto.CaricaDati();
        }

        private void dgwLink_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            // A header cell reports RowIndex -1, so a double click on the column headers opens no
            // edit.
            if (e.RowIndex >= 0) Modifica(e);
        }

        public override void UpdateLanguage(cLanguage Lang)
        {
            base.UpdateLanguage(Lang);
            if (Lang.SetSection("fConfWeb"))
            {
                Text = Lang.CercaVoce("Title", Text);
                BaseMenuItem.Text = Lang.CercaVoce("Menu", BaseMenuItem.Text);
                // Each control's Name, and below each column's Name, is the key looked up in the
                // fConfWeb section, with the current text passed as the second argument.
                foreach (Control c in new Control[] { gbSettings, lRefresh, lShort, lLong })
                    c.Text = Lang.CercaVoce(c.Name, c.Text);
                foreach (DataGridViewColumn col in dgwLink.Columns)
                    col.HeaderText = Lang.CercaVoce(col.Name, col.HeaderText);
            }
            if (Lang.SetSection("Generali")) mPronto = Lang.CercaVoce("Pronto", mPronto);
            // The status label is set even when the Generali section is missing, and then it shows
            // the built-in text.
            StatusLabel().Text = mPronto;
            // The instance translates its own messages after the form's texts are done.
            Contenuto.UpdateLanguage(Lang);
        }
    }
}
