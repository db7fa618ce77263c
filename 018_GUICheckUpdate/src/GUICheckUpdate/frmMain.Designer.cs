namespace GUICheckUpdate
{
    partial class frmMain
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmMain));
            this.cmdUpdate = new System.Windows.Forms.Button();
            this.cmdQuit = new System.Windows.Forms.Button();
            this.lblCurrentVersion = new System.Windows.Forms.Label();
            this.lblLatestServicePack = new System.Windows.Forms.Label();
            this.lblCurrentVersionValue = new System.Windows.Forms.Label();
            this.lblLatestServicePackValue = new System.Windows.Forms.Label();
            this.cmdDownloadUpdate = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // cmdUpdate
            // 
            this.cmdUpdate.Location = new System.Drawing.Point(185, 87);
            this.cmdUpdate.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this.cmdUpdate.Name = "cmdUpdate";
            this.cmdUpdate.Size = new System.Drawing.Size(167, 47);
            this.cmdUpdate.TabIndex = 0;
            this.cmdUpdate.Text = "cmdUpdate";
            this.cmdUpdate.UseVisualStyleBackColor = true;
            this.cmdUpdate.Click += new System.EventHandler(this.cmdUpdate_Click);
            // 
            // cmdQuit
            // 
            this.cmdQuit.Location = new System.Drawing.Point(358, 87);
            this.cmdQuit.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this.cmdQuit.Name = "cmdQuit";
            this.cmdQuit.Size = new System.Drawing.Size(93, 47);
            this.cmdQuit.TabIndex = 1;
            this.cmdQuit.Text = "cmdQuit";
            this.cmdQuit.UseVisualStyleBackColor = true;
            this.cmdQuit.Click += new System.EventHandler(this.cmdQuit_Click);
            // 
            // lblCurrentVersion
            // 
            this.lblCurrentVersion.AutoSize = true;
            this.lblCurrentVersion.Location = new System.Drawing.Point(12, 9);
            this.lblCurrentVersion.Name = "lblCurrentVersion";
            this.lblCurrentVersion.Size = new System.Drawing.Size(103, 16);
            this.lblCurrentVersion.TabIndex = 2;
            this.lblCurrentVersion.Text = "Current Version:";
            // 
            // lblLatestServicePack
            // 
            this.lblLatestServicePack.AutoSize = true;
            this.lblLatestServicePack.Location = new System.Drawing.Point(12, 37);
            this.lblLatestServicePack.Name = "lblLatestServicePack";
            this.lblLatestServicePack.Size = new System.Drawing.Size(94, 16);
            this.lblLatestServicePack.TabIndex = 3;
            this.lblLatestServicePack.Text = "Latest Version:";
            // 
            // lblCurrentVersionValue
            // 
            this.lblCurrentVersionValue.AutoSize = true;
            this.lblCurrentVersionValue.Location = new System.Drawing.Point(125, 9);
            this.lblCurrentVersionValue.Name = "lblCurrentVersionValue";
            this.lblCurrentVersionValue.Size = new System.Drawing.Size(139, 16);
            this.lblCurrentVersionValue.TabIndex = 4;
            this.lblCurrentVersionValue.Text = "lblCurrentVersionValue";
            // 
            // lblLatestServicePackValue
            // 
            this.lblLatestServicePackValue.AutoSize = true;
            this.lblLatestServicePackValue.Location = new System.Drawing.Point(125, 37);
            this.lblLatestServicePackValue.Name = "lblLatestServicePackValue";
            this.lblLatestServicePackValue.Size = new System.Drawing.Size(155, 16);
            this.lblLatestServicePackValue.TabIndex = 5;
            this.lblLatestServicePackValue.Text = "lblLatestServicePackValue";
            // 
            // cmdDownloadUpdate
            // 
            this.cmdDownloadUpdate.Location = new System.Drawing.Point(12, 87);
            this.cmdDownloadUpdate.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this.cmdDownloadUpdate.Name = "cmdDownloadUpdate";
            this.cmdDownloadUpdate.Size = new System.Drawing.Size(167, 47);
            this.cmdDownloadUpdate.TabIndex = 6;
            this.cmdDownloadUpdate.Text = "Rechercher mise à jour sur serveur Torvozo";
            this.cmdDownloadUpdate.UseVisualStyleBackColor = true;
            this.cmdDownloadUpdate.Visible = false;
            this.cmdDownloadUpdate.Click += new System.EventHandler(this.cmdDownloadUpdate_Click);
            // 
            // frmMain
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 16F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(463, 148);
            this.Controls.Add(this.cmdDownloadUpdate);
            this.Controls.Add(this.lblLatestServicePackValue);
            this.Controls.Add(this.lblCurrentVersionValue);
            this.Controls.Add(this.lblLatestServicePack);
            this.Controls.Add(this.lblCurrentVersion);
            this.Controls.Add(this.cmdQuit);
            this.Controls.Add(this.cmdUpdate);
            this.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this.MaximizeBox = false;
            this.Name = "frmMain";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "frmMain";
            this.Load += new System.EventHandler(this.frmMain_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Button cmdUpdate;
        private System.Windows.Forms.Button cmdQuit;
        private System.Windows.Forms.Label lblCurrentVersion;
        private System.Windows.Forms.Label lblLatestServicePack;
        private System.Windows.Forms.Label lblCurrentVersionValue;
        private System.Windows.Forms.Label lblLatestServicePackValue;
        private System.Windows.Forms.Button cmdDownloadUpdate;
    }
}
