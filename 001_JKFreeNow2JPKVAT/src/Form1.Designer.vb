<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits JK_Bibliotekax_4.Form_Pusta

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Button_Wczytaj = New System.Windows.Forms.Button()
        Me.DGV_Dok = New System.Windows.Forms.DataGridView()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.Button_Zapisz = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.DateTimePicker2 = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DGV_Dok_NumerPelny = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Dok_DataDok = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Dok_NIP = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Dok_Kontrahent = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Dok_FirstName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Dok_LastName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Dok_Netto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Dok_VAT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Dok_Brutto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DGV_Dok, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        '_Form_Opcje
        '
        Me._Form_Opcje.Location = New System.Drawing.Point(132, 132)
        '
        'Button_Wczytaj
        '
        Me.Button_Wczytaj.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Wczytaj.BackgroundImage = CType(resources.GetObject("Button_Wczytaj.BackgroundImage"), System.Drawing.Image)
        Me.Button_Wczytaj.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_Wczytaj.FlatAppearance.BorderColor = System.Drawing.Color.Blue
        Me.Button_Wczytaj.Image = CType(resources.GetObject("Button_Wczytaj.Image"), System.Drawing.Image)
        Me.Button_Wczytaj.Location = New System.Drawing.Point(12, 12)
        Me.Button_Wczytaj.Name = "Button_Wczytaj"
        Me.Button_Wczytaj.Size = New System.Drawing.Size(906, 60)
        Me.Button_Wczytaj.TabIndex = 79
        Me.Button_Wczytaj.Text = "Wczytaj plik"
        Me.Button_Wczytaj.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button_Wczytaj.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button_Wczytaj.UseVisualStyleBackColor = True
        '
        'DGV_Dok
        '
        Me.DGV_Dok.AllowUserToAddRows = False
        Me.DGV_Dok.AllowUserToDeleteRows = False
        Me.DGV_Dok.AllowUserToResizeColumns = False
        Me.DGV_Dok.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.LightYellow
        Me.DGV_Dok.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DGV_Dok.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DGV_Dok.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells
        Me.DGV_Dok.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DGV_Dok.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.LightBlue
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGV_Dok.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DGV_Dok.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Dok.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DGV_Dok_NumerPelny, Me.DGV_Dok_DataDok, Me.DGV_Dok_NIP, Me.DGV_Dok_Kontrahent, Me.DGV_Dok_FirstName, Me.DGV_Dok_LastName, Me.DGV_Dok_Netto, Me.DGV_Dok_VAT, Me.DGV_Dok_Brutto})
        Me.DGV_Dok.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DGV_Dok.Location = New System.Drawing.Point(9, 19)
        Me.DGV_Dok.MultiSelect = False
        Me.DGV_Dok.Name = "DGV_Dok"
        Me.DGV_Dok.RowHeadersVisible = False
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.Color.Black
        Me.DGV_Dok.RowsDefaultCellStyle = DataGridViewCellStyle9
        Me.DGV_Dok.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGV_Dok.Size = New System.Drawing.Size(891, 317)
        Me.DGV_Dok.TabIndex = 92
        '
        'GroupBox5
        '
        Me.GroupBox5.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox5.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox5.Controls.Add(Me.DGV_Dok)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 78)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(906, 342)
        Me.GroupBox5.TabIndex = 113
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Dokumenty"
        '
        'Button_Zapisz
        '
        Me.Button_Zapisz.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Zapisz.BackgroundImage = CType(resources.GetObject("Button_Zapisz.BackgroundImage"), System.Drawing.Image)
        Me.Button_Zapisz.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_Zapisz.Enabled = False
        Me.Button_Zapisz.FlatAppearance.BorderColor = System.Drawing.Color.Blue
        Me.Button_Zapisz.Image = CType(resources.GetObject("Button_Zapisz.Image"), System.Drawing.Image)
        Me.Button_Zapisz.Location = New System.Drawing.Point(12, 454)
        Me.Button_Zapisz.Name = "Button_Zapisz"
        Me.Button_Zapisz.Size = New System.Drawing.Size(906, 60)
        Me.Button_Zapisz.TabIndex = 114
        Me.Button_Zapisz.Text = "Rozpocznij eksport do pliku JPK_VAT"
        Me.Button_Zapisz.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button_Zapisz.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button_Zapisz.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "*.csv"
        Me.OpenFileDialog1.Filter = "Plik CSV|*.csv"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(12, 435)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(90, 13)
        Me.Label1.TabIndex = 115
        Me.Label1.Text = "Importuj za okres:"
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DateTimePicker1.CustomFormat = "yyyy-MM-dd"
        Me.DateTimePicker1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePicker1.Location = New System.Drawing.Point(108, 429)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(87, 20)
        Me.DateTimePicker1.TabIndex = 116
        '
        'DateTimePicker2
        '
        Me.DateTimePicker2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DateTimePicker2.CustomFormat = "yyyy-MM-dd"
        Me.DateTimePicker2.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePicker2.Location = New System.Drawing.Point(236, 429)
        Me.DateTimePicker2.Name = "DateTimePicker2"
        Me.DateTimePicker2.Size = New System.Drawing.Size(87, 20)
        Me.DateTimePicker2.TabIndex = 117
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(211, 435)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(19, 13)
        Me.Label2.TabIndex = 118
        Me.Label2.Text = "do"
        '
        'DGV_Dok_NumerPelny
        '
        Me.DGV_Dok_NumerPelny.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCellsExceptHeader
        Me.DGV_Dok_NumerPelny.DataPropertyName = "invoice number"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGV_Dok_NumerPelny.DefaultCellStyle = DataGridViewCellStyle3
        Me.DGV_Dok_NumerPelny.HeaderText = "Nr.dokumentu"
        Me.DGV_Dok_NumerPelny.Name = "DGV_Dok_NumerPelny"
        Me.DGV_Dok_NumerPelny.ReadOnly = True
        Me.DGV_Dok_NumerPelny.Width = 5
        '
        'DGV_Dok_DataDok
        '
        Me.DGV_Dok_DataDok.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DGV_Dok_DataDok.DataPropertyName = "issue date"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.Format = "yyyy-MM-dd"
        DataGridViewCellStyle4.NullValue = Nothing
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGV_Dok_DataDok.DefaultCellStyle = DataGridViewCellStyle4
        Me.DGV_Dok_DataDok.HeaderText = "Data"
        Me.DGV_Dok_DataDok.Name = "DGV_Dok_DataDok"
        Me.DGV_Dok_DataDok.ReadOnly = True
        Me.DGV_Dok_DataDok.Width = 55
        '
        'DGV_Dok_NIP
        '
        Me.DGV_Dok_NIP.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DGV_Dok_NIP.DataPropertyName = "c_nip"
        Me.DGV_Dok_NIP.HeaderText = "NIP"
        Me.DGV_Dok_NIP.Name = "DGV_Dok_NIP"
        Me.DGV_Dok_NIP.Visible = False
        Me.DGV_Dok_NIP.Width = 50
        '
        'DGV_Dok_Kontrahent
        '
        Me.DGV_Dok_Kontrahent.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DGV_Dok_Kontrahent.DataPropertyName = "biz_name"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGV_Dok_Kontrahent.DefaultCellStyle = DataGridViewCellStyle5
        Me.DGV_Dok_Kontrahent.HeaderText = "Kontrahent"
        Me.DGV_Dok_Kontrahent.Name = "DGV_Dok_Kontrahent"
        Me.DGV_Dok_Kontrahent.ReadOnly = True
        Me.DGV_Dok_Kontrahent.Visible = False
        Me.DGV_Dok_Kontrahent.Width = 84
        '
        'DGV_Dok_FirstName
        '
        Me.DGV_Dok_FirstName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DGV_Dok_FirstName.DataPropertyName = "first name"
        Me.DGV_Dok_FirstName.HeaderText = "Imię"
        Me.DGV_Dok_FirstName.Name = "DGV_Dok_FirstName"
        Me.DGV_Dok_FirstName.Width = 51
        '
        'DGV_Dok_LastName
        '
        Me.DGV_Dok_LastName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DGV_Dok_LastName.DataPropertyName = "last name"
        Me.DGV_Dok_LastName.HeaderText = "Nazwisko"
        Me.DGV_Dok_LastName.Name = "DGV_Dok_LastName"
        Me.DGV_Dok_LastName.Width = 78
        '
        'DGV_Dok_Netto
        '
        Me.DGV_Dok_Netto.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DGV_Dok_Netto.DataPropertyName = "net amount"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle6.Format = "N2"
        DataGridViewCellStyle6.NullValue = "0,00"
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGV_Dok_Netto.DefaultCellStyle = DataGridViewCellStyle6
        Me.DGV_Dok_Netto.HeaderText = "Netto"
        Me.DGV_Dok_Netto.Name = "DGV_Dok_Netto"
        Me.DGV_Dok_Netto.ReadOnly = True
        Me.DGV_Dok_Netto.Width = 58
        '
        'DGV_Dok_VAT
        '
        Me.DGV_Dok_VAT.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DGV_Dok_VAT.DataPropertyName = "tax amount"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.Format = "N2"
        DataGridViewCellStyle7.NullValue = "0,00"
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGV_Dok_VAT.DefaultCellStyle = DataGridViewCellStyle7
        Me.DGV_Dok_VAT.HeaderText = "Vat"
        Me.DGV_Dok_VAT.Name = "DGV_Dok_VAT"
        Me.DGV_Dok_VAT.ReadOnly = True
        Me.DGV_Dok_VAT.Width = 48
        '
        'DGV_Dok_Brutto
        '
        Me.DGV_Dok_Brutto.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DGV_Dok_Brutto.DataPropertyName = "gross_value"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle8.Format = "N2"
        DataGridViewCellStyle8.NullValue = "0,00"
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGV_Dok_Brutto.DefaultCellStyle = DataGridViewCellStyle8
        Me.DGV_Dok_Brutto.HeaderText = "Brutto"
        Me.DGV_Dok_Brutto.Name = "DGV_Dok_Brutto"
        Me.DGV_Dok_Brutto.ReadOnly = True
        Me.DGV_Dok_Brutto.Visible = False
        Me.DGV_Dok_Brutto.Width = 60
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(930, 546)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.DateTimePicker2)
        Me.Controls.Add(Me.DateTimePicker1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button_Wczytaj)
        Me.Controls.Add(Me.Button_Zapisz)
        Me.Controls.Add(Me.GroupBox5)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(664, 573)
        Me.Name = "Form1"
        Me.Text = "JK_FreeNow2JPK_VAT"
        Me.Controls.SetChildIndex(Me.GroupBox5, 0)
        Me.Controls.SetChildIndex(Me.Button_Zapisz, 0)
        Me.Controls.SetChildIndex(Me.Button_Wczytaj, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.DateTimePicker1, 0)
        Me.Controls.SetChildIndex(Me.DateTimePicker2, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        CType(Me.DGV_Dok, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public WithEvents Button_Wczytaj As System.Windows.Forms.Button
    Friend WithEvents DGV_Dok As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Public WithEvents Button_Zapisz As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePicker2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DGV_Dok_NumerPelny As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGV_Dok_DataDok As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGV_Dok_NIP As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGV_Dok_Kontrahent As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGV_Dok_FirstName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGV_Dok_LastName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGV_Dok_Netto As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGV_Dok_VAT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGV_Dok_Brutto As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
