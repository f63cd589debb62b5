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
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents TSB_Odczytaj As ToolStripButton
    Friend WithEvents TSB_Status As ToolStripButton
    Friend WithEvents DGV_Komunikaty As DataGridView

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.TSB_Odczytaj = New System.Windows.Forms.ToolStripButton()
        Me.TSB_Status = New System.Windows.Forms.ToolStripButton()
        Me.DGV_Komunikaty = New System.Windows.Forms.DataGridView()
        CType(Me.DGV_Komunikaty, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSB_Odczytaj, Me.TSB_Status})
        Me.ToolStrip1.Name = "ToolStrip1"
        '
        'TSB_Odczytaj
        '
        Me.TSB_Odczytaj.Image = Global.JK_ZSMOPL.My.Resources.Resources.BAZA_ODCZYTAJ_32x32
        Me.TSB_Odczytaj.Name = "TSB_Odczytaj"
        Me.TSB_Odczytaj.Text = "Odczytaj"
        Me.TSB_Odczytaj.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TSB_Status
        '
        Me.TSB_Status.Name = "TSB_Status"
        Me.TSB_Status.Text = "Sprawdź status komunikatu"
        '
        'DGV_Komunikaty
        '
        Me.DGV_Komunikaty.AllowUserToAddRows = False
        Me.DGV_Komunikaty.AllowUserToDeleteRows = False
        Me.DGV_Komunikaty.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells
        Me.DGV_Komunikaty.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV_Komunikaty.MultiSelect = False
        Me.DGV_Komunikaty.Name = "DGV_Komunikaty"
        Me.DGV_Komunikaty.ReadOnly = True
        Me.DGV_Komunikaty.RowHeadersVisible = False
        Me.DGV_Komunikaty.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'Form1
        '
        Me.ClientSize = New System.Drawing.Size(900, 500)
        Me.Controls.Add(Me.DGV_Komunikaty)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "Form1"
        Me.Text = "ZSMOPL"
        Me.Controls.SetChildIndex(Me.ToolStrip1, 0)
        Me.Controls.SetChildIndex(Me.DGV_Komunikaty, 0)
        CType(Me.DGV_Komunikaty, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
