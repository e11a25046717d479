/*
 * Edits one cLink in place. Load fills the four boxes from CustomObj, so CustomObj must be set
 * before MyShowDialog. The flag passed to MyShowDialog picks the title. Only OK with a non-blank
 * name writes the trimmed texts back into that same object; Cancel leaves it as it was. A picked
 * image is copied as soon as it is chosen, before OK or Cancel.
 */
using System;
using System.IO;
using System.Windows.Forms;
using ClassiBase;

namespace WebConf
{
    /// <summary>
    /// Edits one footer link. A chosen image is copied into SaveDirectory\Immagini and kept by
    /// file name.
    /// </summary>
    public partial class fLinkDlg : Form, IMyDlgForm<cLink>
    {
        /// <summary>
        /// The CustomObj setter replaces this object, and edits go straight into it, so the caller
        /// sees them without any copy back.
        /// </summary>
        private cLink mLink = new cLink();
        private bool mNuovo = true;
        private string mSaveDirectory = "";

        private string mNomeNullo = "Il nome non può essere vuoto";
        private string mNuovoLink = "Nuovo Link";
        private string mModificaLink = "Modifica Link";

        public fLinkDlg()
        {
            InitializeComponent();
            Load += fLinkDlg_Load;
            OK_Button.Click += OK_Button_Click;
            bSfoglia.Click += bSfoglia_Click;
        }

        public cLink CustomObj
        {
            get { return mLink; }
            set { mLink = value; }
        }

        public string SaveDirectory
        {
            set { mSaveDirectory = value; }
        }

        public DialogResult MyShowDialog(bool iNuovo)
        {
            mNuovo = iNuovo;
            return ShowDialog();
        }

        private void fLinkDlg_Load(object sender, EventArgs e)
        {
            Text = mNuovo ? mNuovoLink : mModificaLink;
            tbNome.Text = mLink.Nome;
            tbDescrizione.Text = mLink.Descrizione;
            tbImmagine.Text = mLink.Immagine;
            tbLink.Text = mLink.Link;
        }

        private void bSfoglia_Click(object sender, EventArgs e)
        {
            using (OpenFileDialog dlg = new OpenFileDialog())
            {
                dlg.Filter = "Immagini|*.bmp;*.jpg;*.jpeg;*.png;*.gif";
                if (dlg.ShowDialog() != DialogResult.OK) return;
                // For example, C:\Pics\logo.png picked with SaveDirectory D:\App goes to
                // D:\App\Immagini\logo.png. CreateDirectory does nothing if the folder already
                // exists.
                string cartella = Path.Combine(mSaveDirectory, "Immagini");
                string dest = Path.Combine(cartella, Path.GetFileName(dlg.FileName));
                Directory.CreateDirectory(cartella);
                // Full paths are compared ignoring case, so picking a file already in Immagini
                // skips copying it onto itself. Otherwise the copy overwrites any file there with
                // the same name.
                if (!string.Equals(Path.GetFullPath(dlg.FileName), Path.GetFullPath(dest), StringComparison.OrdinalIgnoreCase))
                    File.Copy(dlg.FileName, dest, true);
                // Only the file name is kept, so the image is found by name inside Immagini.
                tbImmagine.Text = Path.GetFileName(dest);
            }
        }

        private void OK_Button_Click(object sender, EventArgs e)
        {
            // A name of only spaces counts as empty, and the dialog stays open without touching
            // the link.
            if (tbNome.Text.Trim() == "")
            {
                MessageBox.Show(mNomeNullo, Text, MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            mLink.Nome = tbNome.Text.Trim();
            mLink.Descrizione = tbDescrizione.Text.Trim();
            mLink.Immagine = tbImmagine.Text.Trim();
            mLink.Link = tbLink.Text.Trim();
            // Setting DialogResult is what MyShowDialog returns to the caller.
            DialogResult = DialogResult.OK;
            Close();
        }

        public void UpdateLanguage(cLanguage Lang)
        {
            if (Lang.SetSection("fLinkDlg"))
            {
                mNomeNullo = Lang.CercaVoce("NomeNullo", mNomeNullo);
                mNuovoLink = Lang.CercaVoce("NuovoLink", mNuovoLink);
                mModificaLink = Lang.CercaVoce("ModificaLink", mModificaLink);
                foreach (Control c in new Control[] { lNome, lDescrizione, lImmagine, lLink })
                    c.Text = Lang.CercaVoce(c.Name, c.Text);
            }
            // The Cancel caption comes from the shared Generali section under the key bCancel.
            if (Lang.SetSection("Generali")) Cancel_Button.Text = Lang.CercaVoce("bCancel", Cancel_Button.Text);
        }
    }
}
