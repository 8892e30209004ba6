namespace Rendalor.TestLibrary.BenchtopVNACommonTestLibrary
{
    partial class ActivityLog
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
            this.txtActivity = new System.Windows.Forms.TextBox();
            this.SuspendLayout();
            // 
            // txtActivity
            // 
            this.txtActivity.Dock = System.Windows.Forms.DockStyle.Fill;
            this.txtActivity.Location = new System.Drawing.Point(0, 0);
            this.txtActivity.Multiline = true;
            this.txtActivity.Name = "txtActivity";
            this.txtActivity.ReadOnly = true;
            this.txtActivity.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.txtActivity.Size = new System.Drawing.Size(584, 361);
            this.txtActivity.TabIndex = 0;
            // 
            // ActivityLog
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(584, 361);
            this.Controls.Add(this.txtActivity);
            this.Name = "ActivityLog";
            this.Text = "Activity Log";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        internal System.Windows.Forms.TextBox txtActivity;
    }
}
