namespace BELREVEX.Sanktionslisten.HR.Plugin.Views {
    /// <summary>
    /// Base class for all Developer Express Dialog forms
    /// </summary>
    partial class __zz__DX_Dialog {

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private DevExpress.XtraBars.FormAssistant formAssistant;
        private DevExpress.LookAndFeel.DefaultLookAndFeel defaultLookAndFeel;
        private DevExpress.XtraEditors.SimpleButton dataUebergebenBtn;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing) {
            if(disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            this.formAssistant = new DevExpress.XtraBars.FormAssistant();
            this.defaultLookAndFeel = new DevExpress.LookAndFeel.DefaultLookAndFeel(this.components);
            this.dataUebergebenBtn = new DevExpress.XtraEditors.SimpleButton();
            this.SuspendLayout();
            //
            // defaultLookAndFeel
            //
            this.defaultLookAndFeel.LookAndFeel.SkinName = "DevExpress Dark Style";
            //
            // dataUebergebenBtn
            //
            this.dataUebergebenBtn.ImageOptions.SvgImage = global::BELREVEX.Sanktionslisten.HR.Plugin.Properties.Resources.copydatasource;
            this.dataUebergebenBtn.Location = new System.Drawing.Point(395, 94);
            this.dataUebergebenBtn.Name = "dataUebergebenBtn";
            this.dataUebergebenBtn.Size = new System.Drawing.Size(155, 91);
            this.dataUebergebenBtn.TabIndex = 0;
            this.dataUebergebenBtn.Text = "Übergabe aus Custom-HR";
            //
            // __zz__DX_Dialog
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(810, 452);
            this.Controls.Add(this.dataUebergebenBtn);
            this.Name = "__zz__DX_Dialog";
            this.Text = "__zz__DX_Dialog";
            this.ResumeLayout(false);
        }

        #endregion
    }
}
