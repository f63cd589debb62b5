Partial Class Form1
    Inherits JK_Bibliotekax_4.Form_Pusta

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle37 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle27 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle38 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.RadioButton_UZ_BrakProduktuNaDzien = New System.Windows.Forms.RadioButton()
        Me.RadioButton_UZ_BrakSurowca = New System.Windows.Forms.RadioButton()
        Me.RadioButton_UZ_ALL = New System.Windows.Forms.RadioButton()
        Me.DTP_StanNa = New System.Windows.Forms.DateTimePicker()
        Me.Button_Generuj = New System.Windows.Forms.Button()
        Me.Button_Filtruj_UZ = New System.Windows.Forms.Button()
        Me.TextBox_UZ_Filtruj = New System.Windows.Forms.TextBox()
        Me.Button_Odswiez = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.DGV_UZ = New System.Windows.Forms.DataGridView()
        Me.DGV_UZ_TwrID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_UZ_TrnID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_UZ_TreID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_UZ_NumerPelny = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_UZ_Nazwa = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_UZ_Generuj = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioButton_CenaWazona = New System.Windows.Forms.RadioButton()
        Me.RadioButton_CenaCennik = New System.Windows.Forms.RadioButton()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.NumericUpDown_Wielokrotnosc_DOD = New System.Windows.Forms.NumericUpDown()
        Me.ComboBox_Receptura = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.NumericUpDown_Wielokrotnosc = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DGV_Surowce = New System.Windows.Forms.DataGridView()
        Me.DGV_Surowce_ROWid = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Surowce_id = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Surowce_TWR_USL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Surowce_Receptura = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Surowce_Kod = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Surowce_JMsurowca = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Surowce_Ilosc0 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Surowce_Ilosc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Surowce_IloscZreki = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Surowce_Cena = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Surowce_CenaZreki = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Surowce_Wartosc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Surowce_Nazwa = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Surowce_Magazyn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Surowce_MagazynID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Button_Usun_Surowiec = New System.Windows.Forms.Button()
        Me.Button_Dodaj_Surowiec = New System.Windows.Forms.Button()
        Me.Button_Filtruj_Surowce = New System.Windows.Forms.Button()
        Me.TextBox_Surowce_Filtruj = New System.Windows.Forms.TextBox()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.DGV_Cechy = New System.Windows.Forms.DataGridView()
        Me.Label_Wybor_Cech = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.DGV_Dostawy = New System.Windows.Forms.DataGridView()
        Me.DGV_Dostawy_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Dostawy_KOD = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Dostawy_Wartosc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel_ALL = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RadioButton_stare = New System.Windows.Forms.RadioButton()
        Me.RadioButton_normalne = New System.Windows.Forms.RadioButton()
        Me.DGV_Cechy_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Cechy_IloscDoPobrania = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        CType(Me.DGV_UZ, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.NumericUpDown_Wielokrotnosc_DOD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_Wielokrotnosc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_Surowce, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.Panel5.SuspendLayout()
        CType(Me.DGV_Cechy, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_Dostawy, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_ALL.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        '_Form_Opcje
        '
        Me._Form_Opcje.Location = New System.Drawing.Point(22, 22)
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(3, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(109, 13)
        Me.Label2.TabIndex = 84
        Me.Label2.Text = "Lista RO z produktem"
        '
        'RadioButton_UZ_BrakProduktuNaDzien
        '
        Me.RadioButton_UZ_BrakProduktuNaDzien.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RadioButton_UZ_BrakProduktuNaDzien.AutoSize = True
        Me.RadioButton_UZ_BrakProduktuNaDzien.BackColor = System.Drawing.Color.Transparent
        Me.RadioButton_UZ_BrakProduktuNaDzien.Location = New System.Drawing.Point(561, 618)
        Me.RadioButton_UZ_BrakProduktuNaDzien.Name = "RadioButton_UZ_BrakProduktuNaDzien"
        Me.RadioButton_UZ_BrakProduktuNaDzien.Size = New System.Drawing.Size(176, 17)
        Me.RadioButton_UZ_BrakProduktuNaDzien.TabIndex = 90
        Me.RadioButton_UZ_BrakProduktuNaDzien.Text = "UZ z brakiem produktu na dzień"
        Me.RadioButton_UZ_BrakProduktuNaDzien.UseVisualStyleBackColor = False
        Me.RadioButton_UZ_BrakProduktuNaDzien.Visible = False
        '
        'RadioButton_UZ_BrakSurowca
        '
        Me.RadioButton_UZ_BrakSurowca.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RadioButton_UZ_BrakSurowca.AutoSize = True
        Me.RadioButton_UZ_BrakSurowca.BackColor = System.Drawing.Color.Transparent
        Me.RadioButton_UZ_BrakSurowca.Location = New System.Drawing.Point(561, 595)
        Me.RadioButton_UZ_BrakSurowca.Name = "RadioButton_UZ_BrakSurowca"
        Me.RadioButton_UZ_BrakSurowca.Size = New System.Drawing.Size(131, 17)
        Me.RadioButton_UZ_BrakSurowca.TabIndex = 92
        Me.RadioButton_UZ_BrakSurowca.Text = "UZ z brakiem surowca"
        Me.RadioButton_UZ_BrakSurowca.UseVisualStyleBackColor = False
        Me.RadioButton_UZ_BrakSurowca.Visible = False
        '
        'RadioButton_UZ_ALL
        '
        Me.RadioButton_UZ_ALL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RadioButton_UZ_ALL.AutoSize = True
        Me.RadioButton_UZ_ALL.BackColor = System.Drawing.Color.Transparent
        Me.RadioButton_UZ_ALL.Checked = True
        Me.RadioButton_UZ_ALL.Location = New System.Drawing.Point(561, 572)
        Me.RadioButton_UZ_ALL.Name = "RadioButton_UZ_ALL"
        Me.RadioButton_UZ_ALL.Size = New System.Drawing.Size(91, 17)
        Me.RadioButton_UZ_ALL.TabIndex = 91
        Me.RadioButton_UZ_ALL.TabStop = True
        Me.RadioButton_UZ_ALL.Text = "Wszystkie UZ"
        Me.RadioButton_UZ_ALL.UseVisualStyleBackColor = False
        Me.RadioButton_UZ_ALL.Visible = False
        '
        'DTP_StanNa
        '
        Me.DTP_StanNa.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DTP_StanNa.Checked = False
        Me.DTP_StanNa.CustomFormat = "yyyy-MM-dd"
        Me.DTP_StanNa.Enabled = False
        Me.DTP_StanNa.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DTP_StanNa.Location = New System.Drawing.Point(740, 618)
        Me.DTP_StanNa.Name = "DTP_StanNa"
        Me.DTP_StanNa.Size = New System.Drawing.Size(89, 20)
        Me.DTP_StanNa.TabIndex = 86
        Me.DTP_StanNa.Visible = False
        '
        'Button_Generuj
        '
        Me.Button_Generuj.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Generuj.BackgroundImage = CType(resources.GetObject("Button_Generuj.BackgroundImage"), System.Drawing.Image)
        Me.Button_Generuj.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_Generuj.Image = CType(resources.GetObject("Button_Generuj.Image"), System.Drawing.Image)
        Me.Button_Generuj.Location = New System.Drawing.Point(968, 584)
        Me.Button_Generuj.Name = "Button_Generuj"
        Me.Button_Generuj.Size = New System.Drawing.Size(176, 50)
        Me.Button_Generuj.TabIndex = 94
        Me.Button_Generuj.Text = "Generuj RW / PW"
        Me.Button_Generuj.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button_Generuj.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button_Generuj.UseVisualStyleBackColor = True
        '
        'Button_Filtruj_UZ
        '
        Me.Button_Filtruj_UZ.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Filtruj_UZ.BackgroundImage = CType(resources.GetObject("Button_Filtruj_UZ.BackgroundImage"), System.Drawing.Image)
        Me.Button_Filtruj_UZ.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_Filtruj_UZ.Image = CType(resources.GetObject("Button_Filtruj_UZ.Image"), System.Drawing.Image)
        Me.Button_Filtruj_UZ.Location = New System.Drawing.Point(285, 11)
        Me.Button_Filtruj_UZ.Name = "Button_Filtruj_UZ"
        Me.Button_Filtruj_UZ.Size = New System.Drawing.Size(33, 26)
        Me.Button_Filtruj_UZ.TabIndex = 95
        Me.Button_Filtruj_UZ.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button_Filtruj_UZ.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button_Filtruj_UZ.UseVisualStyleBackColor = True
        '
        'TextBox_UZ_Filtruj
        '
        Me.TextBox_UZ_Filtruj.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_UZ_Filtruj.Location = New System.Drawing.Point(53, 15)
        Me.TextBox_UZ_Filtruj.Name = "TextBox_UZ_Filtruj"
        Me.TextBox_UZ_Filtruj.Size = New System.Drawing.Size(226, 20)
        Me.TextBox_UZ_Filtruj.TabIndex = 97
        '
        'Button_Odswiez
        '
        Me.Button_Odswiez.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_Odswiez.BackgroundImage = CType(resources.GetObject("Button_Odswiez.BackgroundImage"), System.Drawing.Image)
        Me.Button_Odswiez.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_Odswiez.Image = CType(resources.GetObject("Button_Odswiez.Image"), System.Drawing.Image)
        Me.Button_Odswiez.Location = New System.Drawing.Point(3, 11)
        Me.Button_Odswiez.Name = "Button_Odswiez"
        Me.Button_Odswiez.Size = New System.Drawing.Size(33, 26)
        Me.Button_Odswiez.TabIndex = 98
        Me.Button_Odswiez.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button_Odswiez.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button_Odswiez.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel3, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel4, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(321, 553)
        Me.TableLayoutPanel1.TabIndex = 102
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Button_Odswiez)
        Me.Panel3.Controls.Add(Me.Button_Filtruj_UZ)
        Me.Panel3.Controls.Add(Me.TextBox_UZ_Filtruj)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 513)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(321, 40)
        Me.Panel3.TabIndex = 104
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.DGV_UZ)
        Me.Panel4.Controls.Add(Me.Label2)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(321, 513)
        Me.Panel4.TabIndex = 105
        '
        'DGV_UZ
        '
        Me.DGV_UZ.AccessibleName = ""
        Me.DGV_UZ.AllowUserToAddRows = False
        Me.DGV_UZ.AllowUserToDeleteRows = False
        Me.DGV_UZ.AllowUserToResizeColumns = False
        Me.DGV_UZ.AllowUserToResizeRows = False
        Me.DGV_UZ.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DGV_UZ.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DGV_UZ.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DGV_UZ.BackgroundColor = System.Drawing.Color.White
        Me.DGV_UZ.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DGV_UZ.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.LightBlue
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.Orange
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGV_UZ.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DGV_UZ.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_UZ.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DGV_UZ_TwrID, Me.DGV_UZ_TrnID, Me.DGV_UZ_TreID, Me.DGV_UZ_NumerPelny, Me.DGV_UZ_Nazwa, Me.DGV_UZ_Generuj})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGV_UZ.DefaultCellStyle = DataGridViewCellStyle4
        Me.DGV_UZ.EnableHeadersVisualStyles = False
        Me.DGV_UZ.GridColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DGV_UZ.Location = New System.Drawing.Point(3, 28)
        Me.DGV_UZ.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.DGV_UZ.MultiSelect = False
        Me.DGV_UZ.Name = "DGV_UZ"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGV_UZ.RowHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.DGV_UZ.RowHeadersVisible = False
        Me.DGV_UZ.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGV_UZ.RowsDefaultCellStyle = DataGridViewCellStyle6
        Me.DGV_UZ.RowTemplate.Height = 18
        Me.DGV_UZ.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGV_UZ.Size = New System.Drawing.Size(315, 482)
        Me.DGV_UZ.TabIndex = 85
        '
        'DGV_UZ_TwrID
        '
        Me.DGV_UZ_TwrID.DataPropertyName = "Twr_TwrID"
        Me.DGV_UZ_TwrID.HeaderText = "DGV_UZ_TwrID"
        Me.DGV_UZ_TwrID.Name = "DGV_UZ_TwrID"
        Me.DGV_UZ_TwrID.ReadOnly = True
        Me.DGV_UZ_TwrID.Visible = False
        Me.DGV_UZ_TwrID.Width = 103
        '
        'DGV_UZ_TrnID
        '
        Me.DGV_UZ_TrnID.DataPropertyName = "Trn_TrnID"
        Me.DGV_UZ_TrnID.HeaderText = "DGV_UZ_TrnID"
        Me.DGV_UZ_TrnID.Name = "DGV_UZ_TrnID"
        Me.DGV_UZ_TrnID.Visible = False
        Me.DGV_UZ_TrnID.Width = 101
        '
        'DGV_UZ_TreID
        '
        Me.DGV_UZ_TreID.DataPropertyName = "Tre_TreID"
        Me.DGV_UZ_TreID.HeaderText = "DGV_UZ_TreID"
        Me.DGV_UZ_TreID.Name = "DGV_UZ_TreID"
        Me.DGV_UZ_TreID.Visible = False
        Me.DGV_UZ_TreID.Width = 101
        '
        'DGV_UZ_NumerPelny
        '
        Me.DGV_UZ_NumerPelny.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DGV_UZ_NumerPelny.DataPropertyName = "Trn_NumerPelny"
        DataGridViewCellStyle37.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle37.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGV_UZ_NumerPelny.DefaultCellStyle = DataGridViewCellStyle37
        Me.DGV_UZ_NumerPelny.HeaderText = "Dokument"
        Me.DGV_UZ_NumerPelny.Name = "DGV_UZ_NumerPelny"
        Me.DGV_UZ_NumerPelny.ReadOnly = True
        Me.DGV_UZ_NumerPelny.Width = 88
        '
        'DGV_UZ_Nazwa
        '
        Me.DGV_UZ_Nazwa.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DGV_UZ_Nazwa.DataPropertyName = "Nazwa"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGV_UZ_Nazwa.DefaultCellStyle = DataGridViewCellStyle7
        Me.DGV_UZ_Nazwa.HeaderText = "Nazwa"
        Me.DGV_UZ_Nazwa.Name = "DGV_UZ_Nazwa"
        Me.DGV_UZ_Nazwa.ReadOnly = True
        '
        'DGV_UZ_Generuj
        '
        Me.DGV_UZ_Generuj.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCellsExceptHeader
        Me.DGV_UZ_Generuj.HeaderText = "Generuj"
        Me.DGV_UZ_Generuj.Name = "DGV_UZ_Generuj"
        Me.DGV_UZ_Generuj.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGV_UZ_Generuj.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DGV_UZ_Generuj.ToolTipText = "Generuj dokumenty"
        Me.DGV_UZ_Generuj.Width = 5
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.RadioButton_CenaWazona)
        Me.GroupBox1.Controls.Add(Me.RadioButton_CenaCennik)
        Me.GroupBox1.Location = New System.Drawing.Point(303, 571)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(236, 66)
        Me.GroupBox1.TabIndex = 103
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Ustal ceny produktów na podstawie:"
        '
        'RadioButton_CenaWazona
        '
        Me.RadioButton_CenaWazona.AutoSize = True
        Me.RadioButton_CenaWazona.Checked = True
        Me.RadioButton_CenaWazona.Location = New System.Drawing.Point(23, 42)
        Me.RadioButton_CenaWazona.Name = "RadioButton_CenaWazona"
        Me.RadioButton_CenaWazona.Size = New System.Drawing.Size(154, 17)
        Me.RadioButton_CenaWazona.TabIndex = 1
        Me.RadioButton_CenaWazona.TabStop = True
        Me.RadioButton_CenaWazona.Text = "średniej wartości surowców"
        Me.RadioButton_CenaWazona.UseVisualStyleBackColor = True
        '
        'RadioButton_CenaCennik
        '
        Me.RadioButton_CenaCennik.AutoSize = True
        Me.RadioButton_CenaCennik.Location = New System.Drawing.Point(23, 19)
        Me.RadioButton_CenaCennik.Name = "RadioButton_CenaCennik"
        Me.RadioButton_CenaCennik.Size = New System.Drawing.Size(97, 17)
        Me.RadioButton_CenaCennik.TabIndex = 0
        Me.RadioButton_CenaCennik.Text = "ceny z cennika"
        Me.RadioButton_CenaCennik.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.BackColor = System.Drawing.Color.Transparent
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer1.Location = New System.Drawing.Point(8, 8)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TableLayoutPanel1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(1136, 557)
        Me.SplitContainer1.SplitterDistance = 325
        Me.SplitContainer1.TabIndex = 104
        '
        'SplitContainer2
        '
        Me.SplitContainer2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.TableLayoutPanel2)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer3)
        Me.SplitContainer2.Size = New System.Drawing.Size(807, 557)
        Me.SplitContainer2.SplitterDistance = 274
        Me.SplitContainer2.TabIndex = 105
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Panel2, 0, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(803, 270)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.NumericUpDown_Wielokrotnosc_DOD)
        Me.Panel1.Controls.Add(Me.ComboBox_Receptura)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.NumericUpDown_Wielokrotnosc)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.DGV_Surowce)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(803, 230)
        Me.Panel1.TabIndex = 105
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label6.Location = New System.Drawing.Point(426, 5)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(71, 13)
        Me.Label6.TabIndex = 88
        Me.Label6.Text = "dod.il.prod."
        '
        'NumericUpDown_Wielokrotnosc_DOD
        '
        Me.NumericUpDown_Wielokrotnosc_DOD.DecimalPlaces = 4
        Me.NumericUpDown_Wielokrotnosc_DOD.Location = New System.Drawing.Point(503, 3)
        Me.NumericUpDown_Wielokrotnosc_DOD.Maximum = New Decimal(New Integer() {1215752191, 23, 0, 262144})
        Me.NumericUpDown_Wielokrotnosc_DOD.Name = "NumericUpDown_Wielokrotnosc_DOD"
        Me.NumericUpDown_Wielokrotnosc_DOD.Size = New System.Drawing.Size(80, 20)
        Me.NumericUpDown_Wielokrotnosc_DOD.TabIndex = 87
        Me.NumericUpDown_Wielokrotnosc_DOD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ComboBox_Receptura
        '
        Me.ComboBox_Receptura.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_Receptura.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Receptura.FormattingEnabled = True
        Me.ComboBox_Receptura.Location = New System.Drawing.Point(600, 2)
        Me.ComboBox_Receptura.Name = "ComboBox_Receptura"
        Me.ComboBox_Receptura.Size = New System.Drawing.Size(200, 21)
        Me.ComboBox_Receptura.TabIndex = 86
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label4.Location = New System.Drawing.Point(166, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(146, 13)
        Me.Label4.TabIndex = 85
        Me.Label4.Text = "wielokrotność receptury:"
        '
        'NumericUpDown_Wielokrotnosc
        '
        Me.NumericUpDown_Wielokrotnosc.DecimalPlaces = 4
        Me.NumericUpDown_Wielokrotnosc.Location = New System.Drawing.Point(318, 3)
        Me.NumericUpDown_Wielokrotnosc.Maximum = New Decimal(New Integer() {1215752191, 23, 0, 262144})
        Me.NumericUpDown_Wielokrotnosc.Minimum = New Decimal(New Integer() {1, 0, 0, 262144})
        Me.NumericUpDown_Wielokrotnosc.Name = "NumericUpDown_Wielokrotnosc"
        Me.NumericUpDown_Wielokrotnosc.Size = New System.Drawing.Size(80, 20)
        Me.NumericUpDown_Wielokrotnosc.TabIndex = 84
        Me.NumericUpDown_Wielokrotnosc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDown_Wielokrotnosc.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(3, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(148, 13)
        Me.Label1.TabIndex = 83
        Me.Label1.Text = "Składniki receptury (surowce)"
        '
        'DGV_Surowce
        '
        Me.DGV_Surowce.AccessibleName = ""
        Me.DGV_Surowce.AllowUserToAddRows = False
        Me.DGV_Surowce.AllowUserToDeleteRows = False
        Me.DGV_Surowce.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DGV_Surowce.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DGV_Surowce.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DGV_Surowce.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.DGV_Surowce.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DGV_Surowce.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.LightBlue
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.Color.Orange
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGV_Surowce.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle8
        Me.DGV_Surowce.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Surowce.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DGV_Surowce_ROWid, Me.DGV_Surowce_id, Me.DGV_Surowce_TWR_USL, Me.DGV_Surowce_Receptura, Me.DGV_Surowce_Kod, Me.DGV_Surowce_JMsurowca, Me.DGV_Surowce_Ilosc0, Me.DGV_Surowce_Ilosc, Me.DGV_Surowce_IloscZreki, Me.DGV_Surowce_Cena, Me.DGV_Surowce_CenaZreki, Me.DGV_Surowce_Wartosc, Me.DGV_Surowce_Nazwa, Me.DGV_Surowce_Magazyn, Me.DGV_Surowce_MagazynID})
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.BackColor = System.Drawing.Color.Gainsboro
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGV_Surowce.DefaultCellStyle = DataGridViewCellStyle11
        Me.DGV_Surowce.EnableHeadersVisualStyles = False
        Me.DGV_Surowce.GridColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DGV_Surowce.Location = New System.Drawing.Point(3, 28)
        Me.DGV_Surowce.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.DGV_Surowce.MultiSelect = False
        Me.DGV_Surowce.Name = "DGV_Surowce"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGV_Surowce.RowHeadersDefaultCellStyle = DataGridViewCellStyle12
        Me.DGV_Surowce.RowHeadersVisible = False
        Me.DGV_Surowce.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGV_Surowce.RowsDefaultCellStyle = DataGridViewCellStyle13
        Me.DGV_Surowce.RowTemplate.Height = 18
        Me.DGV_Surowce.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGV_Surowce.Size = New System.Drawing.Size(797, 199)
        Me.DGV_Surowce.TabIndex = 82
        '
        'DGV_Surowce_ROWid
        '
        Me.DGV_Surowce_ROWid.DataPropertyName = "_ROW_ID_"
        Me.DGV_Surowce_ROWid.HeaderText = "DGV_Surowce_ROWid"
        Me.DGV_Surowce_ROWid.Name = "DGV_Surowce_ROWid"
        Me.DGV_Surowce_ROWid.Visible = False
        Me.DGV_Surowce_ROWid.Width = 141
        '
        'DGV_Surowce_id
        '
        Me.DGV_Surowce_id.DataPropertyName = "PdS_TwrId"
        Me.DGV_Surowce_id.HeaderText = "ID"
        Me.DGV_Surowce_id.Name = "DGV_Surowce_id"
        Me.DGV_Surowce_id.ReadOnly = True
        Me.DGV_Surowce_id.Visible = False
        Me.DGV_Surowce_id.Width = 25
        '
        'DGV_Surowce_TWR_USL
        '
        Me.DGV_Surowce_TWR_USL.DataPropertyName = "Twr_Typ"
        Me.DGV_Surowce_TWR_USL.HeaderText = "TWR_USŁ"
        Me.DGV_Surowce_TWR_USL.Name = "DGV_Surowce_TWR_USL"
        Me.DGV_Surowce_TWR_USL.Visible = False
        Me.DGV_Surowce_TWR_USL.Width = 73
        '
        'DGV_Surowce_Receptura
        '
        Me.DGV_Surowce_Receptura.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DGV_Surowce_Receptura.DataPropertyName = "Receptura"
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGV_Surowce_Receptura.DefaultCellStyle = DataGridViewCellStyle14
        Me.DGV_Surowce_Receptura.HeaderText = "Receptura"
        Me.DGV_Surowce_Receptura.Name = "DGV_Surowce_Receptura"
        Me.DGV_Surowce_Receptura.ReadOnly = True
        Me.DGV_Surowce_Receptura.Visible = False
        '
        'DGV_Surowce_Kod
        '
        Me.DGV_Surowce_Kod.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DGV_Surowce_Kod.DataPropertyName = "twr_kod"
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGV_Surowce_Kod.DefaultCellStyle = DataGridViewCellStyle15
        Me.DGV_Surowce_Kod.HeaderText = "Kod"
        Me.DGV_Surowce_Kod.Name = "DGV_Surowce_Kod"
        Me.DGV_Surowce_Kod.ReadOnly = True
        Me.DGV_Surowce_Kod.Width = 53
        '
        'DGV_Surowce_JMsurowca
        '
        Me.DGV_Surowce_JMsurowca.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DGV_Surowce_JMsurowca.DataPropertyName = "PdS_Jm"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGV_Surowce_JMsurowca.DefaultCellStyle = DataGridViewCellStyle2
        Me.DGV_Surowce_JMsurowca.HeaderText = "J.M."
        Me.DGV_Surowce_JMsurowca.Name = "DGV_Surowce_JMsurowca"
        Me.DGV_Surowce_JMsurowca.ReadOnly = True
        Me.DGV_Surowce_JMsurowca.Width = 55
        '
        'DGV_Surowce_Ilosc0
        '
        Me.DGV_Surowce_Ilosc0.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DGV_Surowce_Ilosc0.DataPropertyName = "PDS_IloscJM0"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.Format = "N4"
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGV_Surowce_Ilosc0.DefaultCellStyle = DataGridViewCellStyle3
        Me.DGV_Surowce_Ilosc0.HeaderText = "Ilość (rec)"
        Me.DGV_Surowce_Ilosc0.Name = "DGV_Surowce_Ilosc0"
        Me.DGV_Surowce_Ilosc0.ReadOnly = True
        Me.DGV_Surowce_Ilosc0.Width = 88
        '
        'DGV_Surowce_Ilosc
        '
        Me.DGV_Surowce_Ilosc.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DGV_Surowce_Ilosc.DataPropertyName = "PDS_IloscJM"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle10.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle10.Format = "N4"
        DataGridViewCellStyle10.NullValue = Nothing
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGV_Surowce_Ilosc.DefaultCellStyle = DataGridViewCellStyle10
        Me.DGV_Surowce_Ilosc.HeaderText = "Ilość (prod)"
        Me.DGV_Surowce_Ilosc.Name = "DGV_Surowce_Ilosc"
        Me.DGV_Surowce_Ilosc.ReadOnly = True
        Me.DGV_Surowce_Ilosc.Width = 95
        '
        'DGV_Surowce_IloscZreki
        '
        Me.DGV_Surowce_IloscZreki.DataPropertyName = "IloscZreki"
        DataGridViewCellStyle26.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle26.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle26.Format = "n4"
        DataGridViewCellStyle26.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGV_Surowce_IloscZreki.DefaultCellStyle = DataGridViewCellStyle26
        Me.DGV_Surowce_IloscZreki.HeaderText = "Ilość z ręki"
        Me.DGV_Surowce_IloscZreki.Name = "DGV_Surowce_IloscZreki"
        Me.DGV_Surowce_IloscZreki.Width = 93
        '
        'DGV_Surowce_Cena
        '
        Me.DGV_Surowce_Cena.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DGV_Surowce_Cena.DataPropertyName = "cena"
        DataGridViewCellStyle27.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle27.Format = "n2"
        DataGridViewCellStyle27.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGV_Surowce_Cena.DefaultCellStyle = DataGridViewCellStyle27
        Me.DGV_Surowce_Cena.HeaderText = "Cena"
        Me.DGV_Surowce_Cena.Name = "DGV_Surowce_Cena"
        Me.DGV_Surowce_Cena.ReadOnly = True
        Me.DGV_Surowce_Cena.Width = 60
        '
        'DGV_Surowce_CenaZreki
        '
        Me.DGV_Surowce_CenaZreki.DataPropertyName = "CenaZreki"
        DataGridViewCellStyle38.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle38.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle38.Format = "n2"
        DataGridViewCellStyle38.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGV_Surowce_CenaZreki.DefaultCellStyle = DataGridViewCellStyle38
        Me.DGV_Surowce_CenaZreki.HeaderText = "Cena z ręki"
        Me.DGV_Surowce_CenaZreki.Name = "DGV_Surowce_CenaZreki"
        Me.DGV_Surowce_CenaZreki.Width = 95
        '
        'DGV_Surowce_Wartosc
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle9.Format = "N2"
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGV_Surowce_Wartosc.DefaultCellStyle = DataGridViewCellStyle9
        Me.DGV_Surowce_Wartosc.HeaderText = "Wartość"
        Me.DGV_Surowce_Wartosc.Name = "DGV_Surowce_Wartosc"
        Me.DGV_Surowce_Wartosc.Width = 78
        '
        'DGV_Surowce_Nazwa
        '
        Me.DGV_Surowce_Nazwa.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DGV_Surowce_Nazwa.DataPropertyName = "Twr_Nazwa"
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGV_Surowce_Nazwa.DefaultCellStyle = DataGridViewCellStyle16
        Me.DGV_Surowce_Nazwa.HeaderText = "Nazwa"
        Me.DGV_Surowce_Nazwa.Name = "DGV_Surowce_Nazwa"
        Me.DGV_Surowce_Nazwa.ReadOnly = True
        Me.DGV_Surowce_Nazwa.Width = 69
        '
        'DGV_Surowce_Magazyn
        '
        Me.DGV_Surowce_Magazyn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DGV_Surowce_Magazyn.DataPropertyName = "Mag_Symbol"
        Me.DGV_Surowce_Magazyn.HeaderText = "Magazyn"
        Me.DGV_Surowce_Magazyn.Name = "DGV_Surowce_Magazyn"
        Me.DGV_Surowce_Magazyn.ReadOnly = True
        Me.DGV_Surowce_Magazyn.Width = 81
        '
        'DGV_Surowce_MagazynID
        '
        Me.DGV_Surowce_MagazynID.DataPropertyName = "PdS_MagId"
        Me.DGV_Surowce_MagazynID.HeaderText = "MagazynID"
        Me.DGV_Surowce_MagazynID.Name = "DGV_Surowce_MagazynID"
        Me.DGV_Surowce_MagazynID.Visible = False
        Me.DGV_Surowce_MagazynID.Width = 94
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Button_Usun_Surowiec)
        Me.Panel2.Controls.Add(Me.Button_Dodaj_Surowiec)
        Me.Panel2.Controls.Add(Me.Button_Filtruj_Surowce)
        Me.Panel2.Controls.Add(Me.TextBox_Surowce_Filtruj)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 230)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(803, 40)
        Me.Panel2.TabIndex = 104
        '
        'Button_Usun_Surowiec
        '
        Me.Button_Usun_Surowiec.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_Usun_Surowiec.BackgroundImage = CType(resources.GetObject("Button_Usun_Surowiec.BackgroundImage"), System.Drawing.Image)
        Me.Button_Usun_Surowiec.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_Usun_Surowiec.Enabled = False
        Me.Button_Usun_Surowiec.Image = CType(resources.GetObject("Button_Usun_Surowiec.Image"), System.Drawing.Image)
        Me.Button_Usun_Surowiec.Location = New System.Drawing.Point(42, 11)
        Me.Button_Usun_Surowiec.Name = "Button_Usun_Surowiec"
        Me.Button_Usun_Surowiec.Size = New System.Drawing.Size(33, 26)
        Me.Button_Usun_Surowiec.TabIndex = 102
        Me.Button_Usun_Surowiec.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button_Usun_Surowiec.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button_Usun_Surowiec.UseVisualStyleBackColor = True
        '
        'Button_Dodaj_Surowiec
        '
        Me.Button_Dodaj_Surowiec.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_Dodaj_Surowiec.BackgroundImage = CType(resources.GetObject("Button_Dodaj_Surowiec.BackgroundImage"), System.Drawing.Image)
        Me.Button_Dodaj_Surowiec.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_Dodaj_Surowiec.Image = CType(resources.GetObject("Button_Dodaj_Surowiec.Image"), System.Drawing.Image)
        Me.Button_Dodaj_Surowiec.Location = New System.Drawing.Point(3, 11)
        Me.Button_Dodaj_Surowiec.Name = "Button_Dodaj_Surowiec"
        Me.Button_Dodaj_Surowiec.Size = New System.Drawing.Size(33, 26)
        Me.Button_Dodaj_Surowiec.TabIndex = 101
        Me.Button_Dodaj_Surowiec.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button_Dodaj_Surowiec.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button_Dodaj_Surowiec.UseVisualStyleBackColor = True
        '
        'Button_Filtruj_Surowce
        '
        Me.Button_Filtruj_Surowce.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Filtruj_Surowce.BackgroundImage = CType(resources.GetObject("Button_Filtruj_Surowce.BackgroundImage"), System.Drawing.Image)
        Me.Button_Filtruj_Surowce.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_Filtruj_Surowce.Image = CType(resources.GetObject("Button_Filtruj_Surowce.Image"), System.Drawing.Image)
        Me.Button_Filtruj_Surowce.Location = New System.Drawing.Point(767, 11)
        Me.Button_Filtruj_Surowce.Name = "Button_Filtruj_Surowce"
        Me.Button_Filtruj_Surowce.Size = New System.Drawing.Size(33, 26)
        Me.Button_Filtruj_Surowce.TabIndex = 96
        Me.Button_Filtruj_Surowce.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button_Filtruj_Surowce.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button_Filtruj_Surowce.UseVisualStyleBackColor = True
        '
        'TextBox_Surowce_Filtruj
        '
        Me.TextBox_Surowce_Filtruj.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_Surowce_Filtruj.Location = New System.Drawing.Point(94, 15)
        Me.TextBox_Surowce_Filtruj.Name = "TextBox_Surowce_Filtruj"
        Me.TextBox_Surowce_Filtruj.Size = New System.Drawing.Size(667, 20)
        Me.TextBox_Surowce_Filtruj.TabIndex = 100
        '
        'SplitContainer3
        '
        Me.SplitContainer3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.Panel5)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.Label5)
        Me.SplitContainer3.Panel2.Controls.Add(Me.DGV_Dostawy)
        Me.SplitContainer3.Size = New System.Drawing.Size(807, 279)
        Me.SplitContainer3.SplitterDistance = 149
        Me.SplitContainer3.TabIndex = 106
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.DGV_Cechy)
        Me.Panel5.Controls.Add(Me.Label_Wybor_Cech)
        Me.Panel5.Controls.Add(Me.Label3)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(803, 145)
        Me.Panel5.TabIndex = 105
        '
        'DGV_Cechy
        '
        Me.DGV_Cechy.AllowUserToAddRows = False
        Me.DGV_Cechy.AllowUserToDeleteRows = False
        Me.DGV_Cechy.AllowUserToResizeColumns = False
        Me.DGV_Cechy.AllowUserToResizeRows = False
        Me.DGV_Cechy.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DGV_Cechy.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DGV_Cechy.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DGV_Cechy.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle17.BackColor = System.Drawing.Color.LightBlue
        DataGridViewCellStyle17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle17.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle17.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle17.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle17.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGV_Cechy.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle17
        Me.DGV_Cechy.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Cechy.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DGV_Cechy_IloscDoPobrania})
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle18.BackColor = System.Drawing.Color.LightGray
        DataGridViewCellStyle18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle18.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle18.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle18.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle18.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGV_Cechy.DefaultCellStyle = DataGridViewCellStyle18
        Me.DGV_Cechy.Location = New System.Drawing.Point(3, 16)
        Me.DGV_Cechy.MultiSelect = False
        Me.DGV_Cechy.Name = "DGV_Cechy"
        Me.DGV_Cechy.RowHeadersVisible = False
        DataGridViewCellStyle19.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        DataGridViewCellStyle19.SelectionForeColor = System.Drawing.Color.Black
        Me.DGV_Cechy.RowsDefaultCellStyle = DataGridViewCellStyle19
        Me.DGV_Cechy.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGV_Cechy.Size = New System.Drawing.Size(797, 126)
        Me.DGV_Cechy.TabIndex = 109
        '
        'Label_Wybor_Cech
        '
        Me.Label_Wybor_Cech.AutoSize = True
        Me.Label_Wybor_Cech.Location = New System.Drawing.Point(3, 0)
        Me.Label_Wybor_Cech.Name = "Label_Wybor_Cech"
        Me.Label_Wybor_Cech.Size = New System.Drawing.Size(169, 13)
        Me.Label_Wybor_Cech.TabIndex = 108
        Me.Label_Wybor_Cech.Text = "Wybierz partię dla pozycji surowca"
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label3.Location = New System.Drawing.Point(3, 29)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(794, 41)
        Me.Label3.TabIndex = 110
        Me.Label3.Text = "Brak dostępnych partii, zostanie użyte FiFo."
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(125, 13)
        Me.Label5.TabIndex = 111
        Me.Label5.Text = "Ustal dane pratii dostawy"
        '
        'DGV_Dostawy
        '
        Me.DGV_Dostawy.AllowUserToAddRows = False
        Me.DGV_Dostawy.AllowUserToDeleteRows = False
        Me.DGV_Dostawy.AllowUserToResizeColumns = False
        Me.DGV_Dostawy.AllowUserToResizeRows = False
        Me.DGV_Dostawy.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DGV_Dostawy.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells
        Me.DGV_Dostawy.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DGV_Dostawy.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle20.BackColor = System.Drawing.Color.LightBlue
        DataGridViewCellStyle20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle20.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle20.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle20.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle20.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGV_Dostawy.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle20
        Me.DGV_Dostawy.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Dostawy.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DGV_Dostawy_ID, Me.DGV_Dostawy_KOD, Me.DGV_Dostawy_Wartosc})
        Me.DGV_Dostawy.Location = New System.Drawing.Point(3, 16)
        Me.DGV_Dostawy.MultiSelect = False
        Me.DGV_Dostawy.Name = "DGV_Dostawy"
        Me.DGV_Dostawy.RowHeadersVisible = False
        DataGridViewCellStyle21.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        DataGridViewCellStyle21.SelectionForeColor = System.Drawing.Color.Black
        Me.DGV_Dostawy.RowsDefaultCellStyle = DataGridViewCellStyle21
        Me.DGV_Dostawy.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGV_Dostawy.Size = New System.Drawing.Size(797, 103)
        Me.DGV_Dostawy.TabIndex = 110
        '
        'DGV_Dostawy_ID
        '
        Me.DGV_Dostawy_ID.DataPropertyName = "DeA_DeAId"
        Me.DGV_Dostawy_ID.HeaderText = "id"
        Me.DGV_Dostawy_ID.Name = "DGV_Dostawy_ID"
        Me.DGV_Dostawy_ID.Visible = False
        Me.DGV_Dostawy_ID.Width = 21
        '
        'DGV_Dostawy_KOD
        '
        Me.DGV_Dostawy_KOD.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DGV_Dostawy_KOD.DataPropertyName = "DeA_Kod"
        DataGridViewCellStyle22.BackColor = System.Drawing.Color.LightGray
        DataGridViewCellStyle22.SelectionBackColor = System.Drawing.Color.LightGray
        Me.DGV_Dostawy_KOD.DefaultCellStyle = DataGridViewCellStyle22
        Me.DGV_Dostawy_KOD.HeaderText = "Kod cechy"
        Me.DGV_Dostawy_KOD.Name = "DGV_Dostawy_KOD"
        Me.DGV_Dostawy_KOD.ReadOnly = True
        Me.DGV_Dostawy_KOD.Width = 77
        '
        'DGV_Dostawy_Wartosc
        '
        Me.DGV_Dostawy_Wartosc.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DGV_Dostawy_Wartosc.DataPropertyName = "TwA_WartoscTxt"
        Me.DGV_Dostawy_Wartosc.HeaderText = "Wartość cechy"
        Me.DGV_Dostawy_Wartosc.Name = "DGV_Dostawy_Wartosc"
        '
        'Panel_ALL
        '
        Me.Panel_ALL.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_ALL.BackColor = System.Drawing.Color.Transparent
        Me.Panel_ALL.Controls.Add(Me.GroupBox2)
        Me.Panel_ALL.Controls.Add(Me.SplitContainer1)
        Me.Panel_ALL.Controls.Add(Me.GroupBox1)
        Me.Panel_ALL.Controls.Add(Me.Button_Generuj)
        Me.Panel_ALL.Controls.Add(Me.RadioButton_UZ_BrakProduktuNaDzien)
        Me.Panel_ALL.Controls.Add(Me.RadioButton_UZ_BrakSurowca)
        Me.Panel_ALL.Controls.Add(Me.RadioButton_UZ_ALL)
        Me.Panel_ALL.Controls.Add(Me.DTP_StanNa)
        Me.Panel_ALL.Location = New System.Drawing.Point(4, 4)
        Me.Panel_ALL.Name = "Panel_ALL"
        Me.Panel_ALL.Size = New System.Drawing.Size(1155, 640)
        Me.Panel_ALL.TabIndex = 105
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.RadioButton_stare)
        Me.GroupBox2.Controls.Add(Me.RadioButton_normalne)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 571)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(236, 66)
        Me.GroupBox2.TabIndex = 104
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Pokazuj:"
        '
        'RadioButton_stare
        '
        Me.RadioButton_stare.AutoSize = True
        Me.RadioButton_stare.Location = New System.Drawing.Point(23, 42)
        Me.RadioButton_stare.Name = "RadioButton_stare"
        Me.RadioButton_stare.Size = New System.Drawing.Size(119, 17)
        Me.RadioButton_stare.TabIndex = 1
        Me.RadioButton_stare.Text = "już wyprodukowane"
        Me.RadioButton_stare.UseVisualStyleBackColor = True
        '
        'RadioButton_normalne
        '
        Me.RadioButton_normalne.AutoSize = True
        Me.RadioButton_normalne.Checked = True
        Me.RadioButton_normalne.Location = New System.Drawing.Point(23, 19)
        Me.RadioButton_normalne.Name = "RadioButton_normalne"
        Me.RadioButton_normalne.Size = New System.Drawing.Size(73, 17)
        Me.RadioButton_normalne.TabIndex = 0
        Me.RadioButton_normalne.TabStop = True
        Me.RadioButton_normalne.Text = "nowe RW"
        Me.RadioButton_normalne.UseVisualStyleBackColor = True
        '
        'DGV_Cechy_ID
        '
        Me.DGV_Cechy_ID.DataPropertyName = "Tsd_TrsIdDost"
        Me.DGV_Cechy_ID.HeaderText = "id"
        Me.DGV_Cechy_ID.Name = "DGV_Cechy_ID"
        Me.DGV_Cechy_ID.ReadOnly = True
        Me.DGV_Cechy_ID.Visible = False
        Me.DGV_Cechy_ID.Width = 21
        '
        'DGV_Cechy_IloscDoPobrania
        '
        Me.DGV_Cechy_IloscDoPobrania.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle23.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle23.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle23.Format = "N4"
        DataGridViewCellStyle23.NullValue = "0,0000"
        DataGridViewCellStyle23.SelectionBackColor = System.Drawing.Color.White
        DataGridViewCellStyle23.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGV_Cechy_IloscDoPobrania.DefaultCellStyle = DataGridViewCellStyle23
        Me.DGV_Cechy_IloscDoPobrania.HeaderText = "Ilość do pobrania"
        Me.DGV_Cechy_IloscDoPobrania.Name = "DGV_Cechy_IloscDoPobrania"
        Me.DGV_Cechy_IloscDoPobrania.Width = 104
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1160, 673)
        Me.Controls.Add(Me.Panel_ALL)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(989, 489)
        Me.Name = "Form1"
        Me.Text = "JK_OPT_Produkcja"
        Me.Controls.SetChildIndex(Me.Panel_ALL, 0)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        CType(Me.DGV_UZ, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.NumericUpDown_Wielokrotnosc_DOD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_Wielokrotnosc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_Surowce, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        Me.SplitContainer3.Panel2.PerformLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        CType(Me.DGV_Cechy, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_Dostawy, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_ALL.ResumeLayout(False)
        Me.Panel_ALL.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
