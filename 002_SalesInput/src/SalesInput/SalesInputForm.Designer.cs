namespace SalesInput
{
    partial class SalesInputForm
    {
        #region フィールド
        /// <summary>
        /// 伝票番号（新規登録時は未採番の 0）
        /// </summary>
        private int _SlipNum = 0;

        /// <summary>
        /// 画面タイプ（新規登録／更新登録）
        /// </summary>
        private SalesInputFormType _type = SalesInputFormType.SalesInputFormType_Insert;

        /// <summary>
        /// true の場合、終了確認を行わずに画面を閉じる
        /// </summary>
        private bool _isClose = false;

        /// <summary>
        /// true の間だけ、為替レートを単価に適用する
        /// </summary>
        private bool _isRate = false;

        /// <summary>
        /// 見積番号・指示書番号の読込が完了している場合 true（変更箇所の色付けを行う）
        /// </summary>
        private bool _isInstructionsNumber = false;

        /// <summary>
        /// 読込んだ指示書番号データ（変更箇所の比較元）
        /// </summary>
        private DatType.InstructionsNumber.InstructionsNumberData _instructionsNumberData = null;

        /// <summary>
        /// 選択中の請求先の締日・回収条件・課税方法など
        /// </summary>
        private DatType.MasterCustomerReg.MasterCustomerRegData _MasterCustomerRegData = null;

        /// <summary>
        /// 納品書の送付先（請求先マスターの郵便番号・住所）
        /// </summary>
        private DatType.MasterCustomerReg.BillingMasterData _billingMasterData = null;

        /// <summary>
        /// 伝票日付時点の消費税
        /// </summary>
        private DatType.ConsumptionTaxTableData _consumptionTaxTableData = null;

        /// <summary>
        /// 明細データ（グリッドの行と同じ並び）
        /// </summary>
        private System.Collections.Generic.List<DatType.SalesInput.SalesInputData> _SalesListDatas = new System.Collections.Generic.List<DatType.SalesInput.SalesInputData>();

        /// <summary>
        /// 削除した明細データ
        /// </summary>
        private System.Collections.Generic.List<DatType.SalesInput.SalesInputData> _DeleteSalesListDatas = new System.Collections.Generic.List<DatType.SalesInput.SalesInputData>();

        /// <summary>
        /// 明細区分に仮に追加した Value の一覧
        /// </summary>
        private System.Collections.Generic.List<int> _ProvisionalIDList = new System.Collections.Generic.List<int>();

        /// <summary>
        /// 売上項目マスター（主キー 売上項目id で Find する）
        /// </summary>
        private System.Data.DataRowCollection _DetailDatas = null;

        /// <summary>
        /// 明細メニューでコピーした明細データ
        /// </summary>
        private DatType.SalesInput.SalesInputData _copySalesInputData = null;
        #endregion

        #region コンストラクタ
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public SalesInputForm()
        {
            InitializeComponent();
        }
        #endregion

        /// <summary>
        /// 必要なデザイナー変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        #region Windows フォーム デザイナーで生成されたコード

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            this.lbl_SlipNum = new System.Windows.Forms.Label();
            this.tbx_SlipNum = new System.Windows.Forms.TextBox();
            this.lbl_DocumentDate = new System.Windows.Forms.Label();
            this.dtp_DocumentDate = new CommonControlsLib.Controls.CustomDateTimePicker();
            this.lbl_Customer = new System.Windows.Forms.Label();
            this.tbx_CustomerCode = new System.Windows.Forms.TextBox();
            this.cmb_CustomerName = new CommonControlsLib.Controls.CustomComboBox();
            this.lbl_Billing = new System.Windows.Forms.Label();
            this.txb_Billing = new System.Windows.Forms.TextBox();
            this.cmb_Billing = new CommonControlsLib.Controls.CustomComboBox();
            this.lbl_BillingDate = new System.Windows.Forms.Label();
            this.dtp_BillingDate = new CommonControlsLib.Controls.CustomDateTimePicker();
            this.btn_CutoffDateAuto = new System.Windows.Forms.Button();
            this.lbl_DatePayment = new System.Windows.Forms.Label();
            this.dtp_DatePayment = new CommonControlsLib.Controls.CustomDateTimePicker();
            this.btn_DatePaymentAuto = new System.Windows.Forms.Button();
            this.lbl_Sales = new System.Windows.Forms.Label();
            this.cmb_Sales = new CommonControlsLib.Controls.CustomComboBox();
            this.lbl_TaxationMethod = new System.Windows.Forms.Label();
            this.cmb_TaxationMethod = new CommonControlsLib.Controls.CustomComboBox();
            this.lbl_TaxCategory = new System.Windows.Forms.Label();
            this.cmb_TaxCategory = new CommonControlsLib.Controls.CustomComboBox();
            this.lbl_Rate = new System.Windows.Forms.Label();
            this.tbx_Rate = new System.Windows.Forms.TextBox();
            this.btn_Rate = new System.Windows.Forms.Button();
            this.grb_RegistrationStatus = new System.Windows.Forms.GroupBox();
            this.rbt_Dummy = new System.Windows.Forms.RadioButton();
            this.rbt_Real = new System.Windows.Forms.RadioButton();
            this.sendStatusBox = new System.Windows.Forms.GroupBox();
            this.rbt_NotSend = new System.Windows.Forms.RadioButton();
            this.rbt_Send = new System.Windows.Forms.RadioButton();
            this.grb_BillingConfirm = new System.Windows.Forms.GroupBox();
            this.rdb_NotConfirm = new System.Windows.Forms.RadioButton();
            this.rdb_Confirm = new System.Windows.Forms.RadioButton();
            this.grb_Currency = new System.Windows.Forms.GroupBox();
            this.rbn_Dol = new System.Windows.Forms.RadioButton();
            this.rbn_En = new System.Windows.Forms.RadioButton();
            this.lbl_EstimateNum = new System.Windows.Forms.Label();
            this.tbx_EstimateNum = new System.Windows.Forms.TextBox();
            this.btn_EstimateNum = new System.Windows.Forms.Button();
            this.lbl_InstructionsNumber = new System.Windows.Forms.Label();
            this.lbx_InstructionsNumber = new System.Windows.Forms.TextBox();
            this.btn_InstructionsNumber = new System.Windows.Forms.Button();
            this.lbl_CostQuoteNo = new System.Windows.Forms.Label();
            this.txb_CostQuoteNo = new System.Windows.Forms.TextBox();
            this.lbl_ProcessMemo = new System.Windows.Forms.Label();
            this.txb_ProcessMemo = new System.Windows.Forms.TextBox();
            this.grid = new System.Windows.Forms.DataGridView();
            this.clm_InstructionsNumber = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clm_Detail = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.clm_ModelName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clm_Quantity = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clm_Unit = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.clm_UnitPrice = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clm_Amount = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clm_Remarks = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.cms_gridMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsm_Copy = new System.Windows.Forms.ToolStripMenuItem();
            this.tsm_Paste = new System.Windows.Forms.ToolStripMenuItem();
            this.lbl_Memo = new System.Windows.Forms.Label();
            this.txb_Memo = new System.Windows.Forms.TextBox();
            this.lbl_Discount = new System.Windows.Forms.Label();
            this.tbx_Discount = new System.Windows.Forms.TextBox();
            this.lbl_Subtotal = new System.Windows.Forms.Label();
            this.tbx_TotalTax = new System.Windows.Forms.TextBox();
            this.lbl_ConsumptionTax = new System.Windows.Forms.Label();
            this.txb_Amount_Hidde = new System.Windows.Forms.TextBox();
            this.lbl_TotalAmount = new System.Windows.Forms.Label();
            this.tbx_TotalAmount = new System.Windows.Forms.TextBox();
            this.btn_Sample = new System.Windows.Forms.Button();
            this.btn_Entry = new System.Windows.Forms.Button();
            this.btn_Cancel = new System.Windows.Forms.Button();
            this.grb_RegistrationStatus.SuspendLayout();
            this.sendStatusBox.SuspendLayout();
            this.grb_BillingConfirm.SuspendLayout();
            this.grb_Currency.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grid)).BeginInit();
            this.SuspendLayout();
            // 
            // lbl_SlipNum
            // 
            this.lbl_SlipNum.Location = new System.Drawing.Point(12, 12);
            this.lbl_SlipNum.Name = "lbl_SlipNum";
            this.lbl_SlipNum.Size = new System.Drawing.Size(72, 21);
            this.lbl_SlipNum.TabIndex = 0;
            this.lbl_SlipNum.Text = "伝票番号";
            this.lbl_SlipNum.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // tbx_SlipNum
            // 
            this.tbx_SlipNum.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.tbx_SlipNum.Location = new System.Drawing.Point(90, 13);
            this.tbx_SlipNum.Name = "tbx_SlipNum";
            this.tbx_SlipNum.ReadOnly = true;
            this.tbx_SlipNum.Size = new System.Drawing.Size(100, 19);
            this.tbx_SlipNum.TabIndex = 1;
            this.tbx_SlipNum.TabStop = false;
            // 
            // lbl_DocumentDate
            // 
            this.lbl_DocumentDate.Location = new System.Drawing.Point(212, 12);
            this.lbl_DocumentDate.Name = "lbl_DocumentDate";
            this.lbl_DocumentDate.Size = new System.Drawing.Size(72, 21);
            this.lbl_DocumentDate.TabIndex = 2;
            this.lbl_DocumentDate.Text = "伝票日付";
            this.lbl_DocumentDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // dtp_DocumentDate
            // 
            this.dtp_DocumentDate.CheckOfNotInput = false;
            this.dtp_DocumentDate.CustomFormat = "yyyy/MM/dd";
            this.dtp_DocumentDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.dtp_DocumentDate.Location = new System.Drawing.Point(290, 13);
            this.dtp_DocumentDate.Name = "dtp_DocumentDate";
            this.dtp_DocumentDate.NullValueSupport = false;
            this.dtp_DocumentDate.OriginalFormatForDate = default(CommonControlsLib.Controls.CustomDateTimePicker.OriginalFormatForDateValues);
            this.dtp_DocumentDate.Role = null;
            this.dtp_DocumentDate.Size = new System.Drawing.Size(120, 19);
            this.dtp_DocumentDate.TabIndex = 3;
            this.dtp_DocumentDate.Validated += new System.EventHandler(this.dtp_DocumentDate_Validated);
            // 
            // lbl_Customer
            // 
            this.lbl_Customer.Location = new System.Drawing.Point(12, 39);
            this.lbl_Customer.Name = "lbl_Customer";
            this.lbl_Customer.Size = new System.Drawing.Size(72, 21);
            this.lbl_Customer.TabIndex = 4;
            this.lbl_Customer.Text = "顧客";
            this.lbl_Customer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // tbx_CustomerCode
            // 
            this.tbx_CustomerCode.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.tbx_CustomerCode.Location = new System.Drawing.Point(90, 40);
            this.tbx_CustomerCode.Name = "tbx_CustomerCode";
            this.tbx_CustomerCode.Size = new System.Drawing.Size(70, 19);
            this.tbx_CustomerCode.TabIndex = 5;
            this.tbx_CustomerCode.Validating += new System.ComponentModel.CancelEventHandler(this.tbx_CustomerCode_Validating);
            this.tbx_CustomerCode.Validated += new System.EventHandler(this.tbx_CustomerCode_Validated);
            // 
            // cmb_CustomerName
            // 
            this.cmb_CustomerName.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
            this.cmb_CustomerName.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.cmb_CustomerName.CheckOfNotSelect = false;
            this.cmb_CustomerName.DisplayMember = "Name";
            this.cmb_CustomerName.FormattingEnabled = true;
            this.cmb_CustomerName.IdField = null;
            this.cmb_CustomerName.ImeMode = System.Windows.Forms.ImeMode.On;
            this.cmb_CustomerName.Location = new System.Drawing.Point(166, 40);
            this.cmb_CustomerName.Name = "cmb_CustomerName";
            this.cmb_CustomerName.NameField = null;
            this.cmb_CustomerName.Role = null;
            this.cmb_CustomerName.SelectedItem = null;
            this.cmb_CustomerName.Size = new System.Drawing.Size(244, 20);
            this.cmb_CustomerName.TabIndex = 6;
            this.cmb_CustomerName.ValueMember = "Id";
            this.cmb_CustomerName.SelectionChangeCommitted += new System.EventHandler(this.cmb_CustomerName_SelectionChangeCommitted);
            this.cmb_CustomerName.SelectedValueChanged += new System.EventHandler(this.cmb_CustomerName_SelectedValueChanged);
            // 
            // lbl_Billing
            // 
            this.lbl_Billing.Location = new System.Drawing.Point(12, 66);
            this.lbl_Billing.Name = "lbl_Billing";
            this.lbl_Billing.Size = new System.Drawing.Size(72, 21);
            this.lbl_Billing.TabIndex = 7;
            this.lbl_Billing.Text = "請求先";
            this.lbl_Billing.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // txb_Billing
            // 
            this.txb_Billing.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.txb_Billing.Location = new System.Drawing.Point(90, 67);
            this.txb_Billing.Name = "txb_Billing";
            this.txb_Billing.Size = new System.Drawing.Size(70, 19);
            this.txb_Billing.TabIndex = 8;
            this.txb_Billing.Validating += new System.ComponentModel.CancelEventHandler(this.txb_Billing_Validating);
            this.txb_Billing.Validated += new System.EventHandler(this.txb_Billing_Validated);
            // 
            // cmb_Billing
            // 
            this.cmb_Billing.CheckOfNotSelect = false;
            this.cmb_Billing.DisplayMember = "Name";
            this.cmb_Billing.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmb_Billing.FormattingEnabled = true;
            this.cmb_Billing.IdField = null;
            this.cmb_Billing.Location = new System.Drawing.Point(166, 67);
            this.cmb_Billing.Name = "cmb_Billing";
            this.cmb_Billing.NameField = null;
            this.cmb_Billing.Role = null;
            this.cmb_Billing.SelectedItem = null;
            this.cmb_Billing.Size = new System.Drawing.Size(244, 20);
            this.cmb_Billing.TabIndex = 9;
            this.cmb_Billing.ValueMember = "Id";
            this.cmb_Billing.SelectionChangeCommitted += new System.EventHandler(this.cmb_Billing_SelectionChangeCommitted);
            // 
            // lbl_BillingDate
            // 
            this.lbl_BillingDate.Location = new System.Drawing.Point(12, 93);
            this.lbl_BillingDate.Name = "lbl_BillingDate";
            this.lbl_BillingDate.Size = new System.Drawing.Size(72, 21);
            this.lbl_BillingDate.TabIndex = 10;
            this.lbl_BillingDate.Text = "請求日";
            this.lbl_BillingDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // dtp_BillingDate
            // 
            this.dtp_BillingDate.CheckOfNotInput = false;
            this.dtp_BillingDate.CustomFormat = "yyyy/MM/dd";
            this.dtp_BillingDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.dtp_BillingDate.Location = new System.Drawing.Point(90, 94);
            this.dtp_BillingDate.Name = "dtp_BillingDate";
            this.dtp_BillingDate.NullValueSupport = true;
            this.dtp_BillingDate.OriginalFormatForDate = default(CommonControlsLib.Controls.CustomDateTimePicker.OriginalFormatForDateValues);
            this.dtp_BillingDate.Role = null;
            this.dtp_BillingDate.Size = new System.Drawing.Size(120, 19);
            this.dtp_BillingDate.TabIndex = 11;
            this.dtp_BillingDate.Value = null;
            this.dtp_BillingDate.Validated += new System.EventHandler(this.dtp_BillingDate_Validated);
            // 
            // btn_CutoffDateAuto
            // 
            this.btn_CutoffDateAuto.Location = new System.Drawing.Point(216, 92);
            this.btn_CutoffDateAuto.Name = "btn_CutoffDateAuto";
            this.btn_CutoffDateAuto.Size = new System.Drawing.Size(50, 23);
            this.btn_CutoffDateAuto.TabIndex = 12;
            this.btn_CutoffDateAuto.Text = "自動";
            this.btn_CutoffDateAuto.UseVisualStyleBackColor = true;
            this.btn_CutoffDateAuto.Click += new System.EventHandler(this.btn_CutoffDateAuto_Click);
            // 
            // lbl_DatePayment
            // 
            this.lbl_DatePayment.Location = new System.Drawing.Point(12, 120);
            this.lbl_DatePayment.Name = "lbl_DatePayment";
            this.lbl_DatePayment.Size = new System.Drawing.Size(72, 21);
            this.lbl_DatePayment.TabIndex = 13;
            this.lbl_DatePayment.Text = "入金予定日";
            this.lbl_DatePayment.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // dtp_DatePayment
            // 
            this.dtp_DatePayment.CheckOfNotInput = false;
            this.dtp_DatePayment.CustomFormat = "yyyy/MM/dd";
            this.dtp_DatePayment.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.dtp_DatePayment.Location = new System.Drawing.Point(90, 121);
            this.dtp_DatePayment.Name = "dtp_DatePayment";
            this.dtp_DatePayment.NullValueSupport = true;
            this.dtp_DatePayment.OriginalFormatForDate = default(CommonControlsLib.Controls.CustomDateTimePicker.OriginalFormatForDateValues);
            this.dtp_DatePayment.Role = null;
            this.dtp_DatePayment.Size = new System.Drawing.Size(120, 19);
            this.dtp_DatePayment.TabIndex = 14;
            this.dtp_DatePayment.Value = null;
            this.dtp_DatePayment.Validated += new System.EventHandler(this.dtp_DatePayment_Validated);
            // 
            // btn_DatePaymentAuto
            // 
            this.btn_DatePaymentAuto.Location = new System.Drawing.Point(216, 119);
            this.btn_DatePaymentAuto.Name = "btn_DatePaymentAuto";
            this.btn_DatePaymentAuto.Size = new System.Drawing.Size(50, 23);
            this.btn_DatePaymentAuto.TabIndex = 15;
            this.btn_DatePaymentAuto.Text = "自動";
            this.btn_DatePaymentAuto.UseVisualStyleBackColor = true;
            this.btn_DatePaymentAuto.Click += new System.EventHandler(this.btn_DatePaymentAuto_Click);
            // 
            // lbl_Sales
            // 
            this.lbl_Sales.Location = new System.Drawing.Point(430, 12);
            this.lbl_Sales.Name = "lbl_Sales";
            this.lbl_Sales.Size = new System.Drawing.Size(72, 21);
            this.lbl_Sales.TabIndex = 16;
            this.lbl_Sales.Text = "営業担当";
            this.lbl_Sales.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // cmb_Sales
            // 
            this.cmb_Sales.CheckOfNotSelect = false;
            this.cmb_Sales.DisplayMember = "Name";
            this.cmb_Sales.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmb_Sales.FormattingEnabled = true;
            this.cmb_Sales.IdField = null;
            this.cmb_Sales.Location = new System.Drawing.Point(508, 13);
            this.cmb_Sales.Name = "cmb_Sales";
            this.cmb_Sales.NameField = null;
            this.cmb_Sales.Role = null;
            this.cmb_Sales.SelectedItem = null;
            this.cmb_Sales.Size = new System.Drawing.Size(196, 20);
            this.cmb_Sales.TabIndex = 17;
            this.cmb_Sales.ValueMember = "Id";
            this.cmb_Sales.SelectionChangeCommitted += new System.EventHandler(this.cmb_Sales_SelectionChangeCommitted);
            // 
            // lbl_TaxationMethod
            // 
            this.lbl_TaxationMethod.Location = new System.Drawing.Point(430, 39);
            this.lbl_TaxationMethod.Name = "lbl_TaxationMethod";
            this.lbl_TaxationMethod.Size = new System.Drawing.Size(72, 21);
            this.lbl_TaxationMethod.TabIndex = 18;
            this.lbl_TaxationMethod.Text = "課税方法";
            this.lbl_TaxationMethod.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // cmb_TaxationMethod
            // 
            this.cmb_TaxationMethod.CheckOfNotSelect = false;
            this.cmb_TaxationMethod.DisplayMember = "Name";
            this.cmb_TaxationMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmb_TaxationMethod.FormattingEnabled = true;
            this.cmb_TaxationMethod.IdField = null;
            this.cmb_TaxationMethod.Location = new System.Drawing.Point(508, 40);
            this.cmb_TaxationMethod.Name = "cmb_TaxationMethod";
            this.cmb_TaxationMethod.NameField = null;
            this.cmb_TaxationMethod.Role = null;
            this.cmb_TaxationMethod.SelectedItem = null;
            this.cmb_TaxationMethod.Size = new System.Drawing.Size(196, 20);
            this.cmb_TaxationMethod.TabIndex = 19;
            this.cmb_TaxationMethod.ValueMember = "Id";
            this.cmb_TaxationMethod.SelectionChangeCommitted += new System.EventHandler(this.cmb_TaxationMethod_SelectionChangeCommitted);
            // 
            // lbl_TaxCategory
            // 
            this.lbl_TaxCategory.Location = new System.Drawing.Point(430, 66);
            this.lbl_TaxCategory.Name = "lbl_TaxCategory";
            this.lbl_TaxCategory.Size = new System.Drawing.Size(72, 21);
            this.lbl_TaxCategory.TabIndex = 20;
            this.lbl_TaxCategory.Text = "税区分";
            this.lbl_TaxCategory.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // cmb_TaxCategory
            // 
            this.cmb_TaxCategory.CheckOfNotSelect = false;
            this.cmb_TaxCategory.DisplayMember = "Name";
            this.cmb_TaxCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmb_TaxCategory.FormattingEnabled = true;
            this.cmb_TaxCategory.IdField = null;
            this.cmb_TaxCategory.Location = new System.Drawing.Point(508, 67);
            this.cmb_TaxCategory.Name = "cmb_TaxCategory";
            this.cmb_TaxCategory.NameField = null;
            this.cmb_TaxCategory.Role = null;
            this.cmb_TaxCategory.SelectedItem = null;
            this.cmb_TaxCategory.Size = new System.Drawing.Size(196, 20);
            this.cmb_TaxCategory.TabIndex = 21;
            this.cmb_TaxCategory.ValueMember = "Id";
            this.cmb_TaxCategory.SelectionChangeCommitted += new System.EventHandler(this.cmb_TaxCategory_SelectionChangeCommitted);
            // 
            // lbl_Rate
            // 
            this.lbl_Rate.Location = new System.Drawing.Point(430, 93);
            this.lbl_Rate.Name = "lbl_Rate";
            this.lbl_Rate.Size = new System.Drawing.Size(72, 21);
            this.lbl_Rate.TabIndex = 22;
            this.lbl_Rate.Text = "為替レート";
            this.lbl_Rate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // tbx_Rate
            // 
            this.tbx_Rate.Enabled = false;
            this.tbx_Rate.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.tbx_Rate.Location = new System.Drawing.Point(508, 94);
            this.tbx_Rate.Name = "tbx_Rate";
            this.tbx_Rate.Size = new System.Drawing.Size(90, 19);
            this.tbx_Rate.TabIndex = 23;
            this.tbx_Rate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // btn_Rate
            // 
            this.btn_Rate.Enabled = false;
            this.btn_Rate.Location = new System.Drawing.Point(604, 92);
            this.btn_Rate.Name = "btn_Rate";
            this.btn_Rate.Size = new System.Drawing.Size(100, 23);
            this.btn_Rate.TabIndex = 24;
            this.btn_Rate.Text = "レート適用";
            this.btn_Rate.UseVisualStyleBackColor = true;
            this.btn_Rate.Click += new System.EventHandler(this.btn_Rate_Click);
            // 
            // grb_RegistrationStatus
            // 
            this.grb_RegistrationStatus.Controls.Add(this.rbt_Dummy);
            this.grb_RegistrationStatus.Controls.Add(this.rbt_Real);
            this.grb_RegistrationStatus.Location = new System.Drawing.Point(720, 4);
            this.grb_RegistrationStatus.Name = "grb_RegistrationStatus";
            this.grb_RegistrationStatus.Size = new System.Drawing.Size(270, 42);
            this.grb_RegistrationStatus.TabIndex = 25;
            this.grb_RegistrationStatus.TabStop = false;
            this.grb_RegistrationStatus.Text = "登録状態";
            // 
            // rbt_Dummy
            // 
            this.rbt_Dummy.AutoSize = true;
            this.rbt_Dummy.Location = new System.Drawing.Point(134, 18);
            this.rbt_Dummy.Name = "rbt_Dummy";
            this.rbt_Dummy.Size = new System.Drawing.Size(93, 16);
            this.rbt_Dummy.TabIndex = 1;
            this.rbt_Dummy.Text = "お客様用登録";
            this.rbt_Dummy.UseVisualStyleBackColor = true;
            // 
            // rbt_Real
            // 
            this.rbt_Real.AutoSize = true;
            this.rbt_Real.Checked = true;
            this.rbt_Real.Location = new System.Drawing.Point(29, 18);
            this.rbt_Real.Name = "rbt_Real";
            this.rbt_Real.Size = new System.Drawing.Size(71, 16);
            this.rbt_Real.TabIndex = 0;
            this.rbt_Real.TabStop = true;
            this.rbt_Real.Text = "原価登録";
            this.rbt_Real.UseVisualStyleBackColor = true;
            this.rbt_Real.CheckedChanged += new System.EventHandler(this.rbt_Real_CheckedChanged);
            // 
            // sendStatusBox
            // 
            this.sendStatusBox.Controls.Add(this.rbt_NotSend);
            this.sendStatusBox.Controls.Add(this.rbt_Send);
            this.sendStatusBox.Location = new System.Drawing.Point(720, 50);
            this.sendStatusBox.Name = "sendStatusBox";
            this.sendStatusBox.Size = new System.Drawing.Size(270, 42);
            this.sendStatusBox.TabIndex = 26;
            this.sendStatusBox.TabStop = false;
            this.sendStatusBox.Text = "送付対象";
            // 
            // rbt_NotSend
            // 
            this.rbt_NotSend.AutoSize = true;
            this.rbt_NotSend.Location = new System.Drawing.Point(134, 18);
            this.rbt_NotSend.Name = "rbt_NotSend";
            this.rbt_NotSend.Size = new System.Drawing.Size(35, 16);
            this.rbt_NotSend.TabIndex = 1;
            this.rbt_NotSend.Text = "×";
            this.rbt_NotSend.UseVisualStyleBackColor = true;
            this.rbt_NotSend.CheckedChanged += new System.EventHandler(this.rbt_NotSend_CheckedChanged);
            // 
            // rbt_Send
            // 
            this.rbt_Send.AutoSize = true;
            this.rbt_Send.Checked = true;
            this.rbt_Send.Location = new System.Drawing.Point(29, 18);
            this.rbt_Send.Name = "rbt_Send";
            this.rbt_Send.Size = new System.Drawing.Size(35, 16);
            this.rbt_Send.TabIndex = 0;
            this.rbt_Send.TabStop = true;
            this.rbt_Send.Text = "◯";
            this.rbt_Send.UseVisualStyleBackColor = true;
            this.rbt_Send.CheckedChanged += new System.EventHandler(this.rbt_Send_CheckedChanged);
            // 
            // grb_BillingConfirm
            // 
            this.grb_BillingConfirm.Controls.Add(this.rdb_NotConfirm);
            this.grb_BillingConfirm.Controls.Add(this.rdb_Confirm);
            this.grb_BillingConfirm.Location = new System.Drawing.Point(720, 96);
            this.grb_BillingConfirm.Name = "grb_BillingConfirm";
            this.grb_BillingConfirm.Size = new System.Drawing.Size(270, 42);
            this.grb_BillingConfirm.TabIndex = 27;
            this.grb_BillingConfirm.TabStop = false;
            this.grb_BillingConfirm.Text = "請求確認";
            // 
            // rdb_NotConfirm
            // 
            this.rdb_NotConfirm.AutoSize = true;
            this.rdb_NotConfirm.Checked = true;
            this.rdb_NotConfirm.Location = new System.Drawing.Point(134, 18);
            this.rdb_NotConfirm.Name = "rdb_NotConfirm";
            this.rdb_NotConfirm.Size = new System.Drawing.Size(59, 16);
            this.rdb_NotConfirm.TabIndex = 1;
            this.rdb_NotConfirm.TabStop = true;
            this.rdb_NotConfirm.Text = "未確認";
            this.rdb_NotConfirm.UseVisualStyleBackColor = true;
            // 
            // rdb_Confirm
            // 
            this.rdb_Confirm.AutoSize = true;
            this.rdb_Confirm.Location = new System.Drawing.Point(29, 18);
            this.rdb_Confirm.Name = "rdb_Confirm";
            this.rdb_Confirm.Size = new System.Drawing.Size(59, 16);
            this.rdb_Confirm.TabIndex = 0;
            this.rdb_Confirm.Text = "確認済";
            this.rdb_Confirm.UseVisualStyleBackColor = true;
            this.rdb_Confirm.CheckedChanged += new System.EventHandler(this.rdb_Confirm_CheckedChanged);
            // 
            // grb_Currency
            // 
            this.grb_Currency.Controls.Add(this.rbn_Dol);
            this.grb_Currency.Controls.Add(this.rbn_En);
            this.grb_Currency.Enabled = false;
            this.grb_Currency.Location = new System.Drawing.Point(720, 142);
            this.grb_Currency.Name = "grb_Currency";
            this.grb_Currency.Size = new System.Drawing.Size(270, 42);
            this.grb_Currency.TabIndex = 28;
            this.grb_Currency.TabStop = false;
            this.grb_Currency.Text = "通貨";
            // 
            // rbn_Dol
            // 
            this.rbn_Dol.AutoSize = true;
            this.rbn_Dol.Location = new System.Drawing.Point(134, 18);
            this.rbn_Dol.Name = "rbn_Dol";
            this.rbn_Dol.Size = new System.Drawing.Size(41, 16);
            this.rbn_Dol.TabIndex = 1;
            this.rbn_Dol.Text = "ドル";
            this.rbn_Dol.UseVisualStyleBackColor = true;
            // 
            // rbn_En
            // 
            this.rbn_En.AutoSize = true;
            this.rbn_En.Checked = true;
            this.rbn_En.Location = new System.Drawing.Point(29, 18);
            this.rbn_En.Name = "rbn_En";
            this.rbn_En.Size = new System.Drawing.Size(35, 16);
            this.rbn_En.TabIndex = 0;
            this.rbn_En.TabStop = true;
            this.rbn_En.Text = "円";
            this.rbn_En.UseVisualStyleBackColor = true;
            this.rbn_En.CheckedChanged += new System.EventHandler(this.rbn_En_CheckedChanged);
            // 
            // lbl_EstimateNum
            // 
            this.lbl_EstimateNum.Location = new System.Drawing.Point(12, 156);
            this.lbl_EstimateNum.Name = "lbl_EstimateNum";
            this.lbl_EstimateNum.Size = new System.Drawing.Size(72, 21);
            this.lbl_EstimateNum.TabIndex = 29;
            this.lbl_EstimateNum.Text = "見積番号";
            this.lbl_EstimateNum.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // tbx_EstimateNum
            // 
            this.tbx_EstimateNum.AcceptsReturn = true;
            this.tbx_EstimateNum.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.tbx_EstimateNum.Location = new System.Drawing.Point(90, 157);
            this.tbx_EstimateNum.Multiline = true;
            this.tbx_EstimateNum.Name = "tbx_EstimateNum";
            this.tbx_EstimateNum.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.tbx_EstimateNum.Size = new System.Drawing.Size(120, 68);
            this.tbx_EstimateNum.TabIndex = 30;
            // 
            // btn_EstimateNum
            // 
            this.btn_EstimateNum.Location = new System.Drawing.Point(90, 229);
            this.btn_EstimateNum.Name = "btn_EstimateNum";
            this.btn_EstimateNum.Size = new System.Drawing.Size(120, 23);
            this.btn_EstimateNum.TabIndex = 31;
            this.btn_EstimateNum.Text = "見積番号読込";
            this.btn_EstimateNum.UseVisualStyleBackColor = true;
            this.btn_EstimateNum.Click += new System.EventHandler(this.btn_EstimateNum_Click);
            // 
            // lbl_InstructionsNumber
            // 
            this.lbl_InstructionsNumber.Location = new System.Drawing.Point(216, 156);
            this.lbl_InstructionsNumber.Name = "lbl_InstructionsNumber";
            this.lbl_InstructionsNumber.Size = new System.Drawing.Size(72, 21);
            this.lbl_InstructionsNumber.TabIndex = 32;
            this.lbl_InstructionsNumber.Text = "指示書番号";
            this.lbl_InstructionsNumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lbx_InstructionsNumber
            // 
            this.lbx_InstructionsNumber.AcceptsReturn = true;
            this.lbx_InstructionsNumber.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.lbx_InstructionsNumber.Location = new System.Drawing.Point(290, 157);
            this.lbx_InstructionsNumber.Multiline = true;
            this.lbx_InstructionsNumber.Name = "lbx_InstructionsNumber";
            this.lbx_InstructionsNumber.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.lbx_InstructionsNumber.Size = new System.Drawing.Size(120, 68);
            this.lbx_InstructionsNumber.TabIndex = 33;
            this.lbx_InstructionsNumber.Validated += new System.EventHandler(this.lbx_InstructionsNumber_Validated);
            // 
            // btn_InstructionsNumber
            // 
            this.btn_InstructionsNumber.Location = new System.Drawing.Point(290, 229);
            this.btn_InstructionsNumber.Name = "btn_InstructionsNumber";
            this.btn_InstructionsNumber.Size = new System.Drawing.Size(120, 23);
            this.btn_InstructionsNumber.TabIndex = 34;
            this.btn_InstructionsNumber.Text = "指示書番号読込";
            this.btn_InstructionsNumber.UseVisualStyleBackColor = true;
            this.btn_InstructionsNumber.Click += new System.EventHandler(this.btn_InstructionsNumber_Click);
            // 
            // lbl_CostQuoteNo
            // 
            this.lbl_CostQuoteNo.Location = new System.Drawing.Point(430, 156);
            this.lbl_CostQuoteNo.Name = "lbl_CostQuoteNo";
            this.lbl_CostQuoteNo.Size = new System.Drawing.Size(72, 21);
            this.lbl_CostQuoteNo.TabIndex = 35;
            this.lbl_CostQuoteNo.Text = "見積書番号";
            this.lbl_CostQuoteNo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // txb_CostQuoteNo
            // 
            this.txb_CostQuoteNo.Location = new System.Drawing.Point(508, 157);
            this.txb_CostQuoteNo.Multiline = true;
            this.txb_CostQuoteNo.Name = "txb_CostQuoteNo";
            this.txb_CostQuoteNo.ReadOnly = true;
            this.txb_CostQuoteNo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.txb_CostQuoteNo.Size = new System.Drawing.Size(196, 95);
            this.txb_CostQuoteNo.TabIndex = 36;
            this.txb_CostQuoteNo.TabStop = false;
            // 
            // lbl_ProcessMemo
            // 
            this.lbl_ProcessMemo.Location = new System.Drawing.Point(720, 188);
            this.lbl_ProcessMemo.Name = "lbl_ProcessMemo";
            this.lbl_ProcessMemo.Size = new System.Drawing.Size(120, 18);
            this.lbl_ProcessMemo.TabIndex = 37;
            this.lbl_ProcessMemo.Text = "売上連絡用メモ";
            this.lbl_ProcessMemo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // txb_ProcessMemo
            // 
            this.txb_ProcessMemo.Location = new System.Drawing.Point(720, 207);
            this.txb_ProcessMemo.Multiline = true;
            this.txb_ProcessMemo.Name = "txb_ProcessMemo";
            this.txb_ProcessMemo.ReadOnly = true;
            this.txb_ProcessMemo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.txb_ProcessMemo.Size = new System.Drawing.Size(270, 45);
            this.txb_ProcessMemo.TabIndex = 38;
            this.txb_ProcessMemo.TabStop = false;
            // 
            // grid
            // 
            this.grid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.grid.ContextMenuStrip = this.cms_gridMenu;
            this.grid.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.clm_InstructionsNumber,
            this.clm_Detail,
            this.clm_ModelName,
            this.clm_Quantity,
            this.clm_Unit,
            this.clm_UnitPrice,
            this.clm_Amount,
            this.clm_Remarks});
            this.grid.Location = new System.Drawing.Point(12, 262);
            this.grid.Name = "grid";
            this.grid.RowTemplate.Height = 21;
            this.grid.Size = new System.Drawing.Size(978, 290);
            this.grid.TabIndex = 39;
            this.grid.CellBeginEdit += new System.Windows.Forms.DataGridViewCellCancelEventHandler(this.grid_CellBeginEdit);
            this.grid.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.grid_CellClick);
            this.grid.CellEndEdit += new System.Windows.Forms.DataGridViewCellEventHandler(this.grid_CellEndEdit);
            this.grid.CellEnter += new System.Windows.Forms.DataGridViewCellEventHandler(this.grid_CellEnter);
            this.grid.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.grid_CellFormatting);
            this.grid.CellValidating += new System.Windows.Forms.DataGridViewCellValidatingEventHandler(this.grid_CellValidating);
            this.grid.EditingControlShowing += new System.Windows.Forms.DataGridViewEditingControlShowingEventHandler(this.grid_EditingControlShowing);
            this.grid.KeyDown += new System.Windows.Forms.KeyEventHandler(this.grid_KeyDown);
            this.grid.RowsAdded += new System.Windows.Forms.DataGridViewRowsAddedEventHandler(this.grid_RowsAdded);
            this.grid.UserDeletingRow += new System.Windows.Forms.DataGridViewRowCancelEventHandler(this.grid_UserDeletingRow);
            // 
            // clm_InstructionsNumber
            // 
            this.clm_InstructionsNumber.DataPropertyName = "InstructionsNo";
            this.clm_InstructionsNumber.HeaderText = "指示書番号";
            this.clm_InstructionsNumber.MaxInputLength = 20;
            this.clm_InstructionsNumber.Name = "clm_InstructionsNumber";
            this.clm_InstructionsNumber.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.clm_InstructionsNumber.Width = 90;
            // 
            // clm_Detail
            // 
            this.clm_Detail.DataPropertyName = "MoreContent";
            this.clm_Detail.DisplayMember = "Display";
            this.clm_Detail.HeaderText = "明細区分";
            this.clm_Detail.Name = "clm_Detail";
            this.clm_Detail.ValueMember = "Value";
            this.clm_Detail.Width = 130;
            // 
            // clm_ModelName
            // 
            this.clm_ModelName.DataPropertyName = "ModelName";
            this.clm_ModelName.HeaderText = "品名";
            this.clm_ModelName.MaxInputLength = 200;
            this.clm_ModelName.Name = "clm_ModelName";
            this.clm_ModelName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.clm_ModelName.Width = 230;
            // 
            // clm_Quantity
            // 
            this.clm_Quantity.DataPropertyName = "Quantity";
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight;
            dataGridViewCellStyle1.Format = "N0";
            this.clm_Quantity.DefaultCellStyle = dataGridViewCellStyle1;
            this.clm_Quantity.HeaderText = "数量";
            this.clm_Quantity.MaxInputLength = 9;
            this.clm_Quantity.Name = "clm_Quantity";
            this.clm_Quantity.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.clm_Quantity.Width = 60;
            // 
            // clm_Unit
            // 
            this.clm_Unit.DataPropertyName = "Unit";
            this.clm_Unit.DisplayMember = "Display";
            this.clm_Unit.HeaderText = "単位";
            this.clm_Unit.Name = "clm_Unit";
            this.clm_Unit.ValueMember = "Value";
            this.clm_Unit.Width = 60;
            // 
            // clm_UnitPrice
            // 
            this.clm_UnitPrice.DataPropertyName = "UnitPrice";
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight;
            dataGridViewCellStyle2.Format = "C2";
            this.clm_UnitPrice.DefaultCellStyle = dataGridViewCellStyle2;
            this.clm_UnitPrice.HeaderText = "単価";
            this.clm_UnitPrice.MaxInputLength = 15;
            this.clm_UnitPrice.Name = "clm_UnitPrice";
            this.clm_UnitPrice.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.clm_UnitPrice.Width = 100;
            // 
            // clm_Amount
            // 
            this.clm_Amount.DataPropertyName = "Amount";
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight;
            dataGridViewCellStyle3.BackColor = System.Drawing.Color.Gainsboro;
            dataGridViewCellStyle3.Format = "C0";
            this.clm_Amount.DefaultCellStyle = dataGridViewCellStyle3;
            this.clm_Amount.HeaderText = "金額";
            this.clm_Amount.Name = "clm_Amount";
            this.clm_Amount.ReadOnly = true;
            this.clm_Amount.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.clm_Amount.Width = 110;
            // 
            // clm_Remarks
            // 
            this.clm_Remarks.DataPropertyName = "Remarks";
            this.clm_Remarks.HeaderText = "備考";
            this.clm_Remarks.MaxInputLength = 200;
            this.clm_Remarks.Name = "clm_Remarks";
            this.clm_Remarks.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.clm_Remarks.Width = 150;
            // 
            // cms_gridMenu
            // 
            this.cms_gridMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsm_Copy,
            this.tsm_Paste});
            this.cms_gridMenu.Name = "cms_gridMenu";
            this.cms_gridMenu.Size = new System.Drawing.Size(113, 48);
            // 
            // tsm_Copy
            // 
            this.tsm_Copy.Name = "tsm_Copy";
            this.tsm_Copy.Size = new System.Drawing.Size(112, 22);
            this.tsm_Copy.Text = "コピー";
            this.tsm_Copy.Click += new System.EventHandler(this.tsm_Copy_Click);
            // 
            // tsm_Paste
            // 
            this.tsm_Paste.Name = "tsm_Paste";
            this.tsm_Paste.Size = new System.Drawing.Size(112, 22);
            this.tsm_Paste.Text = "貼り付け";
            this.tsm_Paste.Click += new System.EventHandler(this.tsm_Paste_Click);
            // 
            // lbl_Memo
            // 
            this.lbl_Memo.Location = new System.Drawing.Point(12, 560);
            this.lbl_Memo.Name = "lbl_Memo";
            this.lbl_Memo.Size = new System.Drawing.Size(72, 21);
            this.lbl_Memo.TabIndex = 40;
            this.lbl_Memo.Text = "備考";
            this.lbl_Memo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // txb_Memo
            // 
            this.txb_Memo.AcceptsReturn = true;
            this.txb_Memo.ImeMode = System.Windows.Forms.ImeMode.On;
            this.txb_Memo.Location = new System.Drawing.Point(90, 561);
            this.txb_Memo.Multiline = true;
            this.txb_Memo.Name = "txb_Memo";
            this.txb_Memo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.txb_Memo.Size = new System.Drawing.Size(400, 70);
            this.txb_Memo.TabIndex = 41;
            this.txb_Memo.Validated += new System.EventHandler(this.txb_Memo_Validated);
            // 
            // lbl_Discount
            // 
            this.lbl_Discount.Location = new System.Drawing.Point(520, 560);
            this.lbl_Discount.Name = "lbl_Discount";
            this.lbl_Discount.Size = new System.Drawing.Size(72, 21);
            this.lbl_Discount.TabIndex = 42;
            this.lbl_Discount.Text = "値引き";
            this.lbl_Discount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // tbx_Discount
            // 
            this.tbx_Discount.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.tbx_Discount.Location = new System.Drawing.Point(598, 561);
            this.tbx_Discount.Name = "tbx_Discount";
            this.tbx_Discount.Size = new System.Drawing.Size(120, 19);
            this.tbx_Discount.TabIndex = 43;
            this.tbx_Discount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.tbx_Discount.Leave += new System.EventHandler(this.tbx_Discount_Leave);
            this.tbx_Discount.Validated += new System.EventHandler(this.tbx_Discount_Validated);
            // 
            // lbl_Subtotal
            // 
            this.lbl_Subtotal.Location = new System.Drawing.Point(520, 587);
            this.lbl_Subtotal.Name = "lbl_Subtotal";
            this.lbl_Subtotal.Size = new System.Drawing.Size(72, 21);
            this.lbl_Subtotal.TabIndex = 44;
            this.lbl_Subtotal.Text = "小計(税抜)";
            this.lbl_Subtotal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // tbx_TotalTax
            // 
            this.tbx_TotalTax.Location = new System.Drawing.Point(598, 588);
            this.tbx_TotalTax.Name = "tbx_TotalTax";
            this.tbx_TotalTax.ReadOnly = true;
            this.tbx_TotalTax.Size = new System.Drawing.Size(120, 19);
            this.tbx_TotalTax.TabIndex = 45;
            this.tbx_TotalTax.TabStop = false;
            this.tbx_TotalTax.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // lbl_ConsumptionTax
            // 
            this.lbl_ConsumptionTax.Location = new System.Drawing.Point(740, 560);
            this.lbl_ConsumptionTax.Name = "lbl_ConsumptionTax";
            this.lbl_ConsumptionTax.Size = new System.Drawing.Size(72, 21);
            this.lbl_ConsumptionTax.TabIndex = 46;
            this.lbl_ConsumptionTax.Text = "消費税";
            this.lbl_ConsumptionTax.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // txb_Amount_Hidde
            // 
            this.txb_Amount_Hidde.Location = new System.Drawing.Point(818, 561);
            this.txb_Amount_Hidde.Name = "txb_Amount_Hidde";
            this.txb_Amount_Hidde.ReadOnly = true;
            this.txb_Amount_Hidde.Size = new System.Drawing.Size(120, 19);
            this.txb_Amount_Hidde.TabIndex = 47;
            this.txb_Amount_Hidde.TabStop = false;
            this.txb_Amount_Hidde.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // lbl_TotalAmount
            // 
            this.lbl_TotalAmount.Location = new System.Drawing.Point(740, 587);
            this.lbl_TotalAmount.Name = "lbl_TotalAmount";
            this.lbl_TotalAmount.Size = new System.Drawing.Size(72, 21);
            this.lbl_TotalAmount.TabIndex = 48;
            this.lbl_TotalAmount.Text = "合計金額";
            this.lbl_TotalAmount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // tbx_TotalAmount
            // 
            this.tbx_TotalAmount.Location = new System.Drawing.Point(818, 588);
            this.tbx_TotalAmount.Name = "tbx_TotalAmount";
            this.tbx_TotalAmount.ReadOnly = true;
            this.tbx_TotalAmount.Size = new System.Drawing.Size(120, 19);
            this.tbx_TotalAmount.TabIndex = 49;
            this.tbx_TotalAmount.TabStop = false;
            this.tbx_TotalAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // btn_Sample
            // 
            this.btn_Sample.Location = new System.Drawing.Point(12, 640);
            this.btn_Sample.Name = "btn_Sample";
            this.btn_Sample.Size = new System.Drawing.Size(89, 30);
            this.btn_Sample.TabIndex = 51;
            this.btn_Sample.Text = "サンプル";
            this.btn_Sample.UseVisualStyleBackColor = true;
            this.btn_Sample.Visible = false;
            this.btn_Sample.Click += new System.EventHandler(this.btn_Sample_Click);
            // 
            // btn_Entry
            // 
            this.btn_Entry.Location = new System.Drawing.Point(764, 640);
            this.btn_Entry.Name = "btn_Entry";
            this.btn_Entry.Size = new System.Drawing.Size(110, 30);
            this.btn_Entry.TabIndex = 52;
            this.btn_Entry.Text = "登録";
            this.btn_Entry.UseVisualStyleBackColor = true;
            this.btn_Entry.Click += new System.EventHandler(this.btn_Entry_Click);
            // 
            // btn_Cancel
            // 
            this.btn_Cancel.Location = new System.Drawing.Point(880, 640);
            this.btn_Cancel.Name = "btn_Cancel";
            this.btn_Cancel.Size = new System.Drawing.Size(110, 30);
            this.btn_Cancel.TabIndex = 50;
            this.btn_Cancel.Text = "キャンセル";
            this.btn_Cancel.UseVisualStyleBackColor = true;
            this.btn_Cancel.Click += new System.EventHandler(this.btn_Cancel_Click);
            // 
            // SalesInputForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.LightBlue;
            this.ClientSize = new System.Drawing.Size(1002, 682);
            this.Controls.Add(this.btn_Entry);
            this.Controls.Add(this.btn_Cancel);
            this.Controls.Add(this.btn_Sample);
            this.Controls.Add(this.tbx_TotalAmount);
            this.Controls.Add(this.lbl_TotalAmount);
            this.Controls.Add(this.txb_Amount_Hidde);
            this.Controls.Add(this.lbl_ConsumptionTax);
            this.Controls.Add(this.tbx_TotalTax);
            this.Controls.Add(this.lbl_Subtotal);
            this.Controls.Add(this.tbx_Discount);
            this.Controls.Add(this.lbl_Discount);
            this.Controls.Add(this.txb_Memo);
            this.Controls.Add(this.lbl_Memo);
            this.Controls.Add(this.grid);
            this.Controls.Add(this.txb_ProcessMemo);
            this.Controls.Add(this.lbl_ProcessMemo);
            this.Controls.Add(this.txb_CostQuoteNo);
            this.Controls.Add(this.lbl_CostQuoteNo);
            this.Controls.Add(this.btn_InstructionsNumber);
            this.Controls.Add(this.lbx_InstructionsNumber);
            this.Controls.Add(this.lbl_InstructionsNumber);
            this.Controls.Add(this.btn_EstimateNum);
            this.Controls.Add(this.tbx_EstimateNum);
            this.Controls.Add(this.lbl_EstimateNum);
            this.Controls.Add(this.grb_Currency);
            this.Controls.Add(this.grb_BillingConfirm);
            this.Controls.Add(this.sendStatusBox);
            this.Controls.Add(this.grb_RegistrationStatus);
            this.Controls.Add(this.btn_Rate);
            this.Controls.Add(this.tbx_Rate);
            this.Controls.Add(this.lbl_Rate);
            this.Controls.Add(this.cmb_TaxCategory);
            this.Controls.Add(this.lbl_TaxCategory);
            this.Controls.Add(this.cmb_TaxationMethod);
            this.Controls.Add(this.lbl_TaxationMethod);
            this.Controls.Add(this.cmb_Sales);
            this.Controls.Add(this.lbl_Sales);
            this.Controls.Add(this.btn_DatePaymentAuto);
            this.Controls.Add(this.dtp_DatePayment);
            this.Controls.Add(this.lbl_DatePayment);
            this.Controls.Add(this.btn_CutoffDateAuto);
            this.Controls.Add(this.dtp_BillingDate);
            this.Controls.Add(this.lbl_BillingDate);
            this.Controls.Add(this.cmb_Billing);
            this.Controls.Add(this.txb_Billing);
            this.Controls.Add(this.lbl_Billing);
            this.Controls.Add(this.cmb_CustomerName);
            this.Controls.Add(this.tbx_CustomerCode);
            this.Controls.Add(this.lbl_Customer);
            this.Controls.Add(this.dtp_DocumentDate);
            this.Controls.Add(this.lbl_DocumentDate);
            this.Controls.Add(this.tbx_SlipNum);
            this.Controls.Add(this.lbl_SlipNum);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "SalesInputForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "売上入力";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.SalesInputForm_FormClosing);
            this.Load += new System.EventHandler(this.SalesInputForm_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.SalesInputForm_KeyDown);
            this.grb_RegistrationStatus.ResumeLayout(false);
            this.grb_RegistrationStatus.PerformLayout();
            this.sendStatusBox.ResumeLayout(false);
            this.sendStatusBox.PerformLayout();
            this.grb_BillingConfirm.ResumeLayout(false);
            this.grb_BillingConfirm.PerformLayout();
            this.grb_Currency.ResumeLayout(false);
            this.grb_Currency.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grid)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label lbl_SlipNum;
        private System.Windows.Forms.TextBox tbx_SlipNum;
        private System.Windows.Forms.Label lbl_DocumentDate;
        private CommonControlsLib.Controls.CustomDateTimePicker dtp_DocumentDate;
        private System.Windows.Forms.Label lbl_Customer;
        private System.Windows.Forms.TextBox tbx_CustomerCode;
        private CommonControlsLib.Controls.CustomComboBox cmb_CustomerName;
        private System.Windows.Forms.Label lbl_Billing;
        private System.Windows.Forms.TextBox txb_Billing;
        private CommonControlsLib.Controls.CustomComboBox cmb_Billing;
        private System.Windows.Forms.Label lbl_BillingDate;
        private CommonControlsLib.Controls.CustomDateTimePicker dtp_BillingDate;
        private System.Windows.Forms.Button btn_CutoffDateAuto;
        private System.Windows.Forms.Label lbl_DatePayment;
        private CommonControlsLib.Controls.CustomDateTimePicker dtp_DatePayment;
        private System.Windows.Forms.Button btn_DatePaymentAuto;
        private System.Windows.Forms.Label lbl_Sales;
        private CommonControlsLib.Controls.CustomComboBox cmb_Sales;
        private System.Windows.Forms.Label lbl_TaxationMethod;
        private CommonControlsLib.Controls.CustomComboBox cmb_TaxationMethod;
        private System.Windows.Forms.Label lbl_TaxCategory;
        private CommonControlsLib.Controls.CustomComboBox cmb_TaxCategory;
        private System.Windows.Forms.Label lbl_Rate;
        private System.Windows.Forms.TextBox tbx_Rate;
        private System.Windows.Forms.Button btn_Rate;
        private System.Windows.Forms.GroupBox grb_RegistrationStatus;
        private System.Windows.Forms.RadioButton rbt_Dummy;
        private System.Windows.Forms.RadioButton rbt_Real;
        private System.Windows.Forms.GroupBox sendStatusBox;
        private System.Windows.Forms.RadioButton rbt_NotSend;
        private System.Windows.Forms.RadioButton rbt_Send;
        private System.Windows.Forms.GroupBox grb_BillingConfirm;
        private System.Windows.Forms.RadioButton rdb_NotConfirm;
        private System.Windows.Forms.RadioButton rdb_Confirm;
        private System.Windows.Forms.GroupBox grb_Currency;
        private System.Windows.Forms.RadioButton rbn_Dol;
        private System.Windows.Forms.RadioButton rbn_En;
        private System.Windows.Forms.Label lbl_EstimateNum;
        private System.Windows.Forms.TextBox tbx_EstimateNum;
        private System.Windows.Forms.Button btn_EstimateNum;
        private System.Windows.Forms.Label lbl_InstructionsNumber;
        private System.Windows.Forms.TextBox lbx_InstructionsNumber;
        private System.Windows.Forms.Button btn_InstructionsNumber;
        private System.Windows.Forms.Label lbl_CostQuoteNo;
        private System.Windows.Forms.TextBox txb_CostQuoteNo;
        private System.Windows.Forms.Label lbl_ProcessMemo;
        private System.Windows.Forms.TextBox txb_ProcessMemo;
        private System.Windows.Forms.DataGridView grid;
        private System.Windows.Forms.DataGridViewTextBoxColumn clm_InstructionsNumber;
        private System.Windows.Forms.DataGridViewComboBoxColumn clm_Detail;
        private System.Windows.Forms.DataGridViewTextBoxColumn clm_ModelName;
        private System.Windows.Forms.DataGridViewTextBoxColumn clm_Quantity;
        private System.Windows.Forms.DataGridViewComboBoxColumn clm_Unit;
        private System.Windows.Forms.DataGridViewTextBoxColumn clm_UnitPrice;
        private System.Windows.Forms.DataGridViewTextBoxColumn clm_Amount;
        private System.Windows.Forms.DataGridViewTextBoxColumn clm_Remarks;
        private System.Windows.Forms.ContextMenuStrip cms_gridMenu;
        private System.Windows.Forms.ToolStripMenuItem tsm_Copy;
        private System.Windows.Forms.ToolStripMenuItem tsm_Paste;
        private System.Windows.Forms.Label lbl_Memo;
        private System.Windows.Forms.TextBox txb_Memo;
        private System.Windows.Forms.Label lbl_Discount;
        private System.Windows.Forms.TextBox tbx_Discount;
        private System.Windows.Forms.Label lbl_Subtotal;
        private System.Windows.Forms.TextBox tbx_TotalTax;
        private System.Windows.Forms.Label lbl_ConsumptionTax;
        private System.Windows.Forms.TextBox txb_Amount_Hidde;
        private System.Windows.Forms.Label lbl_TotalAmount;
        private System.Windows.Forms.TextBox tbx_TotalAmount;
        private System.Windows.Forms.Button btn_Sample;
        private System.Windows.Forms.Button btn_Entry;
        private System.Windows.Forms.Button btn_Cancel;
    }
}
