/*
 * Runs a three-tab Windows Forms window for logging parcel arrivals: one tab mails notices, one
 * tab lists unclaimed parcels and takes claims, and one tab edits the stored settings. The
 * constructor copies the saved settings into the settings tab, creates the shared `parser` and
 * calls `DataRefresh`, which fills the parcel-code combo. Picking a code splits its receiver name
 * into the search fields. A search fills `ReceiverTable`, and sending mail reads the selected grid
 * row into a `Receiver`. Both claim buttons pass `parser.ParseClaimed` a three-string array and
 * then rebuild the unclaimed grid. A timer checks for unclaimed parcels and warns at most once per
 * day.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows.Forms;
using System.IO;

namespace PostinVastaanotto
{
    public class PostHandling : Form
    {
        private TabControl Interface;
        private TabPage SndMessage;
        private DataGridView FirstReceiverGrid;
        private Label FirstCodeLabel;
        private ComboBox FirstCodeCombo;
        private Label FirstNameLabel;
        private TabPage Unclaimed;
        private TabPage ProgramSetting;
        private Label ThirdEmailTextLabel;
        private Label ThirdFolderAddressLabel;
        private TextBox ThirdFolderAddress;
        private RichTextBox ThirdEmailMessage;
        private Button ThirdSaveSettings;
        /// <summary>
        /// Holds the two tables the grids bind to: `ReceiverTable` for search results and
        /// `EmailedTable` for unclaimed parcels.
        /// </summary>
        private DataSet DataGridDataset;
        /// <summary>
        /// Its column names Nimi, Osasto, Sähköposti and Puhelin are the keys `FirstSendMail_Click`
        /// reads cells by, so renaming a column breaks sending.
        /// </summary>
        private DataTable ReceiverTable;
        private DataColumn ReceiverName;
        private DataColumn ReceiverDepartment;
        private DataColumn ReceiverEmail;
        private DataColumn ReceiverPhone;
        private Button FirstSearchButton;
        private TextBox FirstRecipientNameSearch;
        private Button FirstSendMail;
        private DataGridView SecondNotClaimedDataView;
        private TextBox FirstRecipientLastNameSearch;
        private Label FirstLastNameLabel;
        private Label ThirdColdLabel;
        private TextBox ThirdEmailColdTopic;
        private Label ThirdEmailLabel;
        private TextBox ThirdEmailTopic;
        /// <summary>
        /// The column order is code, name, email, phone. `SecondPickedUp_Click` reads `Cells[0]` as
        /// the parcel code, so the code column must stay first.
        /// </summary>
        private DataTable EmailedTable;
        private DataColumn Package;
        private DataColumn EmailName;
        private DataColumn Email;
        private DataColumn Phone;
        private Button FirstButtonRefresh;
        private Label ThirdLabelTags;
        /// <summary>
        /// Ticks every 300000 ms, which is five minutes. It is enabled from construction, so checks
        /// start as soon as the form exists.
        /// </summary>
        private System.Windows.Forms.Timer WarningTimer;
        private TextBox SecondName;
        private Label SecondNameLabel;
        private Button SecondPickedUp;
        private Button SecondClaimedCSVButton;
        private TextBox SecondStartDate;
        private Label SecondStartLabel;
        private TextBox FirstClaimText;
        private Label FirstClaimLabel;
        private Button FirstConfirmClaimed;


        /// <summary>
        /// Shared by refresh, claiming and the warning timer. `FirstCodeCombo_SelectedIndexChanged`
        /// builds its own separate `DataParser` instead.
        /// </summary>
        private DataParser parser;

        /// <summary>
        /// `components` owns `WarningTimer`, because the timer was created with that container, so
        /// disposing it also stops the timer.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        // Kaikki Windows formien generoimat asiat.
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PostHandling));
            this.Interface = new System.Windows.Forms.TabControl();
            this.SndMessage = new System.Windows.Forms.TabPage();
            this.FirstClaimText = new System.Windows.Forms.TextBox();
            this.FirstClaimLabel = new System.Windows.Forms.Label();
            this.FirstConfirmClaimed = new System.Windows.Forms.Button();
            this.FirstButtonRefresh = new System.Windows.Forms.Button();
            this.FirstRecipientLastNameSearch = new System.Windows.Forms.TextBox();
            this.FirstLastNameLabel = new System.Windows.Forms.Label();
            this.FirstSendMail = new System.Windows.Forms.Button();
            this.FirstSearchButton = new System.Windows.Forms.Button();
            this.FirstRecipientNameSearch = new System.Windows.Forms.TextBox();
            this.FirstReceiverGrid = new System.Windows.Forms.DataGridView();
            this.FirstCodeLabel = new System.Windows.Forms.Label();
            this.FirstCodeCombo = new System.Windows.Forms.ComboBox();
            this.FirstNameLabel = new System.Windows.Forms.Label();
            this.Unclaimed = new System.Windows.Forms.TabPage();
            this.SecondClaimedCSVButton = new System.Windows.Forms.Button();
            this.SecondStartDate = new System.Windows.Forms.TextBox();
            this.SecondStartLabel = new System.Windows.Forms.Label();
            this.SecondName = new System.Windows.Forms.TextBox();
            this.SecondNameLabel = new System.Windows.Forms.Label();
            this.SecondPickedUp = new System.Windows.Forms.Button();
            this.SecondNotClaimedDataView = new System.Windows.Forms.DataGridView();
            this.ProgramSetting = new System.Windows.Forms.TabPage();
            this.ThirdLabelTags = new System.Windows.Forms.Label();
            this.ThirdColdLabel = new System.Windows.Forms.Label();
            this.ThirdEmailColdTopic = new System.Windows.Forms.TextBox();
            this.ThirdEmailLabel = new System.Windows.Forms.Label();
            this.ThirdEmailTopic = new System.Windows.Forms.TextBox();
            this.ThirdSaveSettings = new System.Windows.Forms.Button();
            this.ThirdEmailTextLabel = new System.Windows.Forms.Label();
            this.ThirdFolderAddressLabel = new System.Windows.Forms.Label();
            this.ThirdFolderAddress = new System.Windows.Forms.TextBox();
            this.ThirdEmailMessage = new System.Windows.Forms.RichTextBox();
            this.DataGridDataset = new System.Data.DataSet();
            this.ReceiverTable = new System.Data.DataTable();
            this.ReceiverName = new System.Data.DataColumn();
            this.ReceiverDepartment = new System.Data.DataColumn();
            this.ReceiverEmail = new System.Data.DataColumn();
            this.ReceiverPhone = new System.Data.DataColumn();
            this.EmailedTable = new System.Data.DataTable();
            this.Package = new System.Data.DataColumn();
            this.EmailName = new System.Data.DataColumn();
            this.Email = new System.Data.DataColumn();
            this.Phone = new System.Data.DataColumn();
            this.WarningTimer = new System.Windows.Forms.Timer(this.components);
            this.Interface.SuspendLayout();
            this.SndMessage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.FirstReceiverGrid)).BeginInit();
            this.Unclaimed.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.SecondNotClaimedDataView)).BeginInit();
            this.ProgramSetting.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.DataGridDataset)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReceiverTable)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EmailedTable)).BeginInit();
            this.SuspendLayout();
            // 
            // Interface
            // 
            this.Interface.Controls.Add(this.SndMessage);
            this.Interface.Controls.Add(this.Unclaimed);
            this.Interface.Controls.Add(this.ProgramSetting);
            this.Interface.Location = new System.Drawing.Point(1, 1);
            this.Interface.Name = "Interface";
            this.Interface.SelectedIndex = 0;
            this.Interface.Size = new System.Drawing.Size(477, 339);
            this.Interface.TabIndex = 0;
            this.Interface.SelectedIndexChanged += new System.EventHandler(this.Interface_SelectedIndexChanged);
            // 
            // SndMessage
            // 
            this.SndMessage.Controls.Add(this.FirstClaimText);
            this.SndMessage.Controls.Add(this.FirstClaimLabel);
            this.SndMessage.Controls.Add(this.FirstConfirmClaimed);
            this.SndMessage.Controls.Add(this.FirstButtonRefresh);
            this.SndMessage.Controls.Add(this.FirstRecipientLastNameSearch);
            this.SndMessage.Controls.Add(this.FirstLastNameLabel);
            this.SndMessage.Controls.Add(this.FirstSendMail);
            this.SndMessage.Controls.Add(this.FirstSearchButton);
            this.SndMessage.Controls.Add(this.FirstRecipientNameSearch);
            this.SndMessage.Controls.Add(this.FirstReceiverGrid);
            this.SndMessage.Controls.Add(this.FirstCodeLabel);
            this.SndMessage.Controls.Add(this.FirstCodeCombo);
            this.SndMessage.Controls.Add(this.FirstNameLabel);
            this.SndMessage.Location = new System.Drawing.Point(4, 22);
            this.SndMessage.Name = "SndMessage";
            this.SndMessage.Padding = new System.Windows.Forms.Padding(3);
            this.SndMessage.Size = new System.Drawing.Size(469, 313);
            this.SndMessage.TabIndex = 0;
            this.SndMessage.Text = "Viestin lähetys";
            this.SndMessage.UseVisualStyleBackColor = true;
            // 
            // FirstClaimText
            // 
            this.FirstClaimText.Location = new System.Drawing.Point(10, 61);
            this.FirstClaimText.Name = "FirstClaimText";
            this.FirstClaimText.Size = new System.Drawing.Size(203, 20);
            this.FirstClaimText.TabIndex = 18;
            // 
            // FirstClaimLabel
            // 
            this.FirstClaimLabel.AutoSize = true;
            this.FirstClaimLabel.Location = new System.Drawing.Point(7, 45);
            this.FirstClaimLabel.Name = "FirstClaimLabel";
            this.FirstClaimLabel.Size = new System.Drawing.Size(75, 13);
            this.FirstClaimLabel.TabIndex = 17;
            this.FirstClaimLabel.Text = "Kuittaajan nimi";
            // 
            // FirstConfirmClaimed
            // 
            this.FirstConfirmClaimed.Location = new System.Drawing.Point(230, 54);
            this.FirstConfirmClaimed.Name = "FirstConfirmClaimed";
            this.FirstConfirmClaimed.Size = new System.Drawing.Size(92, 27);
            this.FirstConfirmClaimed.TabIndex = 16;
            this.FirstConfirmClaimed.Text = "Kuittaa haetuksi";
            this.FirstConfirmClaimed.UseVisualStyleBackColor = true;
            this.FirstConfirmClaimed.Click += new System.EventHandler(this.FirstConfirmClaimed_Click);
            // 
            // FirstButtonRefresh
            // 
            this.FirstButtonRefresh.Location = new System.Drawing.Point(370, 13);
            this.FirstButtonRefresh.Name = "FirstButtonRefresh";
            this.FirstButtonRefresh.Size = new System.Drawing.Size(84, 27);
            this.FirstButtonRefresh.TabIndex = 13;
            this.FirstButtonRefresh.Text = "Päivitä";
            this.FirstButtonRefresh.UseVisualStyleBackColor = true;
            this.FirstButtonRefresh.Click += new System.EventHandler(this.FirstButtonRefresh_Click);
            // 
            // FirstRecipientLastNameSearch
            // 
            this.FirstRecipientLastNameSearch.Location = new System.Drawing.Point(149, 100);
            this.FirstRecipientLastNameSearch.Name = "FirstRecipientLastNameSearch";
            this.FirstRecipientLastNameSearch.Size = new System.Drawing.Size(120, 20);
            this.FirstRecipientLastNameSearch.TabIndex = 10;
            // 
            // FirstLastNameLabel
            // 
            this.FirstLastNameLabel.AutoSize = true;
            this.FirstLastNameLabel.Location = new System.Drawing.Point(146, 84);
            this.FirstLastNameLabel.Name = "FirstLastNameLabel";
            this.FirstLastNameLabel.Size = new System.Drawing.Size(87, 13);
            this.FirstLastNameLabel.TabIndex = 12;
            this.FirstLastNameLabel.Text = "Hakijan sukunimi";
            // 
            // FirstSendMail
            // 
            this.FirstSendMail.Location = new System.Drawing.Point(362, 93);
            this.FirstSendMail.Name = "FirstSendMail";
            this.FirstSendMail.Size = new System.Drawing.Size(92, 27);
            this.FirstSendMail.TabIndex = 12;
            this.FirstSendMail.Text = "Lähetä posti";
            this.FirstSendMail.UseVisualStyleBackColor = true;
            this.FirstSendMail.Click += new System.EventHandler(this.FirstSendMail_Click);
            // 
            // FirstSearchButton
            // 
            this.FirstSearchButton.Location = new System.Drawing.Point(313, 93);
            this.FirstSearchButton.Name = "FirstSearchButton";
            this.FirstSearchButton.Size = new System.Drawing.Size(43, 27);
            this.FirstSearchButton.TabIndex = 11;
            this.FirstSearchButton.Text = "Hae";
            this.FirstSearchButton.UseVisualStyleBackColor = true;
            this.FirstSearchButton.Click += new System.EventHandler(this.FirstSearchButton_Click);
            // 
            // FirstRecipientNameSearch
            // 
            this.FirstRecipientNameSearch.Location = new System.Drawing.Point(10, 100);
            this.FirstRecipientNameSearch.Name = "FirstRecipientNameSearch";
            this.FirstRecipientNameSearch.Size = new System.Drawing.Size(120, 20);
            this.FirstRecipientNameSearch.TabIndex = 9;
            // 
            // FirstReceiverGrid
            // 
            this.FirstReceiverGrid.AllowUserToAddRows = false;
            this.FirstReceiverGrid.AllowUserToDeleteRows = false;
            this.FirstReceiverGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.FirstReceiverGrid.Location = new System.Drawing.Point(10, 124);
            this.FirstReceiverGrid.MultiSelect = false;
            this.FirstReceiverGrid.Name = "FirstReceiverGrid";
            this.FirstReceiverGrid.ReadOnly = true;
            this.FirstReceiverGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.FirstReceiverGrid.Size = new System.Drawing.Size(444, 179);
            this.FirstReceiverGrid.TabIndex = 8;
            // 
            // FirstCodeLabel
            // 
            this.FirstCodeLabel.AutoSize = true;
            this.FirstCodeLabel.Location = new System.Drawing.Point(7, 3);
            this.FirstCodeLabel.Name = "FirstCodeLabel";
            this.FirstCodeLabel.Size = new System.Drawing.Size(66, 13);
            this.FirstCodeLabel.TabIndex = 3;
            this.FirstCodeLabel.Text = "Pakettikoodi";
            // 
            // FirstCodeCombo
            // 
            this.FirstCodeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.FirstCodeCombo.FormattingEnabled = true;
            this.FirstCodeCombo.Location = new System.Drawing.Point(10, 19);
            this.FirstCodeCombo.Name = "FirstCodeCombo";
            this.FirstCodeCombo.Size = new System.Drawing.Size(346, 21);
            this.FirstCodeCombo.TabIndex = 2;
            this.FirstCodeCombo.SelectedIndexChanged += new System.EventHandler(this.FirstCodeCombo_SelectedIndexChanged);
            // 
            // FirstNameLabel
            // 
            this.FirstNameLabel.AutoSize = true;
            this.FirstNameLabel.Location = new System.Drawing.Point(7, 84);
            this.FirstNameLabel.Name = "FirstNameLabel";
            this.FirstNameLabel.Size = new System.Drawing.Size(79, 13);
            this.FirstNameLabel.TabIndex = 1;
            this.FirstNameLabel.Text = "Hakijan etunimi";
            // 
            // Unclaimed
            // 
            this.Unclaimed.Controls.Add(this.SecondClaimedCSVButton);
            this.Unclaimed.Controls.Add(this.SecondStartDate);
            this.Unclaimed.Controls.Add(this.SecondStartLabel);
            this.Unclaimed.Controls.Add(this.SecondName);
            this.Unclaimed.Controls.Add(this.SecondNameLabel);
            this.Unclaimed.Controls.Add(this.SecondPickedUp);
            this.Unclaimed.Controls.Add(this.SecondNotClaimedDataView);
            this.Unclaimed.Location = new System.Drawing.Point(4, 22);
            this.Unclaimed.Name = "Unclaimed";
            this.Unclaimed.Padding = new System.Windows.Forms.Padding(3);
            this.Unclaimed.Size = new System.Drawing.Size(469, 313);
            this.Unclaimed.TabIndex = 1;
            this.Unclaimed.Text = "Hakemattoma";
            this.Unclaimed.UseVisualStyleBackColor = true;
            // 
            // SecondClaimedCSVButton
            // 
            this.SecondClaimedCSVButton.Location = new System.Drawing.Point(104, 28);
            this.SecondClaimedCSVButton.Name = "SecondClaimedCSVButton";
            this.SecondClaimedCSVButton.Size = new System.Drawing.Size(92, 27);
            this.SecondClaimedCSVButton.TabIndex = 20;
            this.SecondClaimedCSVButton.Text = "Haetut CSV";
            this.SecondClaimedCSVButton.UseVisualStyleBackColor = true;
            this.SecondClaimedCSVButton.Click += new System.EventHandler(this.SecondClaimedCSVButton_Click);
            // 
            // SecondStartDate
            // 
            this.SecondStartDate.Location = new System.Drawing.Point(7, 35);
            this.SecondStartDate.Name = "SecondStartDate";
            this.SecondStartDate.Size = new System.Drawing.Size(91, 20);
            this.SecondStartDate.TabIndex = 17;
            // 
            // SecondStartLabel
            // 
            this.SecondStartLabel.AutoSize = true;
            this.SecondStartLabel.Location = new System.Drawing.Point(4, 14);
            this.SecondStartLabel.Name = "SecondStartLabel";
            this.SecondStartLabel.Size = new System.Drawing.Size(88, 13);
            this.SecondStartLabel.TabIndex = 16;
            this.SecondStartLabel.Text = "Hakupäivämäärä";
            // 
            // SecondName
            // 
            this.SecondName.Location = new System.Drawing.Point(7, 74);
            this.SecondName.Name = "SecondName";
            this.SecondName.Size = new System.Drawing.Size(203, 20);
            this.SecondName.TabIndex = 15;
            // 
            // SecondNameLabel
            // 
            this.SecondNameLabel.AutoSize = true;
            this.SecondNameLabel.Location = new System.Drawing.Point(4, 58);
            this.SecondNameLabel.Name = "SecondNameLabel";
            this.SecondNameLabel.Size = new System.Drawing.Size(75, 13);
            this.SecondNameLabel.TabIndex = 14;
            this.SecondNameLabel.Text = "Kuittaajan nimi";
            // 
            // SecondPickedUp
            // 
            this.SecondPickedUp.Location = new System.Drawing.Point(227, 67);
            this.SecondPickedUp.Name = "SecondPickedUp";
            this.SecondPickedUp.Size = new System.Drawing.Size(92, 27);
            this.SecondPickedUp.TabIndex = 13;
            this.SecondPickedUp.Text = "Kuittaa haetuksi";
            this.SecondPickedUp.UseVisualStyleBackColor = true;
            this.SecondPickedUp.Click += new System.EventHandler(this.SecondPickedUp_Click);
            // 
            // SecondNotClaimedDataView
            // 
            this.SecondNotClaimedDataView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.SecondNotClaimedDataView.Location = new System.Drawing.Point(6, 100);
            this.SecondNotClaimedDataView.MultiSelect = false;
            this.SecondNotClaimedDataView.Name = "SecondNotClaimedDataView";
            this.SecondNotClaimedDataView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.SecondNotClaimedDataView.Size = new System.Drawing.Size(455, 203);
            this.SecondNotClaimedDataView.TabIndex = 0;
            // 
            // ProgramSetting
            // 
            this.ProgramSetting.Controls.Add(this.ThirdLabelTags);
            this.ProgramSetting.Controls.Add(this.ThirdColdLabel);
            this.ProgramSetting.Controls.Add(this.ThirdEmailColdTopic);
            this.ProgramSetting.Controls.Add(this.ThirdEmailLabel);
            this.ProgramSetting.Controls.Add(this.ThirdEmailTopic);
            this.ProgramSetting.Controls.Add(this.ThirdSaveSettings);
            this.ProgramSetting.Controls.Add(this.ThirdEmailTextLabel);
            this.ProgramSetting.Controls.Add(this.ThirdFolderAddressLabel);
            this.ProgramSetting.Controls.Add(this.ThirdFolderAddress);
            this.ProgramSetting.Controls.Add(this.ThirdEmailMessage);
            this.ProgramSetting.Location = new System.Drawing.Point(4, 22);
            this.ProgramSetting.Name = "ProgramSetting";
            this.ProgramSetting.Size = new System.Drawing.Size(469, 313);
            this.ProgramSetting.TabIndex = 2;
            this.ProgramSetting.Text = "Asetukset";
            this.ProgramSetting.UseVisualStyleBackColor = true;
            // 
            // ThirdLabelTags
            // 
            this.ThirdLabelTags.AutoSize = true;
            this.ThirdLabelTags.Location = new System.Drawing.Point(7, 280);
            this.ThirdLabelTags.Name = "ThirdLabelTags";
            this.ThirdLabelTags.Size = new System.Drawing.Size(308, 26);
            this.ThirdLabelTags.TabIndex = 9;
            this.ThirdLabelTags.Text = "Tagit: #CODE# = Paketin koodi #RECEIVER# = Paketin saaja \r\n#SENDER# = Paketin läh" +
    "ettäjä";
            // 
            // ThirdColdLabel
            // 
            this.ThirdColdLabel.AutoSize = true;
            this.ThirdColdLabel.Location = new System.Drawing.Point(7, 86);
            this.ThirdColdLabel.Name = "ThirdColdLabel";
            this.ThirdColdLabel.Size = new System.Drawing.Size(109, 13);
            this.ThirdColdLabel.TabIndex = 8;
            this.ThirdColdLabel.Text = "Otsikko kylmäkuljetus";
            // 
            // ThirdEmailColdTopic
            // 
            this.ThirdEmailColdTopic.Location = new System.Drawing.Point(7, 102);
            this.ThirdEmailColdTopic.Name = "ThirdEmailColdTopic";
            this.ThirdEmailColdTopic.Size = new System.Drawing.Size(416, 20);
            this.ThirdEmailColdTopic.TabIndex = 7;
            // 
            // ThirdEmailLabel
            // 
            this.ThirdEmailLabel.AutoSize = true;
            this.ThirdEmailLabel.Location = new System.Drawing.Point(7, 47);
            this.ThirdEmailLabel.Name = "ThirdEmailLabel";
            this.ThirdEmailLabel.Size = new System.Drawing.Size(82, 13);
            this.ThirdEmailLabel.TabIndex = 6;
            this.ThirdEmailLabel.Text = "Otsikko kuljetus";
            // 
            // ThirdEmailTopic
            // 
            this.ThirdEmailTopic.Location = new System.Drawing.Point(7, 63);
            this.ThirdEmailTopic.Name = "ThirdEmailTopic";
            this.ThirdEmailTopic.Size = new System.Drawing.Size(416, 20);
            this.ThirdEmailTopic.TabIndex = 5;
            // 
            // ThirdSaveSettings
            // 
            this.ThirdSaveSettings.Location = new System.Drawing.Point(349, 275);
            this.ThirdSaveSettings.Name = "ThirdSaveSettings";
            this.ThirdSaveSettings.Size = new System.Drawing.Size(74, 28);
            this.ThirdSaveSettings.TabIndex = 4;
            this.ThirdSaveSettings.Text = "Save";
            this.ThirdSaveSettings.UseVisualStyleBackColor = true;
            this.ThirdSaveSettings.Click += new System.EventHandler(this.ThirdSaveSettings_Click);
            // 
            // ThirdEmailTextLabel
            // 
            this.ThirdEmailTextLabel.AutoSize = true;
            this.ThirdEmailTextLabel.Location = new System.Drawing.Point(7, 125);
            this.ThirdEmailTextLabel.Name = "ThirdEmailTextLabel";
            this.ThirdEmailTextLabel.Size = new System.Drawing.Size(58, 13);
            this.ThirdEmailTextLabel.TabIndex = 3;
            this.ThirdEmailTextLabel.Text = "Viestipohja";
            // 
            // ThirdFolderAddressLabel
            // 
            this.ThirdFolderAddressLabel.AutoSize = true;
            this.ThirdFolderAddressLabel.Location = new System.Drawing.Point(7, 8);
            this.ThirdFolderAddressLabel.Name = "ThirdFolderAddressLabel";
            this.ThirdFolderAddressLabel.Size = new System.Drawing.Size(96, 13);
            this.ThirdFolderAddressLabel.TabIndex = 2;
            this.ThirdFolderAddressLabel.Text = "Tiedostohakemisto";
            // 
            // ThirdFolderAddress
            // 
            this.ThirdFolderAddress.Location = new System.Drawing.Point(7, 24);
            this.ThirdFolderAddress.Name = "ThirdFolderAddress";
            this.ThirdFolderAddress.Size = new System.Drawing.Size(416, 20);
            this.ThirdFolderAddress.TabIndex = 1;
            // 
            // ThirdEmailMessage
            // 
            this.ThirdEmailMessage.Location = new System.Drawing.Point(7, 141);
            this.ThirdEmailMessage.Name = "ThirdEmailMessage";
            this.ThirdEmailMessage.Size = new System.Drawing.Size(416, 136);
            this.ThirdEmailMessage.TabIndex = 0;
            this.ThirdEmailMessage.Text = "";
            // 
            // DataGridDataset
            // 
            this.DataGridDataset.DataSetName = "DataGridData";
            this.DataGridDataset.Tables.AddRange(new System.Data.DataTable[] {
            this.ReceiverTable,
            this.EmailedTable});
            // 
            // ReceiverTable
            // 
            this.ReceiverTable.Columns.AddRange(new System.Data.DataColumn[] {
            this.ReceiverName,
            this.ReceiverDepartment,
            this.ReceiverEmail,
            this.ReceiverPhone});
            this.ReceiverTable.TableName = "ReceiverTable";
            // 
            // ReceiverName
            // 
            this.ReceiverName.Caption = "Nimi";
            this.ReceiverName.ColumnName = "Nimi";
            this.ReceiverName.ReadOnly = true;
            // 
            // ReceiverDepartment
            // 
            this.ReceiverDepartment.Caption = "Osasto";
            this.ReceiverDepartment.ColumnName = "Osasto";
            this.ReceiverDepartment.ReadOnly = true;
            // 
            // ReceiverEmail
            // 
            this.ReceiverEmail.Caption = "Sähköposti";
            this.ReceiverEmail.ColumnName = "Sähköposti";
            this.ReceiverEmail.ReadOnly = true;
            // 
            // ReceiverPhone
            // 
            this.ReceiverPhone.Caption = "Puhelin";
            this.ReceiverPhone.ColumnName = "Puhelin";
            this.ReceiverPhone.ReadOnly = true;
            // 
            // EmailedTable
            // 
            this.EmailedTable.Columns.AddRange(new System.Data.DataColumn[] {
            this.Package,
            this.EmailName,
            this.Email,
            this.Phone});
            this.EmailedTable.TableName = "EmailedTable";
            // 
            // Package
            // 
            this.Package.Caption = "Pakettikoodi";
            this.Package.ColumnName = "Pakettikoodi";
            // 
            // EmailName
            // 
            this.EmailName.Caption = "Nimi";
            this.EmailName.ColumnName = "Nimi";
            // 
            // Email
            // 
            this.Email.Caption = "Sähköposti";
            this.Email.ColumnName = "Sähköposti";
            // 
            // Phone
            // 
            this.Phone.Caption = "Puhelin";
            this.Phone.ColumnName = "Puhelin";
            // 
            // WarningTimer
            // 
            this.WarningTimer.Enabled = true;
            this.WarningTimer.Interval = 300000;
            this.WarningTimer.Tick += new System.EventHandler(this.WarningTimer_Tick);
            // 
            // PostHandling
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(479, 338);
            this.Controls.Add(this.Interface);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "PostHandling";
            this.Text = "Postin Vastaanotto";
            this.Interface.ResumeLayout(false);
            this.SndMessage.ResumeLayout(false);
            this.SndMessage.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.FirstReceiverGrid)).EndInit();
            this.Unclaimed.ResumeLayout(false);
            this.Unclaimed.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.SecondNotClaimedDataView)).EndInit();
            this.ProgramSetting.ResumeLayout(false);
            this.ProgramSetting.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.DataGridDataset)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReceiverTable)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EmailedTable)).EndInit();
            this.ResumeLayout(false);

        }
        // Loput luontiin
        private IContainer components = null;

        /// <summary>
        ///  Konstruktori. 
        /// </summary>
        public PostHandling()
        {
            // Alustetaan painikkeet
            InitializeComponent();

            // Asetetaan tallennetut väylät paikoilleen
            ThirdFolderAddress.Text = Properties.Settings.Default.FileFolder;
            ThirdEmailMessage.Text = Properties.Settings.Default.EmailText;
            ThirdEmailColdTopic.Text = Properties.Settings.Default.EmailCold;
            ThirdEmailTopic.Text = Properties.Settings.Default.EmailTopic;

            // Alustetaan parseri ja ladataan tiedot
            parser = new DataParser();
            // `parser` must be assigned before this call, since `DataRefresh` uses it immediately.
            DataRefresh();

        }

        /// <summary>
        /// Hakee nykyisen datan taas uudestaan ja vie sen comboboxiin
        /// </summary>
        private void DataRefresh()
        {
            // The wait cursor is set only for the parse and rebind below, and it is reset after
            // `ReturnCodes` has been bound.
            Cursor.Current = Cursors.WaitCursor;
            parser.ParseArrivals();
            parser.ParseClaimed();
            // Binding a new list selects its first entry, which runs
            // `FirstCodeCombo_SelectedIndexChanged` and overwrites both name search fields.
            FirstCodeCombo.DataSource = parser.ReturnCodes();
            Cursor.Current = Cursors.Default;
        }

        /// <summary>
        /// Kun välilehteä vaihdetaan ja hakemattomat välilehti valitaan, päivitetään sen tiedot näkyviin.
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">Unused</param>
        private void Interface_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Only switching to the unclaimed tab rebuilds its grid, so the list is current each
            // time that tab is opened.
            if (Interface.SelectedTab == Unclaimed)
            {
                UpdateUnClaimed();
            }
         }

        /// <summary>
        /// Päivittää hakemattomat DataGridView:n uudestaan hakemattomien pakettien listasta.
        /// </summary>
        void UpdateUnClaimed()
        {
            // Clear empties the rows but keeps the columns, so GetMailedArray must match the order
            // code, name, email, phone. The grid is unbound while the table is rebuilt, and bound
            // again below, so that it lists the new rows.
            SecondNotClaimedDataView.DataSource = null;
            EmailedTable.Clear();
            foreach (PostalDelivery delivery in parser.ReturnUnclaimed(false))
            {
                EmailedTable.Rows.Add(delivery.GetMailedArray());
            }
            SecondNotClaimedDataView.DataSource = EmailedTable;
        }

        /// <summary>
        /// Tallentaa asetukset 
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">unused</param>
        private void ThirdSaveSettings_Click(object sender, EventArgs e)
        {
            SaveSettings();
        }

        /// <summary>
        /// Tallentaa tiedot Settings tiedostoon
        /// </summary>
        private void SaveSettings()
        {
            // Copies all four settings fields, and `Save` then persists them.
            // `FirstSendMail_Click` calls this before sending, so the stored values match the
            // tab's current text.
            Properties.Settings.Default.FileFolder = ThirdFolderAddress.Text;
            Properties.Settings.Default.EmailText = ThirdEmailMessage.Text;
            Properties.Settings.Default.EmailTopic = ThirdEmailTopic.Text;
            Properties.Settings.Default.EmailCold = ThirdEmailColdTopic.Text;
            Properties.Settings.Default.Save();
        }

        /// <summary>
        /// Lähettää sähköpostin valitulle pakettiasiakkaalle.
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">unused</param>
        private void FirstSendMail_Click(object sender, EventArgs e)
        {
            // A missing row selection, a null cell value or an empty combo each throws inside this
            // block. The error then lands in the catch, which shows the exception message.
            try
            {
                Receiver rec = new Receiver();
                // The grid allows only one selected full row, so index 0 is the whole selection
                // when one exists.
                DataGridViewRow row = FirstReceiverGrid.SelectedRows[0];
                rec.Fullname = row.Cells["Nimi"].Value.ToString();
                rec.Department = row.Cells["Osasto"].Value.ToString();
                rec.EmailAddress = row.Cells["Sähköposti"].Value.ToString();
                rec.PhoneNumber = row.Cells["Puhelin"].Value.ToString();
                SaveSettings();
                emailsending send = new emailsending();
                // Passes the whole combo entry, not just the part before the first space that the
                // claim handlers cut out.
                send.SendEmail(FirstCodeCombo.SelectedItem.ToString(), rec);
                // The mailed parcel leaves the Pakettikoodi list.
                DataRefresh();
            }
            catch (Exception ex)
            {
                MessageBox.Show("Ongelma lähetyksessä. Tarkista, että kaikki tiedot on valittu. Virheilmoitus: " + ex.Message, "Virhe", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Hakee listaan annetulla etu- ja sukunimellä löytyvät henkilötiedot
        /// ja näyttää ne taulukossa.
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">unused</param>
        private void FirstSearchButton_Click(object sender, EventArgs e)
        {
            try
            {
                Cursor.Current = Cursors.WaitCursor;
                emailsearch search = new emailsearch();
                // `Clear` keeps the columns, so `GetArray` must yield name, department, email and
                // phone in that order.
                ReceiverTable.Clear();
                // Both fields are trimmed, which also drops the leading space the combo handler
                // leaves on multi-part last names.
                foreach (Receiver receiver in search.GetAddress(FirstRecipientNameSearch.Text.Trim(), FirstRecipientLastNameSearch.Text.Trim()))
                {
                    ReceiverTable.Rows.Add(receiver.GetArray());
                }
                FirstReceiverGrid.DataSource = ReceiverTable;
                Cursor.Current = Cursors.Default;
            }
            catch 
            {
                MessageBox.Show("Ongelma haussa. Tarkista haettava nimi.", "Virhe", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Päivittää datat uudestaan ja korvaa ne uudella datalla jos posteja on saapunut Arrivals listaan
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">unused</param>
        private void FirstButtonRefresh_Click(object sender, EventArgs e)
        {
            DataRefresh();
        }

        /// <summary>
        /// Aikakatkaisimella verrataan kellonaikaa, hakemattomia paketteja sekä viimeisintä varoituspäivää.
        /// Jos klo 15 jälkeen on hakemattomia paketteja eikä tänään ole vielä varoitettu, näytetään varoitus kerran päivässä.
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">unused</param>
        private void WarningTimer_Tick(object sender, EventArgs e)
        {
            // Gives a six-digit day-month-year string that is compared as text with the stored
            // `Warningdate`.
            string DateCheck = DateTime.Now.ToString("ddMMyy");
            int TimeCheck = DateTime.Now.Hour;
            List<PostalDelivery> list = parser.ReturnUnclaimed(false);
            // An hour above 14 means 15:00 or later. With five-minute ticks the warning appears
            // within five minutes of that, and only if at least one parcel is unclaimed.
            if (!DateCheck.Equals(Properties.Settings.Default.Warningdate) && TimeCheck > 14 && list.Count > 0)
            {
               // The date is stored before the dialog opens, so ticks that arrive while the modal
               // box is still shown see today's date and stay silent.
               Properties.Settings.Default.Warningdate = DateCheck;
               Properties.Settings.Default.Save();
               Interface.SelectedTab = Unclaimed;
               MessageBox.Show("Listan paketteja ei ole noudettu. Ota yhteyttä saajiin.", "Paketteja noutamatta.", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        /// <summary>
        /// Merkitsee paketin otetuksi ja päivittää DataGridin.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void SecondPickedUp_Click(object sender, EventArgs e)
        {
            // The grid still allows its new-row placeholder, whose cells are null. Selecting that
            // row, or nothing at all, is ignored.
            if (this.SecondNotClaimedDataView.SelectedRows.Count == 0 || this.SecondNotClaimedDataView.SelectedRows[0].Cells[0].Value == null)
            {
                return;
            }
            if (MessageBox.Show("Haluatko varmasti kuitata paketin haetuksi?", "Paketin kuittaus!", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) == DialogResult.Yes)
            {
                // Layout shared with `FirstConfirmClaimed_Click`: [0] is the claim time as day,
                // month, year, hour and minute; [1] is the parcel code; [2] is the claimer's name.
                string[] args = new string[3];
                // The claim timestamp uses the 24-hour clock.
                args[0] = DateTime.Now.ToString("ddMMyyHHmm");
                args[1] = this.SecondNotClaimedDataView.SelectedRows[0].Cells[0].Value.ToString();
                // The claimer's name is passed as typed, including when it is empty.
                args[2] = this.SecondName.Text;
                parser.ParseClaimed(args);
                // Rebuilding from `ReturnUnclaimed` after the claim keeps the grid in step with
                // the parser.
                UpdateUnClaimed();
            }
        }

        /// <summary>
        /// Tallentaa CSV muodossa haetut paketit annetulta päivämäärältä
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">unused</param>
        private void SecondClaimedCSVButton_Click(object sender, EventArgs e)
        {
            // The date text is passed unparsed, so any format checking is left to
            // `CreateClaimedCSV`.
            parser.CreateClaimedCSV(SecondStartDate.Text);
        }

        /// <summary>
        /// Combo entries hold the parcel code before the first space. That code is looked up to
        /// find the receiver, whose name then fills the search fields.
        /// </summary>
        private void FirstCodeCombo_SelectedIndexChanged(object sender, EventArgs e)
        {
            // An emptied list leaves no item selected, and the search fields are left as they are.
            if (FirstCodeCombo.SelectedItem == null)
            {
                return;
            }
            string bufferdata = FirstCodeCombo.SelectedItem.ToString();
            int plc = bufferdata.IndexOf(' ');
            // Keeps only the text before the first space. For example, "X1 rest" becomes "X1".
            bufferdata = bufferdata.Remove(plc);
            DataParser packages = new DataParser();
            PostalDelivery delivery = packages.ParseToPackage(bufferdata);
            plc = 0;
            if (delivery.receiver != null && delivery.receiver != string.Empty)
            {
                plc = delivery.receiver.IndexOf(' ');
                // A name that starts with a space gives index 0, so it goes to the single-name
                // branch unchanged.
                if (plc > 0) // Nimi koostuu välilyönnillä erotetuista osista
                {
                    string[] terms = delivery.receiver.Split(' ');
                    FirstRecipientNameSearch.Text = terms[0];
                    // Sukunimi koostuu useammasta osasta
                    if (terms.Length > 2)
                    {
                        string lastName = string.Empty;
                        for (int i = 1; terms.Length > i; ++i)
                        {
                            // Each part is joined after a space. For "A B C" this gives " B" and
                            // then " B C", and the leading space is trimmed when the search runs.
                            lastName = lastName + " " + terms[i];
                        }
                        FirstRecipientLastNameSearch.Text = lastName;
                    }
                    else
                    {
                        // Exactly two parts, as in "A B", put "B" in the last-name field.
                        FirstRecipientLastNameSearch.Text = terms[1];
                    }

                }
                else // Pelkästään yksi nimi.
                {
                    // A name with no space fills the first-name field and empties the last-name
                    // field.
                    FirstRecipientNameSearch.Text = delivery.receiver;
                    FirstRecipientLastNameSearch.Text = string.Empty;
                }
            }

        }

        private void FirstConfirmClaimed_Click(object sender, EventArgs e)
        {
            // With no parcel listed there is nothing to claim.
            if (FirstCodeCombo.SelectedItem == null)
            {
                return;
            }
            if (MessageBox.Show("Haluatko varmasti kuitata paketin haetuksi?", "Paketin kuittaus!", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) == DialogResult.Yes)
            {
                string bufferdata = FirstCodeCombo.SelectedItem.ToString();
                int plc = bufferdata.IndexOf(' ');
                string[] args = new string[3];
                args[0] = DateTime.Now.ToString("ddMMyyHHmm");
                // Only the code before the first space is recorded, unlike the full entry that the
                // send handler uses.
                args[1] = bufferdata.Remove(plc);
                args[2] = FirstClaimText.Text;
                parser.ParseClaimed(args);
                // Both refreshes run, so the claimed code leaves the unclaimed grid and the code
                // list.
                UpdateUnClaimed();
                DataRefresh();
            }
        }
        
        /// <summary>
        /// Appends one line to eventlog.log in the current working directory. The file is created
        /// if missing, and it is opened and closed on each call.
        /// </summary>
        public static void WriteLog(string text)
        {
            string path = Directory.GetCurrentDirectory();
            path += "\\eventlog.log";
            using (StreamWriter outputFile = new StreamWriter(path, true))
            {
                outputFile.WriteLine(text);
            }
        }
    }
}
