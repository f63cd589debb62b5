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
    Friend WithEvents ToolStrip2 As ToolStrip
    Friend WithEvents TSB_C As ToolStripButton
    Friend WithEvents TSB_I_KPA As ToolStripButton
    Friend WithEvents TSB_Generuj As ToolStripButton
    Friend WithEvents TSL_Dzien As ToolStripLabel
    Friend WithEvents DTP_Dzien As DateTimePicker
    Friend WithEvents TSCH_Dzien As ToolStripControlHost
    Friend WithEvents Timer_Czuwanie As Timer

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.TSB_C = New System.Windows.Forms.ToolStripButton()
        Me.TSB_I_KPA = New System.Windows.Forms.ToolStripButton()
        Me.TSB_Generuj = New System.Windows.Forms.ToolStripButton()
        Me.TSL_Dzien = New System.Windows.Forms.ToolStripLabel()
        Me.DTP_Dzien = New System.Windows.Forms.DateTimePicker()
        Me.TSCH_Dzien = New System.Windows.Forms.ToolStripControlHost(Me.DTP_Dzien)
        Me.Timer_Czuwanie = New System.Windows.Forms.Timer(Me.components)
        Me.ToolStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSB_C, Me.TSB_I_KPA, Me.TSB_Generuj, Me.TSL_Dzien, Me.TSCH_Dzien})
        Me.ToolStrip2.Name = "ToolStrip2"
        '
        'TSB_C
        '
        Me.TSB_C.CheckOnClick = True
        Me.TSB_C.Name = "TSB_C"
        Me.TSB_C.Text = "Czuwanie"
        '
        'TSB_I_KPA
        '
        Me.TSB_I_KPA.Checked = True
        Me.TSB_I_KPA.CheckOnClick = True
        Me.TSB_I_KPA.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TSB_I_KPA.Name = "TSB_I_KPA"
        Me.TSB_I_KPA.Text = "Importuj korekty PA"
        '
        'TSB_Generuj
        '
        Me.TSB_Generuj.Name = "TSB_Generuj"
        Me.TSB_Generuj.Text = "Generuj teraz"
        '
        'TSL_Dzien
        '
        Me.TSL_Dzien.Name = "TSL_Dzien"
        Me.TSL_Dzien.Text = "Zwroty z dnia:"
        '
        'DTP_Dzien
        '
        Me.DTP_Dzien.Checked = False
        Me.DTP_Dzien.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.DTP_Dzien.ShowCheckBox = True
        Me.DTP_Dzien.Size = New System.Drawing.Size(130, 20)
        '
        'Timer_Czuwanie
        '
        Me.Timer_Czuwanie.Interval = 60000
        '
        'Form1
        '
        Me.ClientSize = New System.Drawing.Size(640, 120)
        Me.Controls.Add(Me.ToolStrip2)
        Me.Name = "Form1"
        Me.Text = "Presta2OPT Zwroty"
        Me.Controls.SetChildIndex(Me.ToolStrip2, 0)
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
