namespace PayMaster
{
    partial class PayMaster
    {
        /// <summary>
        /// 必要なデザイナー変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージ リソースが破棄される場合 true、破棄されない場合は false です。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows フォーム デザイナーで生成されたコード

        private void InitializeComponent()
        {
            this.btn_SalesInput = new System.Windows.Forms.Button();
            this.btn_PaymentDiff = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // btn_SalesInput
            // 
            this.btn_SalesInput.Location = new System.Drawing.Point(12, 12);
            this.btn_SalesInput.Name = "btn_SalesInput";
            this.btn_SalesInput.Size = new System.Drawing.Size(160, 36);
            this.btn_SalesInput.TabIndex = 0;
            this.btn_SalesInput.Text = "売上入力";
            this.btn_SalesInput.UseVisualStyleBackColor = true;
            this.btn_SalesInput.Click += new System.EventHandler(this.btn_SalesInput_Click);
            // 
            // btn_PaymentDiff
            // 
            this.btn_PaymentDiff.Location = new System.Drawing.Point(12, 54);
            this.btn_PaymentDiff.Name = "btn_PaymentDiff";
            this.btn_PaymentDiff.Size = new System.Drawing.Size(160, 36);
            this.btn_PaymentDiff.TabIndex = 1;
            this.btn_PaymentDiff.Text = "入金金額突合せ";
            this.btn_PaymentDiff.UseVisualStyleBackColor = true;
            this.btn_PaymentDiff.Click += new System.EventHandler(this.btn_PaymentDiff_Click);
            // 
            // PayMaster
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.LightBlue;
            this.ClientSize = new System.Drawing.Size(184, 102);
            this.Controls.Add(this.btn_SalesInput);
            this.Controls.Add(this.btn_PaymentDiff);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.Name = "PayMaster";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "PayMaster";
            this.Load += new System.EventHandler(this.PayMaster_Load);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Button btn_SalesInput;
        private System.Windows.Forms.Button btn_PaymentDiff;
    }
}
