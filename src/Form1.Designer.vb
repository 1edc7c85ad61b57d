Partial Class Form1
    Inherits System.Windows.Forms.Form

    'POZNÁMKA: Následující procedura je vyžadována Návrhářem systému Windows Forms.
    'Pro její úpravu použijte Návrháře systému Windows Forms.  
    'Neupravujte ji pomocí editoru kódu.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.DataGridHead = New System.Windows.Forms.DataGridView()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.SouborToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KonecToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MožnostiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NastaveníToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NápovědaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OProgramuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LicenčníPodmínkyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AktivníLicenceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.BtnLoadDataExport = New System.Windows.Forms.Button()
        Me.BtnLoadDataImport = New System.Windows.Forms.Button()
        Me.BtnLoadDataSMS = New System.Windows.Forms.Button()
        Me.BtnLoadDataEmail = New System.Windows.Forms.Button()
        Me.BtnLoadDataKD = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.BtnPPLParcelShopExport = New System.Windows.Forms.Button()
        Me.BtnZasilkomatExport = New System.Windows.Forms.Button()
        Me.BtnZasilkovnaExport = New System.Windows.Forms.Button()
        Me.BtnUlozenkaExport = New System.Windows.Forms.Button()
        Me.BtnGLSexport = New System.Windows.Forms.Button()
        Me.BtnINTIMEexport = New System.Windows.Forms.Button()
        Me.BtnGEISexport = New System.Windows.Forms.Button()
        Me.BtnDPDexport = New System.Windows.Forms.Button()
        Me.BtnToptransExport = New System.Windows.Forms.Button()
        Me.BtnPPLexport = New System.Windows.Forms.Button()
        Me.BtnPodaniOnlineExport = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.BtnPPLParcelShopImport = New System.Windows.Forms.Button()
        Me.BtnSaveImport = New System.Windows.Forms.Button()
        Me.BtnZasilkomatImport = New System.Windows.Forms.Button()
        Me.BtnZasilkovnaImport = New System.Windows.Forms.Button()
        Me.BtnUlozenkaImport = New System.Windows.Forms.Button()
        Me.BtnPPLimport = New System.Windows.Forms.Button()
        Me.BtnPodaniOnlineImport = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.BtnSendSMS = New System.Windows.Forms.Button()
        Me.PictureBoxSMS = New System.Windows.Forms.PictureBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.PictureBoxEmaily = New System.Windows.Forms.PictureBox()
        Me.BtnSendEmail = New System.Windows.Forms.Button()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.BtnCheckDelivery = New System.Windows.Forms.Button()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.RB_RR = New System.Windows.Forms.RadioButton()
        Me.RB_PPL = New System.Windows.Forms.RadioButton()
        Me.RB_DR = New System.Windows.Forms.RadioButton()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBoxDatumMin = New System.Windows.Forms.TextBox()
        Me.TextBoxDatumMax = New System.Windows.Forms.TextBox()
        Me.BtnExitApp = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.RadioButtonMark = New System.Windows.Forms.RadioButton()
        Me.RadioButtonDate = New System.Windows.Forms.RadioButton()
        Me.BtnDeleteLine = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.DataGridViewFaPol = New System.Windows.Forms.DataGridView()
        Me.DataGridViewSkz = New System.Windows.Forms.DataGridView()
        Me.DataGridViewICO = New System.Windows.Forms.DataGridView()
        Me.DataGridViewAD = New System.Windows.Forms.DataGridView()
        Me.LblPocetZasilek = New System.Windows.Forms.Label()
        Me.LblEmail = New System.Windows.Forms.Label()
        Me.LblTelefon = New System.Windows.Forms.Label()
        Me.DataGridCsvImport = New System.Windows.Forms.DataGridView()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.DataGridFa = New System.Windows.Forms.DataGridView()
        Me.RB_ZS = New System.Windows.Forms.RadioButton()
        CType(Me.DataGridHead, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.PictureBoxSMS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        CType(Me.PictureBoxEmaily, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.DataGridViewFaPol, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridViewSkz, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridViewICO, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridViewAD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridCsvImport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridFa, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridHead
        '
        Me.DataGridHead.AllowUserToAddRows = False
        Me.DataGridHead.AllowUserToResizeRows = False
        Me.DataGridHead.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridHead.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.DataGridHead.GridColor = System.Drawing.Color.Coral
        Me.DataGridHead.Location = New System.Drawing.Point(0, 54)
        Me.DataGridHead.MultiSelect = False
        Me.DataGridHead.Name = "DataGridHead"
        Me.DataGridHead.RowHeadersVisible = False
        Me.DataGridHead.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DataGridHead.Size = New System.Drawing.Size(1584, 554)
        Me.DataGridHead.TabIndex = 0
        Me.DataGridHead.Visible = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SouborToolStripMenuItem, Me.MožnostiToolStripMenuItem, Me.NápovědaToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1584, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'SouborToolStripMenuItem
        '
        Me.SouborToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.KonecToolStripMenuItem})
        Me.SouborToolStripMenuItem.Name = "SouborToolStripMenuItem"
        Me.SouborToolStripMenuItem.Size = New System.Drawing.Size(57, 20)
        Me.SouborToolStripMenuItem.Text = "&Soubor"
        '
        'KonecToolStripMenuItem
        '
        Me.KonecToolStripMenuItem.Name = "KonecToolStripMenuItem"
        Me.KonecToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.KonecToolStripMenuItem.Text = "&Konec"
        '
        'MožnostiToolStripMenuItem
        '
        Me.MožnostiToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NastaveníToolStripMenuItem})
        Me.MožnostiToolStripMenuItem.Name = "MožnostiToolStripMenuItem"
        Me.MožnostiToolStripMenuItem.Size = New System.Drawing.Size(68, 20)
        Me.MožnostiToolStripMenuItem.Text = "&Možnosti"
        '
        'NastaveníToolStripMenuItem
        '
        Me.NastaveníToolStripMenuItem.Name = "NastaveníToolStripMenuItem"
        Me.NastaveníToolStripMenuItem.Size = New System.Drawing.Size(126, 22)
        Me.NastaveníToolStripMenuItem.Text = "&Nastavení"
        '
        'NápovědaToolStripMenuItem
        '
        Me.NápovědaToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OProgramuToolStripMenuItem, Me.LicenčníPodmínkyToolStripMenuItem, Me.AktivníLicenceToolStripMenuItem})
        Me.NápovědaToolStripMenuItem.Name = "NápovědaToolStripMenuItem"
        Me.NápovědaToolStripMenuItem.Size = New System.Drawing.Size(73, 20)
        Me.NápovědaToolStripMenuItem.Text = "&Nápověda"
        '
        'OProgramuToolStripMenuItem
        '
        Me.OProgramuToolStripMenuItem.Name = "OProgramuToolStripMenuItem"
        Me.OProgramuToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.OProgramuToolStripMenuItem.Text = "&O programu"
        '
        'LicenčníPodmínkyToolStripMenuItem
        '
        Me.LicenčníPodmínkyToolStripMenuItem.Name = "LicenčníPodmínkyToolStripMenuItem"
        Me.LicenčníPodmínkyToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.LicenčníPodmínkyToolStripMenuItem.Text = "&Licenční podmínky"
        '
        'AktivníLicenceToolStripMenuItem
        '
        Me.AktivníLicenceToolStripMenuItem.Name = "AktivníLicenceToolStripMenuItem"
        Me.AktivníLicenceToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.AktivníLicenceToolStripMenuItem.Text = "&Aktivní licence"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripProgressBar1, Me.ToolStripStatusLabel2})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 939)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1584, 22)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.AutoSize = False
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(550, 17)
        Me.ToolStripStatusLabel1.Text = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.AutoSize = False
        Me.ToolStripProgressBar1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(500, 16)
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.AutoSize = False
        Me.ToolStripStatusLabel2.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(500, 17)
        Me.ToolStripStatusLabel2.Text = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Timer1
        '
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'BtnLoadDataExport
        '
        Me.BtnLoadDataExport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.BtnLoadDataExport.Location = New System.Drawing.Point(12, 619)
        Me.BtnLoadDataExport.Name = "BtnLoadDataExport"
        Me.BtnLoadDataExport.Size = New System.Drawing.Size(166, 40)
        Me.BtnLoadDataExport.TabIndex = 3
        Me.BtnLoadDataExport.Text = "Nahrát data pro exporty"
        Me.ToolTip1.SetToolTip(Me.BtnLoadDataExport, "Nahraje data z Pohody - společné pro všechny exporty")
        Me.BtnLoadDataExport.UseVisualStyleBackColor = True
        '
        'BtnLoadDataImport
        '
        Me.BtnLoadDataImport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.BtnLoadDataImport.Location = New System.Drawing.Point(12, 672)
        Me.BtnLoadDataImport.Name = "BtnLoadDataImport"
        Me.BtnLoadDataImport.Size = New System.Drawing.Size(166, 40)
        Me.BtnLoadDataImport.TabIndex = 4
        Me.BtnLoadDataImport.Text = "Nahrát data pro importy"
        Me.ToolTip1.SetToolTip(Me.BtnLoadDataImport, "Nahraje data z Pohody - společné pro všechny importy")
        Me.BtnLoadDataImport.UseVisualStyleBackColor = True
        '
        'BtnLoadDataSMS
        '
        Me.BtnLoadDataSMS.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.BtnLoadDataSMS.Location = New System.Drawing.Point(12, 725)
        Me.BtnLoadDataSMS.Name = "BtnLoadDataSMS"
        Me.BtnLoadDataSMS.Size = New System.Drawing.Size(166, 40)
        Me.BtnLoadDataSMS.TabIndex = 5
        Me.BtnLoadDataSMS.Text = "Nahrát data pro SMS"
        Me.ToolTip1.SetToolTip(Me.BtnLoadDataSMS, "Nahraje data z Pohody pro modul odeslání SMS")
        Me.BtnLoadDataSMS.UseVisualStyleBackColor = True
        '
        'BtnLoadDataEmail
        '
        Me.BtnLoadDataEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.BtnLoadDataEmail.Location = New System.Drawing.Point(12, 778)
        Me.BtnLoadDataEmail.Name = "BtnLoadDataEmail"
        Me.BtnLoadDataEmail.Size = New System.Drawing.Size(166, 40)
        Me.BtnLoadDataEmail.TabIndex = 6
        Me.BtnLoadDataEmail.Text = "Nahrát data pro emaily"
        Me.ToolTip1.SetToolTip(Me.BtnLoadDataEmail, "Nahraje data z Pohody pro modul odeslání emailů")
        Me.BtnLoadDataEmail.UseVisualStyleBackColor = True
        '
        'BtnLoadDataKD
        '
        Me.BtnLoadDataKD.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.BtnLoadDataKD.Location = New System.Drawing.Point(12, 831)
        Me.BtnLoadDataKD.Name = "BtnLoadDataKD"
        Me.BtnLoadDataKD.Size = New System.Drawing.Size(166, 40)
        Me.BtnLoadDataKD.TabIndex = 7
        Me.BtnLoadDataKD.Text = "Nahrát data pro kontrolu doručení"
        Me.ToolTip1.SetToolTip(Me.BtnLoadDataKD, "Před načtením dat zvolte nejdříve typ zásilky!")
        Me.BtnLoadDataKD.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Silver
        Me.GroupBox1.Controls.Add(Me.BtnPPLParcelShopExport)
        Me.GroupBox1.Controls.Add(Me.BtnZasilkomatExport)
        Me.GroupBox1.Controls.Add(Me.BtnZasilkovnaExport)
        Me.GroupBox1.Controls.Add(Me.BtnUlozenkaExport)
        Me.GroupBox1.Controls.Add(Me.BtnGLSexport)
        Me.GroupBox1.Controls.Add(Me.BtnINTIMEexport)
        Me.GroupBox1.Controls.Add(Me.BtnGEISexport)
        Me.GroupBox1.Controls.Add(Me.BtnDPDexport)
        Me.GroupBox1.Controls.Add(Me.BtnToptransExport)
        Me.GroupBox1.Controls.Add(Me.BtnPPLexport)
        Me.GroupBox1.Controls.Add(Me.BtnPodaniOnlineExport)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(212, 619)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(508, 259)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "EXPORTY"
        '
        'BtnPPLParcelShopExport
        '
        Me.BtnPPLParcelShopExport.Enabled = False
        Me.BtnPPLParcelShopExport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.BtnPPLParcelShopExport.Location = New System.Drawing.Point(330, 187)
        Me.BtnPPLParcelShopExport.Name = "BtnPPLParcelShopExport"
        Me.BtnPPLParcelShopExport.Size = New System.Drawing.Size(111, 30)
        Me.BtnPPLParcelShopExport.TabIndex = 10
        Me.BtnPPLParcelShopExport.Text = "PPL Parcel Shop"
        Me.BtnPPLParcelShopExport.UseVisualStyleBackColor = True
        '
        'BtnZasilkomatExport
        '
        Me.BtnZasilkomatExport.Enabled = False
        Me.BtnZasilkomatExport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.BtnZasilkomatExport.Location = New System.Drawing.Point(330, 137)
        Me.BtnZasilkomatExport.Name = "BtnZasilkomatExport"
        Me.BtnZasilkomatExport.Size = New System.Drawing.Size(111, 30)
        Me.BtnZasilkomatExport.TabIndex = 9
        Me.BtnZasilkomatExport.Text = "Zásilkomat"
        Me.BtnZasilkomatExport.UseVisualStyleBackColor = True
        '
        'BtnZasilkovnaExport
        '
        Me.BtnZasilkovnaExport.Enabled = False
        Me.BtnZasilkovnaExport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.BtnZasilkovnaExport.Location = New System.Drawing.Point(330, 86)
        Me.BtnZasilkovnaExport.Name = "BtnZasilkovnaExport"
        Me.BtnZasilkovnaExport.Size = New System.Drawing.Size(111, 30)
        Me.BtnZasilkovnaExport.TabIndex = 8
        Me.BtnZasilkovnaExport.Text = "Zásilkovna"
        Me.BtnZasilkovnaExport.UseVisualStyleBackColor = True
        '
        'BtnUlozenkaExport
        '
        Me.BtnUlozenkaExport.Enabled = False
        Me.BtnUlozenkaExport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.BtnUlozenkaExport.Location = New System.Drawing.Point(330, 35)
        Me.BtnUlozenkaExport.Name = "BtnUlozenkaExport"
        Me.BtnUlozenkaExport.Size = New System.Drawing.Size(111, 30)
        Me.BtnUlozenkaExport.TabIndex = 7
        Me.BtnUlozenkaExport.Text = "Uloženka"
        Me.BtnUlozenkaExport.UseVisualStyleBackColor = True
        '
        'BtnGLSexport
        '
        Me.BtnGLSexport.Enabled = False
        Me.BtnGLSexport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.BtnGLSexport.Location = New System.Drawing.Point(175, 35)
        Me.BtnGLSexport.Name = "BtnGLSexport"
        Me.BtnGLSexport.Size = New System.Drawing.Size(111, 30)
        Me.BtnGLSexport.TabIndex = 6
        Me.BtnGLSexport.Text = "GLS"
        Me.BtnGLSexport.UseVisualStyleBackColor = True
        '
        'BtnINTIMEexport
        '
        Me.BtnINTIMEexport.Enabled = False
        Me.BtnINTIMEexport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.BtnINTIMEexport.Location = New System.Drawing.Point(175, 86)
        Me.BtnINTIMEexport.Name = "BtnINTIMEexport"
        Me.BtnINTIMEexport.Size = New System.Drawing.Size(111, 30)
        Me.BtnINTIMEexport.TabIndex = 5
        Me.BtnINTIMEexport.Text = "INTIME"
        Me.BtnINTIMEexport.UseVisualStyleBackColor = True
        '
        'BtnGEISexport
        '
        Me.BtnGEISexport.Enabled = False
        Me.BtnGEISexport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.BtnGEISexport.Location = New System.Drawing.Point(175, 137)
        Me.BtnGEISexport.Name = "BtnGEISexport"
        Me.BtnGEISexport.Size = New System.Drawing.Size(111, 30)
        Me.BtnGEISexport.TabIndex = 4
        Me.BtnGEISexport.Text = "GEIS"
        Me.BtnGEISexport.UseVisualStyleBackColor = True
        '
        'BtnDPDexport
        '
        Me.BtnDPDexport.Enabled = False
        Me.BtnDPDexport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.BtnDPDexport.Location = New System.Drawing.Point(25, 187)
        Me.BtnDPDexport.Name = "BtnDPDexport"
        Me.BtnDPDexport.Size = New System.Drawing.Size(111, 30)
        Me.BtnDPDexport.TabIndex = 3
        Me.BtnDPDexport.Text = "DPD"
        Me.BtnDPDexport.UseVisualStyleBackColor = True
        '
        'BtnToptransExport
        '
        Me.BtnToptransExport.Enabled = False
        Me.BtnToptransExport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.BtnToptransExport.Location = New System.Drawing.Point(25, 137)
        Me.BtnToptransExport.Name = "BtnToptransExport"
        Me.BtnToptransExport.Size = New System.Drawing.Size(111, 30)
        Me.BtnToptransExport.TabIndex = 2
        Me.BtnToptransExport.Text = "Toptrans"
        Me.BtnToptransExport.UseVisualStyleBackColor = True
        '
        'BtnPPLexport
        '
        Me.BtnPPLexport.Enabled = False
        Me.BtnPPLexport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.BtnPPLexport.Location = New System.Drawing.Point(25, 86)
        Me.BtnPPLexport.Name = "BtnPPLexport"
        Me.BtnPPLexport.Size = New System.Drawing.Size(111, 30)
        Me.BtnPPLexport.TabIndex = 1
        Me.BtnPPLexport.Text = "PPL"
        Me.BtnPPLexport.UseVisualStyleBackColor = True
        '
        'BtnPodaniOnlineExport
        '
        Me.BtnPodaniOnlineExport.Enabled = False
        Me.BtnPodaniOnlineExport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.BtnPodaniOnlineExport.Location = New System.Drawing.Point(25, 35)
        Me.BtnPodaniOnlineExport.Name = "BtnPodaniOnlineExport"
        Me.BtnPodaniOnlineExport.Size = New System.Drawing.Size(111, 30)
        Me.BtnPodaniOnlineExport.TabIndex = 0
        Me.BtnPodaniOnlineExport.Text = "Podání online"
        Me.BtnPodaniOnlineExport.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Silver
        Me.GroupBox2.Controls.Add(Me.BtnPPLParcelShopImport)
        Me.GroupBox2.Controls.Add(Me.BtnSaveImport)
        Me.GroupBox2.Controls.Add(Me.BtnZasilkomatImport)
        Me.GroupBox2.Controls.Add(Me.BtnZasilkovnaImport)
        Me.GroupBox2.Controls.Add(Me.BtnUlozenkaImport)
        Me.GroupBox2.Controls.Add(Me.BtnPPLimport)
        Me.GroupBox2.Controls.Add(Me.BtnPodaniOnlineImport)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(748, 619)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(302, 259)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "IMPORTY"
        '
        'BtnPPLParcelShopImport
        '
        Me.BtnPPLParcelShopImport.Enabled = False
        Me.BtnPPLParcelShopImport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.BtnPPLParcelShopImport.Location = New System.Drawing.Point(18, 137)
        Me.BtnPPLParcelShopImport.Name = "BtnPPLParcelShopImport"
        Me.BtnPPLParcelShopImport.Size = New System.Drawing.Size(111, 30)
        Me.BtnPPLParcelShopImport.TabIndex = 11
        Me.BtnPPLParcelShopImport.Text = "PPL Parcel Shop"
        Me.BtnPPLParcelShopImport.UseVisualStyleBackColor = True
        '
        'BtnSaveImport
        '
        Me.BtnSaveImport.Enabled = False
        Me.BtnSaveImport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.BtnSaveImport.Location = New System.Drawing.Point(18, 222)
        Me.BtnSaveImport.Name = "BtnSaveImport"
        Me.BtnSaveImport.Size = New System.Drawing.Size(261, 31)
        Me.BtnSaveImport.TabIndex = 32
        Me.BtnSaveImport.Text = "Uložit data importu"
        Me.ToolTip1.SetToolTip(Me.BtnSaveImport, "Uloží čísla zísilek do faktur Pohody - společné pro všechny import")
        Me.BtnSaveImport.UseVisualStyleBackColor = True
        '
        'BtnZasilkomatImport
        '
        Me.BtnZasilkomatImport.Enabled = False
        Me.BtnZasilkomatImport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.BtnZasilkomatImport.Location = New System.Drawing.Point(168, 137)
        Me.BtnZasilkomatImport.Name = "BtnZasilkomatImport"
        Me.BtnZasilkomatImport.Size = New System.Drawing.Size(111, 30)
        Me.BtnZasilkomatImport.TabIndex = 10
        Me.BtnZasilkomatImport.Text = "Zásilkomat"
        Me.BtnZasilkomatImport.UseVisualStyleBackColor = True
        '
        'BtnZasilkovnaImport
        '
        Me.BtnZasilkovnaImport.Enabled = False
        Me.BtnZasilkovnaImport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.BtnZasilkovnaImport.Location = New System.Drawing.Point(168, 86)
        Me.BtnZasilkovnaImport.Name = "BtnZasilkovnaImport"
        Me.BtnZasilkovnaImport.Size = New System.Drawing.Size(111, 30)
        Me.BtnZasilkovnaImport.TabIndex = 9
        Me.BtnZasilkovnaImport.Text = "Zásilkovna"
        Me.BtnZasilkovnaImport.UseVisualStyleBackColor = True
        '
        'BtnUlozenkaImport
        '
        Me.BtnUlozenkaImport.Enabled = False
        Me.BtnUlozenkaImport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.BtnUlozenkaImport.Location = New System.Drawing.Point(168, 35)
        Me.BtnUlozenkaImport.Name = "BtnUlozenkaImport"
        Me.BtnUlozenkaImport.Size = New System.Drawing.Size(111, 30)
        Me.BtnUlozenkaImport.TabIndex = 8
        Me.BtnUlozenkaImport.Text = "Uloženka"
        Me.BtnUlozenkaImport.UseVisualStyleBackColor = True
        '
        'BtnPPLimport
        '
        Me.BtnPPLimport.Enabled = False
        Me.BtnPPLimport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.BtnPPLimport.Location = New System.Drawing.Point(18, 86)
        Me.BtnPPLimport.Name = "BtnPPLimport"
        Me.BtnPPLimport.Size = New System.Drawing.Size(111, 30)
        Me.BtnPPLimport.TabIndex = 2
        Me.BtnPPLimport.Text = "PPL"
        Me.BtnPPLimport.UseVisualStyleBackColor = True
        '
        'BtnPodaniOnlineImport
        '
        Me.BtnPodaniOnlineImport.Enabled = False
        Me.BtnPodaniOnlineImport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.BtnPodaniOnlineImport.Location = New System.Drawing.Point(18, 35)
        Me.BtnPodaniOnlineImport.Name = "BtnPodaniOnlineImport"
        Me.BtnPodaniOnlineImport.Size = New System.Drawing.Size(111, 30)
        Me.BtnPodaniOnlineImport.TabIndex = 1
        Me.BtnPodaniOnlineImport.Text = "Podání online"
        Me.BtnPodaniOnlineImport.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Silver
        Me.GroupBox3.Controls.Add(Me.BtnSendSMS)
        Me.GroupBox3.Controls.Add(Me.PictureBoxSMS)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(1076, 619)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(365, 70)
        Me.GroupBox3.TabIndex = 10
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "SMS"
        '
        'BtnSendSMS
        '
        Me.BtnSendSMS.Enabled = False
        Me.BtnSendSMS.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.BtnSendSMS.Location = New System.Drawing.Point(248, 19)
        Me.BtnSendSMS.Name = "BtnSendSMS"
        Me.BtnSendSMS.Size = New System.Drawing.Size(111, 30)
        Me.BtnSendSMS.TabIndex = 24
        Me.BtnSendSMS.Text = "Poslat SMS"
        Me.BtnSendSMS.UseVisualStyleBackColor = True
        '
        'PictureBoxSMS
        '
        Me.PictureBoxSMS.InitialImage = Nothing
        Me.PictureBoxSMS.Location = New System.Drawing.Point(16, 25)
        Me.PictureBoxSMS.Name = "PictureBoxSMS"
        Me.PictureBoxSMS.Size = New System.Drawing.Size(24, 24)
        Me.PictureBoxSMS.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBoxSMS.TabIndex = 23
        Me.PictureBoxSMS.TabStop = False
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.Silver
        Me.GroupBox4.Controls.Add(Me.PictureBoxEmaily)
        Me.GroupBox4.Controls.Add(Me.BtnSendEmail)
        Me.GroupBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.GroupBox4.Location = New System.Drawing.Point(1076, 698)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(365, 70)
        Me.GroupBox4.TabIndex = 11
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "EMAILY"
        '
        'PictureBoxEmaily
        '
        Me.PictureBoxEmaily.InitialImage = Nothing
        Me.PictureBoxEmaily.Location = New System.Drawing.Point(16, 26)
        Me.PictureBoxEmaily.Name = "PictureBoxEmaily"
        Me.PictureBoxEmaily.Size = New System.Drawing.Size(24, 24)
        Me.PictureBoxEmaily.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBoxEmaily.TabIndex = 24
        Me.PictureBoxEmaily.TabStop = False
        '
        'BtnSendEmail
        '
        Me.BtnSendEmail.Enabled = False
        Me.BtnSendEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.BtnSendEmail.Location = New System.Drawing.Point(248, 20)
        Me.BtnSendEmail.Name = "BtnSendEmail"
        Me.BtnSendEmail.Size = New System.Drawing.Size(111, 30)
        Me.BtnSendEmail.TabIndex = 3
        Me.BtnSendEmail.Text = "Odeslat emaily"
        Me.BtnSendEmail.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.BackColor = System.Drawing.Color.Silver
        Me.GroupBox5.Controls.Add(Me.BtnCheckDelivery)
        Me.GroupBox5.Controls.Add(Me.GroupBox8)
        Me.GroupBox5.Controls.Add(Me.GroupBox7)
        Me.GroupBox5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.GroupBox5.Location = New System.Drawing.Point(1076, 778)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(365, 150)
        Me.GroupBox5.TabIndex = 11
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Kontrola doručení"
        '
        'BtnCheckDelivery
        '
        Me.BtnCheckDelivery.Enabled = False
        Me.BtnCheckDelivery.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.BtnCheckDelivery.Location = New System.Drawing.Point(248, 63)
        Me.BtnCheckDelivery.Name = "BtnCheckDelivery"
        Me.BtnCheckDelivery.Size = New System.Drawing.Size(111, 30)
        Me.BtnCheckDelivery.TabIndex = 13
        Me.BtnCheckDelivery.Text = "Zkontrolovat"
        Me.BtnCheckDelivery.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.BackColor = System.Drawing.Color.Silver
        Me.GroupBox8.Controls.Add(Me.RB_ZS)
        Me.GroupBox8.Controls.Add(Me.RB_RR)
        Me.GroupBox8.Controls.Add(Me.RB_PPL)
        Me.GroupBox8.Controls.Add(Me.RB_DR)
        Me.GroupBox8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.GroupBox8.Location = New System.Drawing.Point(6, 93)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(273, 43)
        Me.GroupBox8.TabIndex = 12
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Typ zásilky"
        '
        'RB_RR
        '
        Me.RB_RR.AutoSize = True
        Me.RB_RR.Location = New System.Drawing.Point(144, 18)
        Me.RB_RR.Name = "RB_RR"
        Me.RB_RR.Size = New System.Drawing.Size(41, 17)
        Me.RB_RR.TabIndex = 6
        Me.RB_RR.Text = "RR"
        Me.RB_RR.UseVisualStyleBackColor = True
        '
        'RB_PPL
        '
        Me.RB_PPL.AutoSize = True
        Me.RB_PPL.Checked = True
        Me.RB_PPL.Location = New System.Drawing.Point(10, 18)
        Me.RB_PPL.Name = "RB_PPL"
        Me.RB_PPL.Size = New System.Drawing.Size(45, 17)
        Me.RB_PPL.TabIndex = 5
        Me.RB_PPL.TabStop = True
        Me.RB_PPL.Text = "PPL"
        Me.RB_PPL.UseVisualStyleBackColor = True
        '
        'RB_DR
        '
        Me.RB_DR.AutoSize = True
        Me.RB_DR.Location = New System.Drawing.Point(67, 18)
        Me.RB_DR.Name = "RB_DR"
        Me.RB_DR.Size = New System.Drawing.Size(61, 17)
        Me.RB_DR.TabIndex = 7
        Me.RB_DR.Text = "DR/NP"
        Me.RB_DR.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.BackColor = System.Drawing.Color.Silver
        Me.GroupBox7.Controls.Add(Me.Label2)
        Me.GroupBox7.Controls.Add(Me.Label1)
        Me.GroupBox7.Controls.Add(Me.TextBoxDatumMin)
        Me.GroupBox7.Controls.Add(Me.TextBoxDatumMax)
        Me.GroupBox7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.GroupBox7.Location = New System.Drawing.Point(6, 28)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(169, 44)
        Me.GroupBox7.TabIndex = 11
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Rozsah datumů"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label2.Location = New System.Drawing.Point(91, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(30, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Max."
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label1.Location = New System.Drawing.Point(6, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(27, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Min."
        '
        'TextBoxDatumMin
        '
        Me.TextBoxDatumMin.Location = New System.Drawing.Point(39, 20)
        Me.TextBoxDatumMin.Name = "TextBoxDatumMin"
        Me.TextBoxDatumMin.Size = New System.Drawing.Size(30, 20)
        Me.TextBoxDatumMin.TabIndex = 3
        Me.TextBoxDatumMin.Text = "2"
        Me.TextBoxDatumMin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TextBoxDatumMax
        '
        Me.TextBoxDatumMax.Location = New System.Drawing.Point(127, 20)
        Me.TextBoxDatumMax.Name = "TextBoxDatumMax"
        Me.TextBoxDatumMax.Size = New System.Drawing.Size(30, 20)
        Me.TextBoxDatumMax.TabIndex = 4
        Me.TextBoxDatumMax.Text = "11"
        Me.TextBoxDatumMax.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'BtnExitApp
        '
        Me.BtnExitApp.Location = New System.Drawing.Point(1470, 905)
        Me.BtnExitApp.Name = "BtnExitApp"
        Me.BtnExitApp.Size = New System.Drawing.Size(102, 23)
        Me.BtnExitApp.TabIndex = 12
        Me.BtnExitApp.Text = "Konec"
        Me.BtnExitApp.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.BackColor = System.Drawing.Color.Gainsboro
        Me.GroupBox6.Controls.Add(Me.RadioButtonMark)
        Me.GroupBox6.Controls.Add(Me.RadioButtonDate)
        Me.GroupBox6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.GroupBox6.Location = New System.Drawing.Point(12, 883)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(166, 53)
        Me.GroupBox6.TabIndex = 22
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Filtr výběru faktur Pohody"
        '
        'RadioButtonMark
        '
        Me.RadioButtonMark.AutoSize = True
        Me.RadioButtonMark.Checked = True
        Me.RadioButtonMark.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.RadioButtonMark.Location = New System.Drawing.Point(6, 14)
        Me.RadioButtonMark.Name = "RadioButtonMark"
        Me.RadioButtonMark.Size = New System.Drawing.Size(109, 17)
        Me.RadioButtonMark.TabIndex = 16
        Me.RadioButtonMark.TabStop = True
        Me.RadioButtonMark.Text = "Označené faktury"
        Me.RadioButtonMark.UseVisualStyleBackColor = True
        '
        'RadioButtonDate
        '
        Me.RadioButtonDate.AutoSize = True
        Me.RadioButtonDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.RadioButtonDate.Location = New System.Drawing.Point(6, 33)
        Me.RadioButtonDate.Name = "RadioButtonDate"
        Me.RadioButtonDate.Size = New System.Drawing.Size(144, 17)
        Me.RadioButtonDate.TabIndex = 17
        Me.RadioButtonDate.Text = "Faktury s dnešním datem"
        Me.RadioButtonDate.UseVisualStyleBackColor = True
        '
        'BtnDeleteLine
        '
        Me.BtnDeleteLine.Enabled = False
        Me.BtnDeleteLine.Location = New System.Drawing.Point(1470, 628)
        Me.BtnDeleteLine.Name = "BtnDeleteLine"
        Me.BtnDeleteLine.Size = New System.Drawing.Size(102, 23)
        Me.BtnDeleteLine.TabIndex = 23
        Me.BtnDeleteLine.Text = "Smazat řádek"
        Me.BtnDeleteLine.UseVisualStyleBackColor = True
        '
        'DataGridViewFaPol
        '
        Me.DataGridViewFaPol.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewFaPol.Location = New System.Drawing.Point(108, 140)
        Me.DataGridViewFaPol.Name = "DataGridViewFaPol"
        Me.DataGridViewFaPol.Size = New System.Drawing.Size(240, 150)
        Me.DataGridViewFaPol.TabIndex = 25
        Me.DataGridViewFaPol.Visible = False
        '
        'DataGridViewSkz
        '
        Me.DataGridViewSkz.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewSkz.Location = New System.Drawing.Point(108, 322)
        Me.DataGridViewSkz.Name = "DataGridViewSkz"
        Me.DataGridViewSkz.ReadOnly = True
        Me.DataGridViewSkz.RowHeadersVisible = False
        Me.DataGridViewSkz.Size = New System.Drawing.Size(240, 150)
        Me.DataGridViewSkz.TabIndex = 26
        Me.DataGridViewSkz.Visible = False
        '
        'DataGridViewICO
        '
        Me.DataGridViewICO.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewICO.Location = New System.Drawing.Point(1236, 140)
        Me.DataGridViewICO.Name = "DataGridViewICO"
        Me.DataGridViewICO.Size = New System.Drawing.Size(240, 150)
        Me.DataGridViewICO.TabIndex = 27
        Me.DataGridViewICO.Visible = False
        '
        'DataGridViewAD
        '
        Me.DataGridViewAD.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewAD.Location = New System.Drawing.Point(1236, 322)
        Me.DataGridViewAD.Name = "DataGridViewAD"
        Me.DataGridViewAD.Size = New System.Drawing.Size(240, 150)
        Me.DataGridViewAD.TabIndex = 28
        Me.DataGridViewAD.Visible = False
        '
        'LblPocetZasilek
        '
        Me.LblPocetZasilek.AutoSize = True
        Me.LblPocetZasilek.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LblPocetZasilek.Location = New System.Drawing.Point(1412, 33)
        Me.LblPocetZasilek.Name = "LblPocetZasilek"
        Me.LblPocetZasilek.Size = New System.Drawing.Size(0, 16)
        Me.LblPocetZasilek.TabIndex = 29
        '
        'LblEmail
        '
        Me.LblEmail.AutoSize = True
        Me.LblEmail.Location = New System.Drawing.Point(1042, 35)
        Me.LblEmail.Name = "LblEmail"
        Me.LblEmail.Size = New System.Drawing.Size(0, 13)
        Me.LblEmail.TabIndex = 30
        '
        'LblTelefon
        '
        Me.LblTelefon.AutoSize = True
        Me.LblTelefon.Location = New System.Drawing.Point(765, 35)
        Me.LblTelefon.Name = "LblTelefon"
        Me.LblTelefon.Size = New System.Drawing.Size(0, 13)
        Me.LblTelefon.TabIndex = 31
        '
        'DataGridCsvImport
        '
        Me.DataGridCsvImport.AllowUserToAddRows = False
        Me.DataGridCsvImport.AllowUserToDeleteRows = False
        Me.DataGridCsvImport.AllowUserToResizeColumns = False
        Me.DataGridCsvImport.AllowUserToResizeRows = False
        Me.DataGridCsvImport.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridCsvImport.GridColor = System.Drawing.Color.Coral
        Me.DataGridCsvImport.Location = New System.Drawing.Point(0, 333)
        Me.DataGridCsvImport.MultiSelect = False
        Me.DataGridCsvImport.Name = "DataGridCsvImport"
        Me.DataGridCsvImport.RowHeadersVisible = False
        Me.DataGridCsvImport.Size = New System.Drawing.Size(1584, 275)
        Me.DataGridCsvImport.TabIndex = 33
        Me.DataGridCsvImport.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackgroundImage = My.Resources.Resources.XD_image2
        Me.PictureBox1.Location = New System.Drawing.Point(473, 108)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(630, 450)
        Me.PictureBox1.TabIndex = 24
        Me.PictureBox1.TabStop = False
        '
        'DataGridFa
        '
        Me.DataGridFa.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridFa.Location = New System.Drawing.Point(613, 140)
        Me.DataGridFa.Name = "DataGridFa"
        Me.DataGridFa.RowHeadersVisible = False
        Me.DataGridFa.Size = New System.Drawing.Size(240, 150)
        Me.DataGridFa.TabIndex = 34
        Me.DataGridFa.Visible = False
        '
        'RB_ZS
        '
        Me.RB_ZS.AutoSize = True
        Me.RB_ZS.Location = New System.Drawing.Point(191, 18)
        Me.RB_ZS.Name = "RB_ZS"
        Me.RB_ZS.Size = New System.Drawing.Size(77, 17)
        Me.RB_ZS.TabIndex = 8
        Me.RB_ZS.Text = "Zásilkovna"
        Me.RB_ZS.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1584, 961)
        Me.Controls.Add(Me.DataGridFa)
        Me.Controls.Add(Me.DataGridCsvImport)
        Me.Controls.Add(Me.LblTelefon)
        Me.Controls.Add(Me.LblEmail)
        Me.Controls.Add(Me.LblPocetZasilek)
        Me.Controls.Add(Me.DataGridViewAD)
        Me.Controls.Add(Me.DataGridViewICO)
        Me.Controls.Add(Me.DataGridViewSkz)
        Me.Controls.Add(Me.DataGridViewFaPol)
        Me.Controls.Add(Me.BtnDeleteLine)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.BtnExitApp)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.BtnLoadDataKD)
        Me.Controls.Add(Me.BtnLoadDataEmail)
        Me.Controls.Add(Me.BtnLoadDataSMS)
        Me.Controls.Add(Me.BtnLoadDataImport)
        Me.Controls.Add(Me.BtnLoadDataExport)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.DataGridHead)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        CType(Me.DataGridHead, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.PictureBoxSMS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.PictureBoxEmaily, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.DataGridViewFaPol, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridViewSkz, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridViewICO, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridViewAD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridCsvImport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridFa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents DataGridHead As DataGridView
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents SouborToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents Timer1 As Timer
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents BtnLoadDataExport As Button
    Friend WithEvents BtnLoadDataImport As Button
    Friend WithEvents BtnLoadDataSMS As Button
    Friend WithEvents BtnLoadDataEmail As Button
    Friend WithEvents BtnLoadDataKD As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents BtnExitApp As Button
    Friend WithEvents MožnostiToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NápovědaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents KonecToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NastaveníToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OProgramuToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LicenčníPodmínkyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripStatusLabel1 As ToolStripStatusLabel
    Friend WithEvents ToolStripProgressBar1 As ToolStripProgressBar
    Friend WithEvents ToolStripStatusLabel2 As ToolStripStatusLabel
    Friend WithEvents BtnPPLParcelShopExport As Button
    Friend WithEvents BtnZasilkomatExport As Button
    Friend WithEvents BtnZasilkovnaExport As Button
    Friend WithEvents BtnUlozenkaExport As Button
    Friend WithEvents BtnGLSexport As Button
    Friend WithEvents BtnINTIMEexport As Button
    Friend WithEvents BtnGEISexport As Button
    Friend WithEvents BtnDPDexport As Button
    Friend WithEvents BtnToptransExport As Button
    Friend WithEvents BtnPPLexport As Button
    Friend WithEvents BtnPodaniOnlineExport As Button
    Friend WithEvents BtnPPLParcelShopImport As Button
    Friend WithEvents BtnZasilkomatImport As Button
    Friend WithEvents BtnZasilkovnaImport As Button
    Friend WithEvents BtnUlozenkaImport As Button
    Friend WithEvents BtnPPLimport As Button
    Friend WithEvents BtnPodaniOnlineImport As Button
    Friend WithEvents BtnSendSMS As Button
    Friend WithEvents PictureBoxSMS As PictureBox
    Friend WithEvents BtnSendEmail As Button
    Friend WithEvents BtnCheckDelivery As Button
    Friend WithEvents GroupBox8 As GroupBox
    Friend WithEvents RB_RR As RadioButton
    Friend WithEvents RB_PPL As RadioButton
    Friend WithEvents RB_DR As RadioButton
    Friend WithEvents GroupBox7 As GroupBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents TextBoxDatumMin As TextBox
    Friend WithEvents TextBoxDatumMax As TextBox
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents RadioButtonMark As RadioButton
    Friend WithEvents RadioButtonDate As RadioButton
    Friend WithEvents BtnDeleteLine As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents DataGridViewFaPol As DataGridView
    Friend WithEvents DataGridViewSkz As DataGridView
    Friend WithEvents DataGridViewICO As DataGridView
    Friend WithEvents DataGridViewAD As DataGridView
    Friend WithEvents LblPocetZasilek As Label
    Friend WithEvents LblEmail As Label
    Friend WithEvents LblTelefon As Label
    Friend WithEvents BtnSaveImport As Button
    Friend WithEvents DataGridCsvImport As DataGridView
    Friend WithEvents DataGridFa As DataGridView
    Friend WithEvents PictureBoxEmaily As PictureBox
    Friend WithEvents AktivníLicenceToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RB_ZS As RadioButton
End Class
