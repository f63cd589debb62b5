' Designer-side half of a partial form class built on a library base form: it declares the form's
' grid columns, option buttons, recipe picker and numeric field as event-aware fields, releases
' designer components on disposal, and exposes a public parameter string.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits JK_Bibliotekax_4.Form_Pusta

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Managed components are released only on an explicit dispose; components stays
            ' Nothing when the designer added none.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Sits in Finally so the base form is disposed even if releasing components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses elsewhere in the class wire to these controls.
    ''' </summary>
    Friend WithEvents DGV_Surowce_MagazynID As DataGridViewTextBoxColumn
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents RadioButton_stare As RadioButton
    Friend WithEvents RadioButton_normalne As RadioButton
    Friend WithEvents ComboBox_Receptura As ComboBox
    Friend WithEvents Label6 As Label
    Friend WithEvents NumericUpDown_Wielokrotnosc_DOD As NumericUpDown
    Friend WithEvents DGV_UZ_TwrID As DataGridViewTextBoxColumn
    Friend WithEvents DGV_UZ_TrnID As DataGridViewTextBoxColumn
    Friend WithEvents DGV_UZ_TreID As DataGridViewTextBoxColumn
    Friend WithEvents DGV_UZ_NumerPelny As DataGridViewTextBoxColumn
    Friend WithEvents DGV_UZ_Nazwa As DataGridViewTextBoxColumn
    Friend WithEvents DGV_UZ_Generuj As DataGridViewCheckBoxColumn
    Friend WithEvents DGV_Cechy_ID As DataGridViewTextBoxColumn
    Friend WithEvents DGV_Cechy_IloscDoPobrania As DataGridViewTextBoxColumn

    ''' <summary>
    ''' A public field that starts as Nothing until some caller assigns it.
    ''' </summary>
    Public Parameters As String
End Class
