namespace Fendezo32RS
{
    partial class FMain
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FMain));
            this.statusStrip = new System.Windows.Forms.StatusStrip();
            this.btnExport = new System.Windows.Forms.Button();
            this.imageListButtons = new System.Windows.Forms.ImageList(this.components);
            this.btnSendAttached = new System.Windows.Forms.Button();
            this.lbxFailoTipas = new System.Windows.Forms.ListBox();
            this.label1 = new System.Windows.Forms.Label();
            this.btnPrint = new System.Windows.Forms.Button();
            this.btnClose = new System.Windows.Forms.Button();
            this.btnRefresh = new System.Windows.Forms.Button();
            this.btnPageSetup = new System.Windows.Forms.Button();
            this.btnPrintQuick = new System.Windows.Forms.Button();
            this.toolTip = new System.Windows.Forms.ToolTip(this.components);
            this.btnLaikinasKopijuotiParametrus = new System.Windows.Forms.Button();
            this.lblVersija = new System.Windows.Forms.Label();
            this.viewerInstance = new Microsoft.Reporting.WinForms.ReportViewer();
            this.SuspendLayout();
            // 
            // statusStrip
            // 
            this.statusStrip.Location = new System.Drawing.Point(0, 593);
            this.statusStrip.Name = "statusStrip";
            this.statusStrip.Size = new System.Drawing.Size(784, 22);
            this.statusStrip.TabIndex = 2;
            this.statusStrip.Text = "statusStrip1";
            // 
            // btnExport
            // 
            this.btnExport.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnExport.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnExport.ImageKey = "SaveAsDocumentHS.png";
            this.btnExport.ImageList = this.imageListButtons;
            this.btnExport.Location = new System.Drawing.Point(653, 111);
            this.btnExport.Name = "btnExport";
            this.btnExport.Size = new System.Drawing.Size(124, 41);
            this.btnExport.TabIndex = 4;
            this.btnExport.Text = "Eksportuoti";
            this.btnExport.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.toolTip.SetToolTip(this.btnExport, "Eksportuoti/išsaugoti ataskaitą kaip failą");
            this.btnExport.UseVisualStyleBackColor = true;
            this.btnExport.Click += new System.EventHandler(this.btnExport_Click);
            // 
            // imageListButtons
            // 
            this.imageListButtons.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageListButtons.ImageStream")));
            this.imageListButtons.TransparentColor = System.Drawing.Color.Transparent;
            this.imageListButtons.Images.SetKeyName(0, "Exit.png");
            this.imageListButtons.Images.SetKeyName(1, "NewMessageHS.png");
            this.imageListButtons.Images.SetKeyName(2, "PrintHS.png");
            this.imageListButtons.Images.SetKeyName(3, "PrintQuickHS.png");
            this.imageListButtons.Images.SetKeyName(4, "PrintSetupHS.png");
            this.imageListButtons.Images.SetKeyName(5, "RefreshDocViewHS.png");
            this.imageListButtons.Images.SetKeyName(6, "SaveAsDocumentHS.png");
            // 
            // btnSendAttached
            // 
            this.btnSendAttached.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnSendAttached.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnSendAttached.ImageKey = "NewMessageHS.png";
            this.btnSendAttached.ImageList = this.imageListButtons;
            this.btnSendAttached.Location = new System.Drawing.Point(653, 158);
            this.btnSendAttached.Name = "btnSendAttached";
            this.btnSendAttached.Size = new System.Drawing.Size(124, 41);
            this.btnSendAttached.TabIndex = 5;
            this.btnSendAttached.Text = "Siųsti el. paštu";
            this.btnSendAttached.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.toolTip.SetToolTip(this.btnSendAttached, "Eksportuoti failą ir siųsti jį prikabintą el. paštu");
            this.btnSendAttached.UseVisualStyleBackColor = true;
            this.btnSendAttached.Click += new System.EventHandler(this.btnSendAttached_Click);
            // 
            // lbxFailoTipas
            // 
            this.lbxFailoTipas.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.lbxFailoTipas.FormattingEnabled = true;
            this.lbxFailoTipas.Location = new System.Drawing.Point(653, 36);
            this.lbxFailoTipas.Name = "lbxFailoTipas";
            this.lbxFailoTipas.Size = new System.Drawing.Size(124, 69);
            this.lbxFailoTipas.TabIndex = 7;
            this.lbxFailoTipas.SelectedValueChanged += new System.EventHandler(this.lbxFailoTipas_SelectedValueChanged);
            // 
            // label1
            // 
            this.label1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(650, 20);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(81, 13);
            this.label1.TabIndex = 8;
            this.label1.Text = "Eksp. failo tipas";
            this.label1.Click += new System.EventHandler(this.label1_Click);
            // 
            // btnPrint
            // 
            this.btnPrint.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnPrint.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnPrint.ImageKey = "PrintHS.png";
            this.btnPrint.ImageList = this.imageListButtons;
            this.btnPrint.Location = new System.Drawing.Point(653, 331);
            this.btnPrint.Name = "btnPrint";
            this.btnPrint.Size = new System.Drawing.Size(124, 41);
            this.btnPrint.TabIndex = 9;
            this.btnPrint.Text = "Spausdinti";
            this.btnPrint.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.toolTip.SetToolTip(this.btnPrint, "Spausdinti (pasirenkant spausdintuvą)");
            this.btnPrint.UseVisualStyleBackColor = true;
            this.btnPrint.Click += new System.EventHandler(this.btnPrint_Click);
            // 
            // btnClose
            // 
            this.btnClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnClose.ImageKey = "Exit.png";
            this.btnClose.ImageList = this.imageListButtons;
            this.btnClose.Location = new System.Drawing.Point(653, 542);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(124, 41);
            this.btnClose.TabIndex = 10;
            this.btnClose.Text = "Uždaryti";
            this.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.toolTip.SetToolTip(this.btnClose, "Uždaryti programos langą");
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // btnRefresh
            // 
            this.btnRefresh.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnRefresh.ImageKey = "RefreshDocViewHS.png";
            this.btnRefresh.ImageList = this.imageListButtons;
            this.btnRefresh.Location = new System.Drawing.Point(653, 495);
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.Size = new System.Drawing.Size(124, 41);
            this.btnRefresh.TabIndex = 11;
            this.btnRefresh.Text = "Atnaujinti";
            this.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.toolTip.SetToolTip(this.btnRefresh, "Inicijuoti ataskaitos ir duomenų atnaujinimą");
            this.btnRefresh.UseVisualStyleBackColor = true;
            this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);
            // 
            // btnPageSetup
            // 
            this.btnPageSetup.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnPageSetup.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnPageSetup.ImageKey = "PrintSetupHS.png";
            this.btnPageSetup.ImageList = this.imageListButtons;
            this.btnPageSetup.Location = new System.Drawing.Point(653, 237);
            this.btnPageSetup.Name = "btnPageSetup";
            this.btnPageSetup.Size = new System.Drawing.Size(124, 41);
            this.btnPageSetup.TabIndex = 12;
            this.btnPageSetup.Text = "Puslapio parametrai";
            this.btnPageSetup.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.toolTip.SetToolTip(this.btnPageSetup, "Koreguoti puslapio parametrus");
            this.btnPageSetup.UseVisualStyleBackColor = true;
            this.btnPageSetup.Click += new System.EventHandler(this.btnPageSetup_Click);
            // 
            // btnPrintQuick
            // 
            this.btnPrintQuick.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnPrintQuick.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnPrintQuick.ImageKey = "PrintQuickHS.png";
            this.btnPrintQuick.ImageList = this.imageListButtons;
            this.btnPrintQuick.Location = new System.Drawing.Point(653, 284);
            this.btnPrintQuick.Name = "btnPrintQuick";
            this.btnPrintQuick.Size = new System.Drawing.Size(124, 41);
            this.btnPrintQuick.TabIndex = 13;
            this.btnPrintQuick.Text = "Spausdinti (greitai)";
            this.btnPrintQuick.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.toolTip.SetToolTip(this.btnPrintQuick, "Spausdinti pagrindiniu spausdintuvu");
            this.btnPrintQuick.UseVisualStyleBackColor = true;
            this.btnPrintQuick.Click += new System.EventHandler(this.btnPrintQuick_Click);
            // 
            // btnLaikinasKopijuotiParametrus
            // 
            this.btnLaikinasKopijuotiParametrus.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnLaikinasKopijuotiParametrus.BackColor = System.Drawing.Color.Salmon;
            this.btnLaikinasKopijuotiParametrus.Location = new System.Drawing.Point(670, 378);
            this.btnLaikinasKopijuotiParametrus.Name = "btnLaikinasKopijuotiParametrus";
            this.btnLaikinasKopijuotiParametrus.Size = new System.Drawing.Size(92, 77);
            this.btnLaikinasKopijuotiParametrus.TabIndex = 14;
            this.btnLaikinasKopijuotiParametrus.Text = "Testavimas kopijuoti paleidimo parametrus";
            this.btnLaikinasKopijuotiParametrus.UseVisualStyleBackColor = false;
            this.btnLaikinasKopijuotiParametrus.Visible = false;
            this.btnLaikinasKopijuotiParametrus.Click += new System.EventHandler(this.btnLaikinasKopijuotiParametrus_Click);
            // 
            // lblVersija
            // 
            this.lblVersija.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.lblVersija.Font = new System.Drawing.Font("Microsoft Sans Serif", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(186)));
            this.lblVersija.Location = new System.Drawing.Point(653, 1);
            this.lblVersija.Name = "lblVersija";
            this.lblVersija.Size = new System.Drawing.Size(124, 14);
            this.lblVersija.TabIndex = 15;
            this.lblVersija.Text = "v1.0.0.0";
            this.lblVersija.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // viewerInstance
            // 
            this.viewerInstance.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.viewerInstance.Location = new System.Drawing.Point(0, 1);
            this.viewerInstance.Name = "viewerInstance";
            this.viewerInstance.PageCountMode = Microsoft.Reporting.WinForms.PageCountMode.Estimate;
            this.viewerInstance.ShowBackButton = false;
            this.viewerInstance.ShowExportButton = false;
            this.viewerInstance.ShowPrintButton = false;
            this.viewerInstance.Size = new System.Drawing.Size(644, 590);
            this.viewerInstance.TabIndex = 3;
            this.viewerInstance.RenderingBegin += new System.ComponentModel.CancelEventHandler(this.viewerInstance_RenderingBegin);
            // 
            // FMain
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(784, 615);
            this.Controls.Add(this.viewerInstance);
            this.Controls.Add(this.lblVersija);
            this.Controls.Add(this.btnLaikinasKopijuotiParametrus);
            this.Controls.Add(this.btnPrintQuick);
            this.Controls.Add(this.btnPageSetup);
            this.Controls.Add(this.btnRefresh);
            this.Controls.Add(this.btnClose);
            this.Controls.Add(this.btnPrint);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.lbxFailoTipas);
            this.Controls.Add(this.btnSendAttached);
            this.Controls.Add(this.btnExport);
            this.Controls.Add(this.statusStrip);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "FMain";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Fendezo - ataskaitos";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.Activated += new System.EventHandler(this.FMain_Activated);
            this.Load += new System.EventHandler(this.FMain_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.StatusStrip statusStrip;
        private System.Windows.Forms.Button btnExport;
        private Microsoft.Reporting.WinForms.ReportViewer viewerInstance;
        private System.Windows.Forms.Button btnSendAttached;
        private System.Windows.Forms.ListBox lbxFailoTipas;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Button btnPrint;
        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.Button btnRefresh;
        private System.Windows.Forms.Button btnPageSetup;
        private System.Windows.Forms.Button btnPrintQuick;
        private System.Windows.Forms.ImageList imageListButtons;
        private System.Windows.Forms.ToolTip toolTip;
        private System.Windows.Forms.Button btnLaikinasKopijuotiParametrus;
        private System.Windows.Forms.Label lblVersija;
    }
}
