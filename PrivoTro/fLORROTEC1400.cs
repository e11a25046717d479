/*
 * Shows the LORROTEC1400 device window and ties its export controls to the driver's parser. Browse
 * takes a name from a save dialog and calls DoWork(true). Toggling Export calls DoWork(false),
 * which sets or clears the parser's ExportFileName to match the checkbox. Closing calls Destroy,
 * whose uncheck reaches DoWork while _unloading is set and clears the export. While exporting,
 * ImageAnimator, OnFrameChanged and OnPaint draw an animated icon over the export group.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.IO.Ports;
using System.Diagnostics;

using CALRAVEL.Nodes.Devices;
using CALRAVEL.Nodes.Vars;
using CALRAVEL.Nodes.Tasks;
using CALRAVEL.Exceptions;


using Peldedor.Adranon.ValueTypes;
using Peldedor.Calcara.Attributes;
using Peldedor.Calcara.Threading.Tasks;
using Peldedor.Calcara.Threading.Timers;

using Peldedor.Galvalia;
using Peldedor.Galvalia.NetTrace;


using CALRAVEL.Nodes.Drivers;
using CALRAVEL.VarUtils;

using PrivoTro.NodesLORROTEC.DriversLORROTEC;


namespace PrivoTro {
    /// <summary>
    /// Device window for the LORROTEC1400. It lets the operator choose an export text file and switch
    /// the driver parser's export on or off.
    /// </summary>
    public class fLORROTEC1400 : DeviceWindow {
        /// <summary>
        /// Empty means no file has been chosen, which keeps Export disabled and Browse enabled.
        /// </summary>
        private string _filename = "";
        /// <summary>
        /// Set only by Destroy. After that, DoWork only clears the parser's export name and disables
        /// the export controls, and the frame and paint handlers stop drawing the indicator.
        /// </summary>
        private bool _unloading = false;

        Bitmap animatedImage = Properties.Resources.FILECOPY_16;
        /// <summary>
        /// Keeps AnimateImage from registering OnFrameChanged with ImageAnimator more than once.
        /// </summary>
        bool currentlyAnimating = false;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.GroupBox grpDataExport;
        private System.Windows.Forms.PictureBox pctDevice;
        private System.Windows.Forms.Button button1;
        private System.Windows.Forms.TextBox txtFilename;
        private System.Windows.Forms.Button btnBrowse;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.CheckBox chkExport;
        private System.Windows.Forms.ImageList ils32;

        public fLORROTEC1400() {
            InitializeComponent();
        }

        private void fLORROTEC1400_Load(object sender, EventArgs e) {

            this.Text = "CALRAVEL Driver for LORROTEC1400";


            lblHeader.Text = "LORROTEC1400";

            // Export stays off until Browse gives a file name.
            chkExport.Enabled = false;
            btnBrowse.Enabled = true;

        }


        /// <summary>
        /// Closes the user did not start go straight to Destroy. A user close during export asks
        /// first: Cancel keeps the window and the export open.
        /// </summary>
        private void fLORROTEC1400_FormClosing(object sender, ref FormClosingEventArgs e) {
            if (e.CloseReason != CloseReason.UserClosing) {
                Destroy(); return;
            }

            if (chkExport.Checked) {
                if (MessageBox.Show("The data export will be stopped", this.Text + " closing", MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
                                                                                                   == System.Windows.Forms.DialogResult.Cancel) {
                    e.Cancel = true;
                    return;
                }
                Destroy();
            }
            else {
                Destroy();
            }
        }

        /// <summary>
        /// A cancelled dialog leaves FileName empty, and DoWork then disables Export and keeps
        /// Browse enabled. A chosen name goes with killfile true, so any existing file of that name
        /// is deleted.
        /// </summary>
        private void btnBrowse_Click(object sender, EventArgs e) {
            try {
                SaveFileDialog dialog = new SaveFileDialog();            

            
                dialog.Filter = "text file|*.txt";
     
                dialog.Title = "Export to text file";
                dialog.ShowDialog();

                _filename = dialog.FileName;

                DoWork(true);
            }
            catch (CALRAVELException exc) {
                Tracer.Trace(DriverTag.LORROTEC1400Driver, System.Diagnostics.TraceLevel.Error, exc.Message);
                MessageBox.Show(exc.Message, this.Text + " error", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
            catch (Exception exc) {
                Tracer.Trace(DriverTag.LORROTEC1400Driver, System.Diagnostics.TraceLevel.Error, exc.Message);
                MessageBox.Show(exc.Message, this.Text + " error", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
            finally {

            }      
        }

        /// <summary>
        /// Passes false, so toggling never deletes the file. Destroy's uncheck also lands here.
        /// </summary>
        private void chkExport_CheckedChanged(object sender, EventArgs e) {
            try {
                DoWork(false);

            }
            catch (CALRAVELException exc) {
                Tracer.Trace(DriverTag.LORROTEC1400Driver, System.Diagnostics.TraceLevel.Error, exc.Message);
                MessageBox.Show(exc.Message, this.Text + " error", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
            catch (Exception exc) {
                Tracer.Trace(DriverTag.LORROTEC1400Driver, System.Diagnostics.TraceLevel.Error, exc.Message);
                MessageBox.Show(exc.Message, this.Text + " error", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
            finally {

            }        
        }



        /// <summary>
        /// Every key is marked handled, so the name can come only from the dialog.
        /// </summary>
        private void txtFilename_KeyPress(object sender, KeyPressEventArgs e) {
            e.Handled = true;     
        }




        /// <summary>
        /// Example: Browse picks out.txt while Export is unchecked, so ExportFileName becomes
        /// empty, Export is enabled and Browse is disabled. Checking Export then sets
        /// ExportFileName to out.txt and starts the icon.
        /// </summary>
        private void DoWork(bool killfile) {
            // After Destroy, export is cleared and both controls are locked, whatever the file or
            // checkbox.
            if (_unloading) {
                 ((DriverLORROTEC)_device.Parent.Parent.Driver).Parser1400.ExportFileName = string.Empty;
                 chkExport.Enabled = false;    
                 btnBrowse.Enabled = false;
                 return;
            }

            // The driver sits two levels above the device's parent, and the cast assumes it is a
            // DriverLORROTEC.
            DriverLORROTEC driver = (DriverLORROTEC)_device.Parent.Parent.Driver;

            bool fileValid = !(_filename.Length == 0);

            if (killfile) {
                if (fileValid) {
                   if (System.IO.File.Exists(_filename))
                       System.IO.File.Delete(_filename);
                }
            }
            
            txtFilename.Text = _filename;

            if (chkExport.Checked) {
                driver.Parser1400.ExportFileName = _filename;
            }
            else {
                driver.Parser1400.ExportFileName = string.Empty;
            }

            // Browse stays disabled for as long as _filename is non-empty.
            chkExport.Enabled = fileValid;    
            btnBrowse.Enabled = !fileValid;    

            AnimateImage();
        }


        /// <summary>
        /// _unloading is set before the uncheck, so the CheckedChanged it raises takes DoWork's
        /// unloading branch. If Export was already unchecked, no event fires.
        /// </summary>
        private void Destroy() {
            _unloading = true;


            chkExport.Checked = false;
        }




        #region Animation

        /// <summary>
        /// When unchecked, Invalidate repaints the form and OnPaint skips the icon, which clears
        /// the last frame.
        /// </summary>
        public void AnimateImage() {
            if (chkExport.Checked) {
                if (!currentlyAnimating) {
                     // Begin the animation only once.
                    ImageAnimator.Animate(animatedImage, this.OnFrameChanged);
                    currentlyAnimating = true;
                }
            }
            else {
                this.Invalidate();      //  questo forza il repaint

            }
        }
 

        /// <summary>
        /// Called by ImageAnimator on each frame change; it only asks for a repaint, and OnPaint
        /// draws the frame.
        /// </summary>
        private void OnFrameChanged(object o, EventArgs e) {
            if (chkExport.Checked && !_unloading)
                 //In the OnFrameChanged event handler 
                //the Invalidate method is called instead of the Refresh method 
                // to avoid updating between the beginning and end of drawing.
                this.Invalidate();
        }


        /// <summary>
        /// Draws the frame 10 pixels right of and below the group box's top-left corner, in form
        /// coordinates. Once the animation is registered, AnimateImage does nothing here.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e) {
            if (chkExport.Checked & !_unloading) {
                AnimateImage();
 
		        // Add this line in the OnPaint event handler to ensure the animation continues.
		        ImageAnimator.UpdateFrames();

                // Draw the next frame in the animation.
                e.Graphics.DrawImage(this.animatedImage, new Point(this.grpDataExport.Left + 10, this.grpDataExport.Top + 10));
            }
        }
        #endregion


        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// pctHeader and lblHeader are inherited from DeviceWindow. Each SetChildIndex to 0 moves a
        /// control to the front, so pctDevice ends up frontmost.
        /// </summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(fLORROTEC1400));
            this.grpDataExport = new System.Windows.Forms.GroupBox();
            this.chkExport = new System.Windows.Forms.CheckBox();
            this.label1 = new System.Windows.Forms.Label();
            this.btnBrowse = new System.Windows.Forms.Button();
            this.txtFilename = new System.Windows.Forms.TextBox();
            this.pctDevice = new System.Windows.Forms.PictureBox();
            this.button1 = new System.Windows.Forms.Button();
            this.ils32 = new System.Windows.Forms.ImageList(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.pctHeader)).BeginInit();
            this.grpDataExport.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pctDevice)).BeginInit();
            this.SuspendLayout();
            // 
            // grpDataExport
            // 
            this.grpDataExport.BackColor = System.Drawing.Color.Transparent;
            this.grpDataExport.Controls.Add(this.chkExport);
            this.grpDataExport.Controls.Add(this.label1);
            this.grpDataExport.Controls.Add(this.btnBrowse);
            this.grpDataExport.Controls.Add(this.txtFilename);
            this.grpDataExport.Location = new System.Drawing.Point(164, 193);
            this.grpDataExport.Name = "grpDataExport";
            this.grpDataExport.Size = new System.Drawing.Size(385, 113);
            this.grpDataExport.TabIndex = 3;
            this.grpDataExport.TabStop = false;
            this.grpDataExport.Text = "Data export";
            // 
            // chkExport
            // 
            this.chkExport.Appearance = System.Windows.Forms.Appearance.Button;
            this.chkExport.AutoSize = true;
            this.chkExport.BackColor = System.Drawing.SystemColors.Control;
            this.chkExport.Location = new System.Drawing.Point(288, 56);
            this.chkExport.Name = "chkExport";
            this.chkExport.Size = new System.Drawing.Size(54, 23);
            this.chkExport.TabIndex = 7;
            this.chkExport.Text = "Export";
            this.chkExport.UseVisualStyleBackColor = false;
            this.chkExport.CheckedChanged += new System.EventHandler(this.chkExport_CheckedChanged);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(6, 70);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(92, 13);
            this.label1.TabIndex = 7;
            this.label1.Text = "Output text file";
            // 
            // btnBrowse
            // 
            this.btnBrowse.BackColor = System.Drawing.SystemColors.Control;
            this.btnBrowse.Location = new System.Drawing.Point(348, 87);
            this.btnBrowse.Name = "btnBrowse";
            this.btnBrowse.Size = new System.Drawing.Size(31, 20);
            this.btnBrowse.TabIndex = 6;
            this.btnBrowse.Text = "...";
            this.btnBrowse.UseVisualStyleBackColor = false;
            this.btnBrowse.Click += new System.EventHandler(this.btnBrowse_Click);
            // 
            // txtFilename
            // 
            this.txtFilename.Location = new System.Drawing.Point(6, 86);
            this.txtFilename.Name = "txtFilename";
            this.txtFilename.Size = new System.Drawing.Size(336, 21);
            this.txtFilename.TabIndex = 0;
            this.txtFilename.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtFilename_KeyPress);
            // 
            // pctDevice
            // 
            this.pctDevice.Image = Properties.Resources.Analiz_1400_2;
            this.pctDevice.Location = new System.Drawing.Point(368, 21);
            this.pctDevice.Name = "pctDevice";
            this.pctDevice.Size = new System.Drawing.Size(138, 168);
            this.pctDevice.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.pctDevice.TabIndex = 5;
            this.pctDevice.TabStop = false;
            // 
            // button1
            // 
            this.button1.Location = new System.Drawing.Point(61, 48);
            this.button1.Name = "button1";
            this.button1.Size = new System.Drawing.Size(75, 23);
            this.button1.TabIndex = 1;
            this.button1.Text = "button1";
            this.button1.UseVisualStyleBackColor = true;
            // 
            // ils32
            // 
            this.ils32.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ils32.ImageStream")));
            this.ils32.TransparentColor = System.Drawing.Color.Transparent;
            this.ils32.Images.SetKeyName(0, "Net0-256.ico");
            this.ils32.Images.SetKeyName(1, "Net5-256.ico");
            this.ils32.Images.SetKeyName(2, "Net1-256.ico");
            this.ils32.Images.SetKeyName(3, "Net2-256.ico");
            this.ils32.Images.SetKeyName(4, "Net3-256.ico");
            this.ils32.Images.SetKeyName(5, "Net4-256.ico");
            // 
            // fLORROTEC1400
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(553, 318);
            this.Controls.Add(this.pctDevice);
            this.Controls.Add(this.grpDataExport);
            this.Name = "fLORROTEC1400";
            this.Text = "fLORROTEC1400";
            this.FormClosing += new CALRAVEL.Nodes.Devices.DeviceWindow.FormClosingEventHandler(this.fLORROTEC1400_FormClosing);
            this.Load += new System.EventHandler(this.fLORROTEC1400_Load);
            this.Controls.SetChildIndex(this.pctHeader, 0);
            this.Controls.SetChildIndex(this.lblHeader, 0);
            this.Controls.SetChildIndex(this.grpDataExport, 0);
            this.Controls.SetChildIndex(this.pctDevice, 0);
            ((System.ComponentModel.ISupportInitialize)(this.pctHeader)).EndInit();
            this.grpDataExport.ResumeLayout(false);
            this.grpDataExport.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pctDevice)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
