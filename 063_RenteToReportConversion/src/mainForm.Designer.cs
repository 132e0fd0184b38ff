namespace RenteTo.ReportConversion {

    partial class mainForm {

        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(mainForm));
            this.selectReportsPanel = new System.Windows.Forms.Panel();
            this.reportListView = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.reportPathTextBox = new System.Windows.Forms.TextBox();
            this.reportClearButton = new System.Windows.Forms.Button();
            this.reportSelectAllButton = new System.Windows.Forms.Button();
            this.reportSearchButton = new System.Windows.Forms.Button();
            this.reportPathBrowseButton = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.reportSearchProgressLabel = new System.Windows.Forms.Label();
            this.nextButton = new System.Windows.Forms.Button();
            this.backButton = new System.Windows.Forms.Button();
            this.cancelButton = new System.Windows.Forms.Button();
            this.captionPanel = new System.Windows.Forms.Panel();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.topLine = new System.Windows.Forms.Label();
            this.captionRichTextBox = new System.Windows.Forms.RichTextBox();
            this.bottomLine = new System.Windows.Forms.Label();
            this.convertingReportsPanel = new System.Windows.Forms.Panel();
            this.convertingTextBox = new System.Windows.Forms.TextBox();
            this.convertingProgressBar = new System.Windows.Forms.ProgressBar();
            this.connectionPanel = new System.Windows.Forms.Panel();
            this.label2 = new System.Windows.Forms.Label();
            this.connectionTypeComboBox = new System.Windows.Forms.ComboBox();
            this.pvxDriverLogonPanel = new System.Windows.Forms.Panel();
            this.label11 = new System.Windows.Forms.Label();
            this.pvxDirectoryTextBox = new System.Windows.Forms.TextBox();
            this.pvxPortNumberNumeric = new System.Windows.Forms.NumericUpDown();
            this.pvxPortNumberLabel = new System.Windows.Forms.Label();
            this.pvxHostNameLabel = new System.Windows.Forms.Label();
            this.pvxHostNameTextBox = new System.Windows.Forms.TextBox();
            this.label5 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.pvxCompanyTextBox = new System.Windows.Forms.TextBox();
            this.pvxPasswordTextBox = new System.Windows.Forms.TextBox();
            this.pvxUsernameTextBox = new System.Windows.Forms.TextBox();
            this.sqlDriverLoginPanel = new System.Windows.Forms.Panel();
            this.label10 = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.label8 = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.sqlCompanyTextBox = new System.Windows.Forms.TextBox();
            this.sqlPasswordTextBox = new System.Windows.Forms.TextBox();
            this.sqlUsernameTextBox = new System.Windows.Forms.TextBox();
            this.sqlAuthenticationComboBox = new System.Windows.Forms.ComboBox();
            this.sqlServerNameTextBox = new System.Windows.Forms.TextBox();
            this.textPanel = new System.Windows.Forms.Panel();
            this.bigRichTextBox = new System.Windows.Forms.RichTextBox();
            this.pictureBox2 = new System.Windows.Forms.PictureBox();
            this.selectReportsPanel.SuspendLayout();
            this.captionPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.convertingReportsPanel.SuspendLayout();
            this.connectionPanel.SuspendLayout();
            this.pvxDriverLogonPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pvxPortNumberNumeric)).BeginInit();
            this.sqlDriverLoginPanel.SuspendLayout();
            this.textPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox2)).BeginInit();
            this.SuspendLayout();
            // 
            // selectReportsPanel
            // 
            this.selectReportsPanel.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.selectReportsPanel.BackColor = System.Drawing.SystemColors.Control;
            this.selectReportsPanel.Controls.Add(this.reportListView);
            this.selectReportsPanel.Controls.Add(this.reportPathTextBox);
            this.selectReportsPanel.Controls.Add(this.reportClearButton);
            this.selectReportsPanel.Controls.Add(this.reportSelectAllButton);
            this.selectReportsPanel.Controls.Add(this.reportSearchButton);
            this.selectReportsPanel.Controls.Add(this.reportPathBrowseButton);
            this.selectReportsPanel.Controls.Add(this.label1);
            this.selectReportsPanel.Controls.Add(this.reportSearchProgressLabel);
            this.selectReportsPanel.Location = new System.Drawing.Point(0, 75);
            this.selectReportsPanel.Name = "selectReportsPanel";
            this.selectReportsPanel.Size = new System.Drawing.Size(492, 220);
            this.selectReportsPanel.TabIndex = 0;
            this.selectReportsPanel.Visible = false;
            // 
            // reportListView
            // 
            this.reportListView.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.reportListView.CheckBoxes = true;
            this.reportListView.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2});
            this.reportListView.HideSelection = false;
            this.reportListView.Location = new System.Drawing.Point(6, 33);
            this.reportListView.Name = "reportListView";
            this.reportListView.Size = new System.Drawing.Size(397, 187);
            this.reportListView.TabIndex = 3;
            this.reportListView.UseCompatibleStateImageBehavior = false;
            this.reportListView.View = System.Windows.Forms.View.Details;
            this.reportListView.ColumnWidthChanged += new System.Windows.Forms.ColumnWidthChangedEventHandler(this.reportListView_ColumnWidthChanged);
            this.reportListView.ItemChecked += new System.Windows.Forms.ItemCheckedEventHandler(this.reportListView_ItemChecked);
            this.reportListView.Resize += new System.EventHandler(this.reportListView_Resize);
            // 
            // columnHeader1
            // 
            this.columnHeader1.Text = "Report";
            this.columnHeader1.Width = 270;
            // 
            // columnHeader2
            // 
            this.columnHeader2.Text = "Report Path";
            this.columnHeader2.Width = 100;
            // 
            // reportPathTextBox
            // 
            this.reportPathTextBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.reportPathTextBox.Location = new System.Drawing.Point(78, 7);
            this.reportPathTextBox.Name = "reportPathTextBox";
            this.reportPathTextBox.Size = new System.Drawing.Size(325, 20);
            this.reportPathTextBox.TabIndex = 0;
            this.reportPathTextBox.TextChanged += new System.EventHandler(this.reportPathTextBox_TextChanged);
            // 
            // reportClearButton
            // 
            this.reportClearButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.reportClearButton.Enabled = false;
            this.reportClearButton.Location = new System.Drawing.Point(409, 92);
            this.reportClearButton.Name = "reportClearButton";
            this.reportClearButton.Size = new System.Drawing.Size(75, 23);
            this.reportClearButton.TabIndex = 5;
            this.reportClearButton.Text = "&Clear";
            this.reportClearButton.UseVisualStyleBackColor = true;
            this.reportClearButton.Click += new System.EventHandler(this.reportClearButton_Click);
            // 
            // reportSelectAllButton
            // 
            this.reportSelectAllButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.reportSelectAllButton.Enabled = false;
            this.reportSelectAllButton.Location = new System.Drawing.Point(409, 63);
            this.reportSelectAllButton.Name = "reportSelectAllButton";
            this.reportSelectAllButton.Size = new System.Drawing.Size(75, 23);
            this.reportSelectAllButton.TabIndex = 4;
            this.reportSelectAllButton.Text = "Se&lect All";
            this.reportSelectAllButton.UseVisualStyleBackColor = true;
            this.reportSelectAllButton.Click += new System.EventHandler(this.reportSelectAllButton_Click);
            // 
            // reportSearchButton
            // 
            this.reportSearchButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.reportSearchButton.Enabled = false;
            this.reportSearchButton.Location = new System.Drawing.Point(409, 34);
            this.reportSearchButton.Name = "reportSearchButton";
            this.reportSearchButton.Size = new System.Drawing.Size(75, 23);
            this.reportSearchButton.TabIndex = 2;
            this.reportSearchButton.Text = "&Search";
            this.reportSearchButton.UseVisualStyleBackColor = true;
            this.reportSearchButton.Click += new System.EventHandler(this.reportSearchButton_Click);
            // 
            // reportPathBrowseButton
            // 
            this.reportPathBrowseButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.reportPathBrowseButton.Location = new System.Drawing.Point(409, 5);
            this.reportPathBrowseButton.Name = "reportPathBrowseButton";
            this.reportPathBrowseButton.Size = new System.Drawing.Size(75, 23);
            this.reportPathBrowseButton.TabIndex = 1;
            this.reportPathBrowseButton.Text = "&Browse";
            this.reportPathBrowseButton.UseVisualStyleBackColor = true;
            this.reportPathBrowseButton.Click += new System.EventHandler(this.reportPathBrowseButton_Click);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(3, 10);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(69, 13);
            this.label1.TabIndex = 5;
            this.label1.Text = "Reports Path";
            // 
            // reportSearchProgressLabel
            // 
            this.reportSearchProgressLabel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.reportSearchProgressLabel.Location = new System.Drawing.Point(406, 207);
            this.reportSearchProgressLabel.Name = "reportSearchProgressLabel";
            this.reportSearchProgressLabel.Size = new System.Drawing.Size(83, 13);
            this.reportSearchProgressLabel.TabIndex = 7;
            this.reportSearchProgressLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // nextButton
            // 
            this.nextButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.nextButton.Location = new System.Drawing.Point(328, 317);
            this.nextButton.Name = "nextButton";
            this.nextButton.Size = new System.Drawing.Size(75, 23);
            this.nextButton.TabIndex = 2;
            this.nextButton.Text = "&Next >";
            this.nextButton.UseVisualStyleBackColor = true;
            this.nextButton.Click += new System.EventHandler(this.nextButton_Click);
            // 
            // backButton
            // 
            this.backButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.backButton.Enabled = false;
            this.backButton.Location = new System.Drawing.Point(247, 317);
            this.backButton.Name = "backButton";
            this.backButton.Size = new System.Drawing.Size(75, 23);
            this.backButton.TabIndex = 1;
            this.backButton.Text = "< &Back";
            this.backButton.UseVisualStyleBackColor = true;
            this.backButton.Click += new System.EventHandler(this.backButton_Click);
            // 
            // cancelButton
            // 
            this.cancelButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.cancelButton.Location = new System.Drawing.Point(409, 317);
            this.cancelButton.Name = "cancelButton";
            this.cancelButton.Size = new System.Drawing.Size(75, 23);
            this.cancelButton.TabIndex = 0;
            this.cancelButton.Text = "&Cancel";
            this.cancelButton.UseVisualStyleBackColor = true;
            this.cancelButton.Click += new System.EventHandler(this.cancelButton_Click);
            // 
            // captionPanel
            // 
            this.captionPanel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.captionPanel.BackColor = System.Drawing.SystemColors.Window;
            this.captionPanel.Controls.Add(this.pictureBox1);
            this.captionPanel.Controls.Add(this.topLine);
            this.captionPanel.Controls.Add(this.captionRichTextBox);
            this.captionPanel.Location = new System.Drawing.Point(-1, -1);
            this.captionPanel.Name = "captionPanel";
            this.captionPanel.Size = new System.Drawing.Size(496, 75);
            this.captionPanel.TabIndex = 4;
            // 
            // pictureBox1
            // 
            this.pictureBox1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.pictureBox1.Image = global::RenteTo.ReportConversion.Properties.Resources.SmallTopRightBitmap;
            this.pictureBox1.Location = new System.Drawing.Point(425, 10);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new System.Drawing.Size(55, 55);
            this.pictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.pictureBox1.TabIndex = 3;
            this.pictureBox1.TabStop = false;
            // 
            // topLine
            // 
            this.topLine.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.topLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.topLine.Location = new System.Drawing.Point(-1, 73);
            this.topLine.Name = "topLine";
            this.topLine.Size = new System.Drawing.Size(496, 2);
            this.topLine.TabIndex = 0;
            // 
            // captionRichTextBox
            // 
            this.captionRichTextBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.captionRichTextBox.BackColor = System.Drawing.SystemColors.Window;
            this.captionRichTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.captionRichTextBox.Location = new System.Drawing.Point(4, 6);
            this.captionRichTextBox.Name = "captionRichTextBox";
            this.captionRichTextBox.ReadOnly = true;
            this.captionRichTextBox.Size = new System.Drawing.Size(415, 60);
            this.captionRichTextBox.TabIndex = 4;
            this.captionRichTextBox.TabStop = false;
            this.captionRichTextBox.Text = "";
            // 
            // bottomLine
            // 
            this.bottomLine.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.bottomLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.bottomLine.Location = new System.Drawing.Point(-1, 305);
            this.bottomLine.Name = "bottomLine";
            this.bottomLine.Size = new System.Drawing.Size(496, 2);
            this.bottomLine.TabIndex = 5;
            // 
            // convertingReportsPanel
            // 
            this.convertingReportsPanel.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.convertingReportsPanel.Controls.Add(this.convertingTextBox);
            this.convertingReportsPanel.Controls.Add(this.convertingProgressBar);
            this.convertingReportsPanel.Location = new System.Drawing.Point(0, 75);
            this.convertingReportsPanel.Name = "convertingReportsPanel";
            this.convertingReportsPanel.Size = new System.Drawing.Size(492, 220);
            this.convertingReportsPanel.TabIndex = 8;
            this.convertingReportsPanel.Visible = false;
            // 
            // convertingTextBox
            // 
            this.convertingTextBox.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.convertingTextBox.Location = new System.Drawing.Point(3, 2);
            this.convertingTextBox.Multiline = true;
            this.convertingTextBox.Name = "convertingTextBox";
            this.convertingTextBox.ReadOnly = true;
            this.convertingTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.convertingTextBox.Size = new System.Drawing.Size(486, 186);
            this.convertingTextBox.TabIndex = 1;
            this.convertingTextBox.WordWrap = false;
            // 
            // convertingProgressBar
            // 
            this.convertingProgressBar.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.convertingProgressBar.Location = new System.Drawing.Point(3, 194);
            this.convertingProgressBar.Name = "convertingProgressBar";
            this.convertingProgressBar.Size = new System.Drawing.Size(486, 23);
            this.convertingProgressBar.TabIndex = 0;
            // 
            // connectionPanel
            // 
            this.connectionPanel.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.connectionPanel.Controls.Add(this.label2);
            this.connectionPanel.Controls.Add(this.connectionTypeComboBox);
            this.connectionPanel.Controls.Add(this.pvxDriverLogonPanel);
            this.connectionPanel.Controls.Add(this.sqlDriverLoginPanel);
            this.connectionPanel.Location = new System.Drawing.Point(-1, 75);
            this.connectionPanel.Name = "connectionPanel";
            this.connectionPanel.Size = new System.Drawing.Size(493, 220);
            this.connectionPanel.TabIndex = 2;
            this.connectionPanel.Visible = false;
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(13, 15);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(88, 13);
            this.label2.TabIndex = 1;
            this.label2.Text = "Connection Type";
            // 
            // connectionTypeComboBox
            // 
            this.connectionTypeComboBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.connectionTypeComboBox.DisplayMember = "Key";
            this.connectionTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.connectionTypeComboBox.FormattingEnabled = true;
            this.connectionTypeComboBox.Location = new System.Drawing.Point(107, 12);
            this.connectionTypeComboBox.Name = "connectionTypeComboBox";
            this.connectionTypeComboBox.Size = new System.Drawing.Size(373, 21);
            this.connectionTypeComboBox.TabIndex = 0;
            this.connectionTypeComboBox.ValueMember = "Value";
            this.connectionTypeComboBox.SelectedIndexChanged += new System.EventHandler(this.connectionTypeComboBox_SelectedIndexChanged);
            // 
            // pvxDriverLogonPanel
            // 
            this.pvxDriverLogonPanel.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.pvxDriverLogonPanel.Controls.Add(this.label11);
            this.pvxDriverLogonPanel.Controls.Add(this.pvxDirectoryTextBox);
            this.pvxDriverLogonPanel.Controls.Add(this.pvxPortNumberNumeric);
            this.pvxDriverLogonPanel.Controls.Add(this.pvxPortNumberLabel);
            this.pvxDriverLogonPanel.Controls.Add(this.pvxHostNameLabel);
            this.pvxDriverLogonPanel.Controls.Add(this.pvxHostNameTextBox);
            this.pvxDriverLogonPanel.Controls.Add(this.label5);
            this.pvxDriverLogonPanel.Controls.Add(this.label4);
            this.pvxDriverLogonPanel.Controls.Add(this.label3);
            this.pvxDriverLogonPanel.Controls.Add(this.pvxCompanyTextBox);
            this.pvxDriverLogonPanel.Controls.Add(this.pvxPasswordTextBox);
            this.pvxDriverLogonPanel.Controls.Add(this.pvxUsernameTextBox);
            this.pvxDriverLogonPanel.Location = new System.Drawing.Point(-1, 39);
            this.pvxDriverLogonPanel.Name = "pvxDriverLogonPanel";
            this.pvxDriverLogonPanel.Size = new System.Drawing.Size(493, 181);
            this.pvxDriverLogonPanel.TabIndex = 2;
            this.pvxDriverLogonPanel.Visible = false;
            // 
            // label11
            // 
            this.label11.AutoSize = true;
            this.label11.Location = new System.Drawing.Point(53, 89);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(49, 13);
            this.label11.TabIndex = 12;
            this.label11.Text = "Directory";
            // 
            // pvxDirectoryTextBox
            // 
            this.pvxDirectoryTextBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.pvxDirectoryTextBox.Location = new System.Drawing.Point(108, 86);
            this.pvxDirectoryTextBox.Name = "pvxDirectoryTextBox";
            this.pvxDirectoryTextBox.Size = new System.Drawing.Size(373, 20);
            this.pvxDirectoryTextBox.TabIndex = 3;
            // 
            // pvxPortNumberNumeric
            // 
            this.pvxPortNumberNumeric.Location = new System.Drawing.Point(108, 143);
            this.pvxPortNumberNumeric.Maximum = new decimal(new int[] {
            65535,
            0,
            0,
            0});
            this.pvxPortNumberNumeric.Name = "pvxPortNumberNumeric";
            this.pvxPortNumberNumeric.Size = new System.Drawing.Size(75, 20);
            this.pvxPortNumberNumeric.TabIndex = 5;
            this.pvxPortNumberNumeric.Value = new decimal(new int[] {
            20222,
            0,
            0,
            0});
            // 
            // pvxPortNumberLabel
            // 
            this.pvxPortNumberLabel.AutoSize = true;
            this.pvxPortNumberLabel.Location = new System.Drawing.Point(36, 145);
            this.pvxPortNumberLabel.Name = "pvxPortNumberLabel";
            this.pvxPortNumberLabel.Size = new System.Drawing.Size(66, 13);
            this.pvxPortNumberLabel.TabIndex = 9;
            this.pvxPortNumberLabel.Text = "Port Number";
            // 
            // pvxHostNameLabel
            // 
            this.pvxHostNameLabel.AutoSize = true;
            this.pvxHostNameLabel.Location = new System.Drawing.Point(42, 120);
            this.pvxHostNameLabel.Name = "pvxHostNameLabel";
            this.pvxHostNameLabel.Size = new System.Drawing.Size(60, 13);
            this.pvxHostNameLabel.TabIndex = 8;
            this.pvxHostNameLabel.Text = "Host Name";
            // 
            // pvxHostNameTextBox
            // 
            this.pvxHostNameTextBox.Location = new System.Drawing.Point(108, 117);
            this.pvxHostNameTextBox.Name = "pvxHostNameTextBox";
            this.pvxHostNameTextBox.Size = new System.Drawing.Size(150, 20);
            this.pvxHostNameTextBox.TabIndex = 4;
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(51, 63);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(51, 13);
            this.label5.TabIndex = 5;
            this.label5.Text = "Company";
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(49, 37);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(53, 13);
            this.label4.TabIndex = 4;
            this.label4.Text = "Password";
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(42, 11);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(60, 13);
            this.label3.TabIndex = 3;
            this.label3.Text = "User Name";
            // 
            // pvxCompanyTextBox
            // 
            this.pvxCompanyTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.pvxCompanyTextBox.Location = new System.Drawing.Point(108, 60);
            this.pvxCompanyTextBox.MaxLength = 3;
            this.pvxCompanyTextBox.Name = "pvxCompanyTextBox";
            this.pvxCompanyTextBox.Size = new System.Drawing.Size(50, 20);
            this.pvxCompanyTextBox.TabIndex = 2;
            // 
            // pvxPasswordTextBox
            // 
            this.pvxPasswordTextBox.Location = new System.Drawing.Point(108, 34);
            this.pvxPasswordTextBox.Name = "pvxPasswordTextBox";
            this.pvxPasswordTextBox.PasswordChar = '●';
            this.pvxPasswordTextBox.Size = new System.Drawing.Size(150, 20);
            this.pvxPasswordTextBox.TabIndex = 1;
            // 
            // pvxUsernameTextBox
            // 
            this.pvxUsernameTextBox.Location = new System.Drawing.Point(108, 8);
            this.pvxUsernameTextBox.Name = "pvxUsernameTextBox";
            this.pvxUsernameTextBox.Size = new System.Drawing.Size(150, 20);
            this.pvxUsernameTextBox.TabIndex = 0;
            // 
            // sqlDriverLoginPanel
            // 
            this.sqlDriverLoginPanel.Controls.Add(this.label10);
            this.sqlDriverLoginPanel.Controls.Add(this.label9);
            this.sqlDriverLoginPanel.Controls.Add(this.label8);
            this.sqlDriverLoginPanel.Controls.Add(this.label7);
            this.sqlDriverLoginPanel.Controls.Add(this.label6);
            this.sqlDriverLoginPanel.Controls.Add(this.sqlCompanyTextBox);
            this.sqlDriverLoginPanel.Controls.Add(this.sqlPasswordTextBox);
            this.sqlDriverLoginPanel.Controls.Add(this.sqlUsernameTextBox);
            this.sqlDriverLoginPanel.Controls.Add(this.sqlAuthenticationComboBox);
            this.sqlDriverLoginPanel.Controls.Add(this.sqlServerNameTextBox);
            this.sqlDriverLoginPanel.Location = new System.Drawing.Point(-1, 39);
            this.sqlDriverLoginPanel.Name = "sqlDriverLoginPanel";
            this.sqlDriverLoginPanel.Size = new System.Drawing.Size(493, 181);
            this.sqlDriverLoginPanel.TabIndex = 11;
            this.sqlDriverLoginPanel.Visible = false;
            // 
            // label10
            // 
            this.label10.AutoSize = true;
            this.label10.Location = new System.Drawing.Point(51, 121);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(51, 13);
            this.label10.TabIndex = 9;
            this.label10.Text = "Company";
            this.label10.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // label9
            // 
            this.label9.AutoSize = true;
            this.label9.Location = new System.Drawing.Point(49, 90);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(53, 13);
            this.label9.TabIndex = 8;
            this.label9.Text = "Password";
            this.label9.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // label8
            // 
            this.label8.AutoSize = true;
            this.label8.Location = new System.Drawing.Point(42, 64);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(60, 13);
            this.label8.TabIndex = 7;
            this.label8.Text = "User Name";
            this.label8.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(27, 37);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(75, 13);
            this.label7.TabIndex = 6;
            this.label7.Text = "Authentication";
            this.label7.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(33, 11);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(69, 13);
            this.label6.TabIndex = 5;
            this.label6.Text = "Server Name";
            this.label6.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // sqlCompanyTextBox
            // 
            this.sqlCompanyTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.sqlCompanyTextBox.Location = new System.Drawing.Point(108, 118);
            this.sqlCompanyTextBox.MaxLength = 3;
            this.sqlCompanyTextBox.Name = "sqlCompanyTextBox";
            this.sqlCompanyTextBox.Size = new System.Drawing.Size(50, 20);
            this.sqlCompanyTextBox.TabIndex = 4;
            // 
            // sqlPasswordTextBox
            // 
            this.sqlPasswordTextBox.Location = new System.Drawing.Point(123, 87);
            this.sqlPasswordTextBox.Name = "sqlPasswordTextBox";
            this.sqlPasswordTextBox.PasswordChar = '●';
            this.sqlPasswordTextBox.Size = new System.Drawing.Size(235, 20);
            this.sqlPasswordTextBox.TabIndex = 3;
            // 
            // sqlUsernameTextBox
            // 
            this.sqlUsernameTextBox.Location = new System.Drawing.Point(123, 61);
            this.sqlUsernameTextBox.Name = "sqlUsernameTextBox";
            this.sqlUsernameTextBox.Size = new System.Drawing.Size(235, 20);
            this.sqlUsernameTextBox.TabIndex = 0;
            // 
            // sqlAuthenticationComboBox
            // 
            this.sqlAuthenticationComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.sqlAuthenticationComboBox.FormattingEnabled = true;
            this.sqlAuthenticationComboBox.Items.AddRange(new object[] {
            "Windows Authentication",
            "SQL Server Authentication"});
            this.sqlAuthenticationComboBox.Location = new System.Drawing.Point(108, 34);
            this.sqlAuthenticationComboBox.Name = "sqlAuthenticationComboBox";
            this.sqlAuthenticationComboBox.Size = new System.Drawing.Size(250, 21);
            this.sqlAuthenticationComboBox.TabIndex = 1;
            this.sqlAuthenticationComboBox.SelectedIndexChanged += new System.EventHandler(this.sqlAuthenticationComboBox_SelectedIndexChanged);
            // 
            // sqlServerNameTextBox
            // 
            this.sqlServerNameTextBox.Location = new System.Drawing.Point(108, 8);
            this.sqlServerNameTextBox.Name = "sqlServerNameTextBox";
            this.sqlServerNameTextBox.Size = new System.Drawing.Size(250, 20);
            this.sqlServerNameTextBox.TabIndex = 0;
            // 
            // textPanel
            // 
            this.textPanel.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.textPanel.BackColor = System.Drawing.SystemColors.Window;
            this.textPanel.Controls.Add(this.bigRichTextBox);
            this.textPanel.Controls.Add(this.pictureBox2);
            this.textPanel.Location = new System.Drawing.Point(-1, -1);
            this.textPanel.Name = "textPanel";
            this.textPanel.Size = new System.Drawing.Size(496, 305);
            this.textPanel.TabIndex = 10;
            // 
            // bigRichTextBox
            // 
            this.bigRichTextBox.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.bigRichTextBox.BackColor = System.Drawing.SystemColors.Window;
            this.bigRichTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.bigRichTextBox.Location = new System.Drawing.Point(168, 10);
            this.bigRichTextBox.Name = "bigRichTextBox";
            this.bigRichTextBox.ReadOnly = true;
            this.bigRichTextBox.Size = new System.Drawing.Size(317, 283);
            this.bigRichTextBox.TabIndex = 4;
            this.bigRichTextBox.TabStop = false;
            this.bigRichTextBox.Text = "bigRichTextBox";
            // 
            // pictureBox2
            // 
            this.pictureBox2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left)));
            this.pictureBox2.BackColor = System.Drawing.Color.Green;
            this.pictureBox2.Image = global::RenteTo.ReportConversion.Properties.Resources.BigLeftSideBitmap;
            this.pictureBox2.Location = new System.Drawing.Point(-1, 0);
            this.pictureBox2.Name = "pictureBox2";
            this.pictureBox2.Size = new System.Drawing.Size(163, 313);
            this.pictureBox2.TabIndex = 0;
            this.pictureBox2.TabStop = false;
            // 
            // mainForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.ClientSize = new System.Drawing.Size(492, 348);
            this.Controls.Add(this.textPanel);
            this.Controls.Add(this.bottomLine);
            this.Controls.Add(this.cancelButton);
            this.Controls.Add(this.backButton);
            this.Controls.Add(this.nextButton);
            this.Controls.Add(this.captionPanel);
            this.Controls.Add(this.convertingReportsPanel);
            this.Controls.Add(this.connectionPanel);
            this.Controls.Add(this.selectReportsPanel);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "mainForm";
            this.Text = "Sage 100 Crystal Report Conversion Wizard";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.mainForm_FormClosing);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.mainForm_FormClosed);
            this.Load += new System.EventHandler(this.mainForm_Load);
            this.selectReportsPanel.ResumeLayout(false);
            this.selectReportsPanel.PerformLayout();
            this.captionPanel.ResumeLayout(false);
            this.captionPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.convertingReportsPanel.ResumeLayout(false);
            this.convertingReportsPanel.PerformLayout();
            this.connectionPanel.ResumeLayout(false);
            this.connectionPanel.PerformLayout();
            this.pvxDriverLogonPanel.ResumeLayout(false);
            this.pvxDriverLogonPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pvxPortNumberNumeric)).EndInit();
            this.sqlDriverLoginPanel.ResumeLayout(false);
            this.sqlDriverLoginPanel.PerformLayout();
            this.textPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox2)).EndInit();
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.Panel selectReportsPanel;
        private System.Windows.Forms.Button nextButton;
        private System.Windows.Forms.Button backButton;
        private System.Windows.Forms.Button cancelButton;
        private System.Windows.Forms.TextBox reportPathTextBox;
        private System.Windows.Forms.Button reportClearButton;
        private System.Windows.Forms.Button reportSelectAllButton;
        private System.Windows.Forms.Button reportSearchButton;
        private System.Windows.Forms.Button reportPathBrowseButton;
        private System.Windows.Forms.Panel captionPanel;
        private System.Windows.Forms.Label bottomLine;
        private System.Windows.Forms.Label topLine;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ListView reportListView;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        private System.Windows.Forms.Label reportSearchProgressLabel;
        private System.Windows.Forms.Panel convertingReportsPanel;
        private System.Windows.Forms.TextBox convertingTextBox;
        private System.Windows.Forms.ProgressBar convertingProgressBar;
        private System.Windows.Forms.Panel connectionPanel;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.ComboBox connectionTypeComboBox;
        private System.Windows.Forms.Panel pvxDriverLogonPanel;
        private System.Windows.Forms.NumericUpDown pvxPortNumberNumeric;
        private System.Windows.Forms.Label pvxPortNumberLabel;
        private System.Windows.Forms.Label pvxHostNameLabel;
        private System.Windows.Forms.TextBox pvxHostNameTextBox;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox pvxCompanyTextBox;
        private System.Windows.Forms.TextBox pvxPasswordTextBox;
        private System.Windows.Forms.TextBox pvxUsernameTextBox;
        private System.Windows.Forms.Panel sqlDriverLoginPanel;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.TextBox sqlCompanyTextBox;
        private System.Windows.Forms.TextBox sqlPasswordTextBox;
        private System.Windows.Forms.TextBox sqlUsernameTextBox;
        private System.Windows.Forms.ComboBox sqlAuthenticationComboBox;
        private System.Windows.Forms.TextBox sqlServerNameTextBox;
        private System.Windows.Forms.PictureBox pictureBox1;
        private System.Windows.Forms.Panel textPanel;
        private System.Windows.Forms.PictureBox pictureBox2;
        private System.Windows.Forms.RichTextBox bigRichTextBox;
        private System.Windows.Forms.RichTextBox captionRichTextBox;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.TextBox pvxDirectoryTextBox;
    }
}
