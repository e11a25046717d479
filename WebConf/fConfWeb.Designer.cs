namespace WebConf
{
    partial class fConfWeb
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null)) components.Dispose();
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.gbSettings = new System.Windows.Forms.GroupBox();
            this.lRefresh = new System.Windows.Forms.Label();
            this.nudRefresh = new System.Windows.Forms.NumericUpDown();
            this.lShort = new System.Windows.Forms.Label();
            this.nudShort = new System.Windows.Forms.NumericUpDown();
            this.lLong = new System.Windows.Forms.Label();
            this.nudLong = new System.Windows.Forms.NumericUpDown();
            this.dgwLink = new System.Windows.Forms.DataGridView();
            this.colNome = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colDescrizione = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colLink = new System.Windows.Forms.DataGridViewTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)(this.nudRefresh)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudShort)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudLong)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dgwLink)).BeginInit();
            this.gbSettings.SuspendLayout();
            this.SuspendLayout();
            // gbSettings
            this.gbSettings.Location = new System.Drawing.Point(8, 60);
            this.gbSettings.Size = new System.Drawing.Size(655, 80);
            this.gbSettings.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.gbSettings.Text = "Impostazioni";
            this.gbSettings.Name = "gbSettings";
            this.gbSettings.Controls.AddRange(new System.Windows.Forms.Control[] { this.lRefresh, this.nudRefresh, this.lShort, this.nudShort, this.lLong, this.nudLong });
            // lRefresh
            this.lRefresh.AutoSize = true;
            this.lRefresh.Location = new System.Drawing.Point(10, 22);
            this.lRefresh.Text = "Aggiornamento pagina (s):";
            this.lRefresh.Name = "lRefresh";
            // nudRefresh
            this.nudRefresh.Location = new System.Drawing.Point(200, 20);
            this.nudRefresh.Size = new System.Drawing.Size(70, 20);
            this.nudRefresh.Minimum = 1;
            this.nudRefresh.Maximum = 3600;
            this.nudRefresh.Value = 30;
            this.nudRefresh.Name = "nudRefresh";
            // lShort
            this.lShort.AutoSize = true;
            this.lShort.Location = new System.Drawing.Point(10, 50);
            this.lShort.Text = "Attesa comandi brevi (s):";
            this.lShort.Name = "lShort";
            // nudShort
            this.nudShort.Location = new System.Drawing.Point(200, 48);
            this.nudShort.Size = new System.Drawing.Size(70, 20);
            this.nudShort.Minimum = 1;
            this.nudShort.Maximum = 600;
            this.nudShort.Value = 3;
            this.nudShort.Name = "nudShort";
            // lLong
            this.lLong.AutoSize = true;
            this.lLong.Location = new System.Drawing.Point(300, 50);
            this.lLong.Text = "Attesa comandi lunghi (s):";
            this.lLong.Name = "lLong";
            // nudLong
            this.nudLong.Location = new System.Drawing.Point(480, 48);
            this.nudLong.Size = new System.Drawing.Size(70, 20);
            this.nudLong.Minimum = 1;
            this.nudLong.Maximum = 600;
            this.nudLong.Value = 10;
            this.nudLong.Name = "nudLong";
            // dgwLink
            this.dgwLink.AllowUserToAddRows = false;
            this.dgwLink.AllowUserToDeleteRows = false;
            this.dgwLink.RowHeadersVisible = false;
            this.dgwLink.ReadOnly = true;
            this.dgwLink.MultiSelect = false;
            this.dgwLink.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgwLink.BackgroundColor = System.Drawing.Color.White;
            this.dgwLink.Location = new System.Drawing.Point(8, 148);
            this.dgwLink.Size = new System.Drawing.Size(655, 234);
            this.dgwLink.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.dgwLink.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] { this.colNome, this.colDescrizione, this.colLink });
            this.dgwLink.Name = "dgwLink";
            this.colNome.HeaderText = "Nome";
            this.colNome.Name = "colNome";
            this.colNome.Width = 150;
            this.colDescrizione.HeaderText = "Descrizione";
            this.colDescrizione.Name = "colDescrizione";
            this.colDescrizione.Width = 220;
            this.colLink.HeaderText = "Link";
            this.colLink.Name = "colLink";
            this.colLink.Width = 260;
            // fConfWeb
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(671, 408);
            this.Controls.Add(this.gbSettings);
            this.Controls.Add(this.dgwLink);
            this.CopiaVisible = true;
            this.MenuText = "Link";
            this.Name = "fConfWeb";
            this.Text = "Configurazione Web Server";
            ((System.ComponentModel.ISupportInitialize)(this.nudRefresh)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudShort)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudLong)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dgwLink)).EndInit();
            this.gbSettings.ResumeLayout(false);
            this.gbSettings.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        internal System.Windows.Forms.GroupBox gbSettings;
        internal System.Windows.Forms.Label lRefresh;
        internal System.Windows.Forms.NumericUpDown nudRefresh;
        internal System.Windows.Forms.Label lShort;
        internal System.Windows.Forms.NumericUpDown nudShort;
        internal System.Windows.Forms.Label lLong;
        internal System.Windows.Forms.NumericUpDown nudLong;
        internal System.Windows.Forms.DataGridView dgwLink;
        internal System.Windows.Forms.DataGridViewTextBoxColumn colNome;
        internal System.Windows.Forms.DataGridViewTextBoxColumn colDescrizione;
        internal System.Windows.Forms.DataGridViewTextBoxColumn colLink;
    }
}
