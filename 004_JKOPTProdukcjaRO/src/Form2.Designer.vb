<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form2
    Inherits System.Windows.Forms.Form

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
    Friend WithEvents TextBox_Filtr As TextBox
    Friend WithEvents DGV_Towary As DataGridView
    Friend WithEvents ComboBox_JM As ComboBox
    Friend WithEvents ComboBox_Magazyn As ComboBox
    Friend WithEvents NumericUpDown_Ilosc As NumericUpDown
    Friend WithEvents Button_OK As Button
    Friend WithEvents Button_Anuluj As Button
    Friend WithEvents Panel_Dol As FlowLayoutPanel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TextBox_Filtr = New System.Windows.Forms.TextBox()
        Me.DGV_Towary = New System.Windows.Forms.DataGridView()
        Me.Panel_Dol = New System.Windows.Forms.FlowLayoutPanel()
        Me.ComboBox_JM = New System.Windows.Forms.ComboBox()
        Me.ComboBox_Magazyn = New System.Windows.Forms.ComboBox()
        Me.NumericUpDown_Ilosc = New System.Windows.Forms.NumericUpDown()
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.Button_Anuluj = New System.Windows.Forms.Button()
        CType(Me.DGV_Towary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_Ilosc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TextBox_Filtr
        '
        Me.TextBox_Filtr.Dock = System.Windows.Forms.DockStyle.Top
        Me.TextBox_Filtr.Name = "TextBox_Filtr"
        '
        'DGV_Towary
        '
        Me.DGV_Towary.AllowUserToAddRows = False
        Me.DGV_Towary.AllowUserToDeleteRows = False
        Me.DGV_Towary.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DGV_Towary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV_Towary.MultiSelect = False
        Me.DGV_Towary.Name = "DGV_Towary"
        Me.DGV_Towary.ReadOnly = True
        Me.DGV_Towary.RowHeadersVisible = False
        Me.DGV_Towary.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'Panel_Dol
        '
        Me.Panel_Dol.Controls.AddRange(New System.Windows.Forms.Control() {Me.ComboBox_JM, Me.ComboBox_Magazyn, Me.NumericUpDown_Ilosc, Me.Button_OK, Me.Button_Anuluj})
        Me.Panel_Dol.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_Dol.Height = 34
        Me.Panel_Dol.Name = "Panel_Dol"
        '
        'ComboBox_JM
        '
        Me.ComboBox_JM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_JM.Name = "ComboBox_JM"
        Me.ComboBox_JM.Width = 80
        '
        'ComboBox_Magazyn
        '
        Me.ComboBox_Magazyn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Magazyn.Name = "ComboBox_Magazyn"
        Me.ComboBox_Magazyn.Width = 120
        '
        'NumericUpDown_Ilosc
        '
        Me.NumericUpDown_Ilosc.DecimalPlaces = 4
        Me.NumericUpDown_Ilosc.Maximum = New Decimal(New Integer() {999999, 0, 0, 0})
        Me.NumericUpDown_Ilosc.Name = "NumericUpDown_Ilosc"
        Me.NumericUpDown_Ilosc.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Button_OK
        '
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Text = "Dodaj"
        '
        'Button_Anuluj
        '
        Me.Button_Anuluj.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_Anuluj.Name = "Button_Anuluj"
        Me.Button_Anuluj.Text = "Anuluj"
        '
        'Form2
        '
        Me.AcceptButton = Me.Button_OK
        Me.CancelButton = Me.Button_Anuluj
        Me.ClientSize = New System.Drawing.Size(640, 400)
        Me.Controls.Add(Me.DGV_Towary)
        Me.Controls.Add(Me.Panel_Dol)
        Me.Controls.Add(Me.TextBox_Filtr)
        Me.Name = "Form2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Dodaj surowiec"
        CType(Me.DGV_Towary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_Ilosc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
