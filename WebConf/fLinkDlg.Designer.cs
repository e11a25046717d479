namespace WebConf
{
    partial class fLinkDlg
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null)) components.Dispose();
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.lNome = new System.Windows.Forms.Label();
            this.tbNome = new System.Windows.Forms.TextBox();
            this.lDescrizione = new System.Windows.Forms.Label();
            this.tbDescrizione = new System.Windows.Forms.TextBox();
            this.lImmagine = new System.Windows.Forms.Label();
            this.tbImmagine = new System.Windows.Forms.TextBox();
            this.lLink = new System.Windows.Forms.Label();
            this.tbLink = new System.Windows.Forms.TextBox();
            this.bSfoglia = new System.Windows.Forms.Button();
            this.OK_Button = new System.Windows.Forms.Button();
            this.Cancel_Button = new System.Windows.Forms.Button();
            this.SuspendLayout();
            this.lNome.AutoSize = true;
            this.lNome.Location = new System.Drawing.Point(10, 15);
            this.lNome.Text = "Nome:";
            this.lNome.Name = "lNome";
            this.tbNome.Location = new System.Drawing.Point(100, 12);
            this.tbNome.Size = new System.Drawing.Size(290, 20);
            this.tbNome.MaxLength = 100;
            this.tbNome.Name = "tbNome";
            this.lDescrizione.AutoSize = true;
            this.lDescrizione.Location = new System.Drawing.Point(10, 43);
            this.lDescrizione.Text = "Descrizione:";
            this.lDescrizione.Name = "lDescrizione";
            this.tbDescrizione.Location = new System.Drawing.Point(100, 40);
            this.tbDescrizione.Size = new System.Drawing.Size(290, 20);
            this.tbDescrizione.MaxLength = 200;
            this.tbDescrizione.Name = "tbDescrizione";
            this.lImmagine.AutoSize = true;
            this.lImmagine.Location = new System.Drawing.Point(10, 71);
            this.lImmagine.Text = "Immagine:";
            this.lImmagine.Name = "lImmagine";
            this.tbImmagine.Location = new System.Drawing.Point(100, 68);
            this.tbImmagine.Size = new System.Drawing.Size(250, 20);
            this.tbImmagine.MaxLength = 500;
            this.tbImmagine.Name = "tbImmagine";
            this.lLink.AutoSize = true;
            this.lLink.Location = new System.Drawing.Point(10, 99);
            this.lLink.Text = "Link:";
            this.lLink.Name = "lLink";
            this.tbLink.Location = new System.Drawing.Point(100, 96);
            this.tbLink.Size = new System.Drawing.Size(290, 20);
            this.tbLink.MaxLength = 200;
            this.tbLink.Name = "tbLink";
            this.tbImmagine.ReadOnly = true;
            this.bSfoglia.Location = new System.Drawing.Point(356, 66);
            this.bSfoglia.Size = new System.Drawing.Size(34, 23);
            this.bSfoglia.Text = "...";
            this.bSfoglia.Name = "bSfoglia";
            this.OK_Button.Location = new System.Drawing.Point(234, 130);
            this.OK_Button.Size = new System.Drawing.Size(75, 23);
            this.OK_Button.Text = "OK";
            this.OK_Button.Name = "OK_Button";
            this.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.Cancel_Button.Location = new System.Drawing.Point(315, 130);
            this.Cancel_Button.Size = new System.Drawing.Size(75, 23);
            this.Cancel_Button.Text = "Annulla";
            this.Cancel_Button.Name = "Cancel_Button";
            this.AcceptButton = this.OK_Button;
            this.CancelButton = this.Cancel_Button;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(400, 165);
            this.Controls.AddRange(new System.Windows.Forms.Control[] { this.lNome, this.tbNome, this.lDescrizione, this.tbDescrizione, this.lImmagine, this.tbImmagine, this.lLink, this.tbLink, this.bSfoglia, this.OK_Button, this.Cancel_Button });
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Name = "fLinkDlg";
            this.Text = "Link";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        internal System.Windows.Forms.Label lNome;
        internal System.Windows.Forms.TextBox tbNome;
        internal System.Windows.Forms.Label lDescrizione;
        internal System.Windows.Forms.TextBox tbDescrizione;
        internal System.Windows.Forms.Label lImmagine;
        internal System.Windows.Forms.TextBox tbImmagine;
        internal System.Windows.Forms.Label lLink;
        internal System.Windows.Forms.TextBox tbLink;
        internal System.Windows.Forms.Button bSfoglia;
        internal System.Windows.Forms.Button OK_Button;
        internal System.Windows.Forms.Button Cancel_Button;
    }
}
