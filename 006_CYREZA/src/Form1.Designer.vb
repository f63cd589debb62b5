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
    Friend WithEvents Timer_Wykonaj As Timer
    Friend WithEvents NumericUpDown1 As NumericUpDown
    Friend WithEvents Label_kolejne As Label
    Friend WithEvents Timer_Czas_Do As Timer
    Friend WithEvents TSP1 As ToolStripProgressBar
    Friend WithEvents Panel3 As Panel
    Friend WithEvents CheckBox_SprawdzajAutomatycznie As CheckBox
    Friend WithEvents Button_Generuj_Teraz As Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Button_Generuj_Teraz = New System.Windows.Forms.Button()
        Me.CheckBox_SprawdzajAutomatycznie = New System.Windows.Forms.CheckBox()
        Me.Label_kolejne = New System.Windows.Forms.Label()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.TSP1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.Timer_Wykonaj = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_Czas_Do = New System.Windows.Forms.Timer(Me.components)
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.Panel3.SuspendLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_Form_Opcje
        '
        Me._Form_Opcje.ClientSize = New System.Drawing.Size(0, 0)
        Me._Form_Opcje.Location = New System.Drawing.Point(-32000, -32000)
        Me._Form_Opcje.WindowState = System.Windows.Forms.FormWindowState.Minimized
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Transparent
        Me.Panel3.Controls.Add(Me.Button_Generuj_Teraz)
        Me.Panel3.Controls.Add(Me.CheckBox_SprawdzajAutomatycznie)
        Me.Panel3.Controls.Add(Me.Label_kolejne)
        Me.Panel3.Controls.Add(Me.NumericUpDown1)
        Me.Panel3.Location = New System.Drawing.Point(9, 9)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(527, 70)
        Me.Panel3.TabIndex = 12
        '
        'Button_Generuj_Teraz
        '
        Me.Button_Generuj_Teraz.BackgroundImage = CType(resources.GetObject("Button_Generuj_Teraz.BackgroundImage"), System.Drawing.Image)
        Me.Button_Generuj_Teraz.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_Generuj_Teraz.Image = CType(resources.GetObject("Button_Generuj_Teraz.Image"), System.Drawing.Image)
        Me.Button_Generuj_Teraz.Location = New System.Drawing.Point(411, 10)
        Me.Button_Generuj_Teraz.Name = "Button_Generuj_Teraz"
        Me.Button_Generuj_Teraz.Size = New System.Drawing.Size(110, 51)
        Me.Button_Generuj_Teraz.TabIndex = 29
        Me.Button_Generuj_Teraz.Text = "Generuj teraz"
        Me.Button_Generuj_Teraz.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button_Generuj_Teraz.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button_Generuj_Teraz.UseVisualStyleBackColor = True
        '
        'CheckBox_SprawdzajAutomatycznie
        '
        Me.CheckBox_SprawdzajAutomatycznie.AutoSize = True
        Me.CheckBox_SprawdzajAutomatycznie.Location = New System.Drawing.Point(7, 13)
        Me.CheckBox_SprawdzajAutomatycznie.Name = "CheckBox_SprawdzajAutomatycznie"
        Me.CheckBox_SprawdzajAutomatycznie.Size = New System.Drawing.Size(175, 17)
        Me.CheckBox_SprawdzajAutomatycznie.TabIndex = 28
        Me.CheckBox_SprawdzajAutomatycznie.Text = "Sprawdzaj automatycznie co [s]"
        Me.CheckBox_SprawdzajAutomatycznie.UseVisualStyleBackColor = True
        '
        'Label_kolejne
        '
        Me.Label_kolejne.AutoSize = True
        Me.Label_kolejne.Location = New System.Drawing.Point(40, 43)
        Me.Label_kolejne.Name = "Label_kolejne"
        Me.Label_kolejne.Size = New System.Drawing.Size(120, 13)
        Me.Label_kolejne.TabIndex = 27
        Me.Label_kolejne.Text = "Kojejne generowanie za"
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(188, 12)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.NumericUpDown1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(68, 20)
        Me.NumericUpDown1.TabIndex = 25
        Me.NumericUpDown1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDown1.Value = New Decimal(New Integer() {60, 0, 0, 0})
        '
        'TSP1
        '
        Me.TSP1.Name = "TSP1"
        Me.TSP1.Size = New System.Drawing.Size(100, 23)
        Me.TSP1.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.TSP1.Visible = False
        '
        'Timer_Czas_Do
        '
        Me.Timer_Czas_Do.Enabled = True
        Me.Timer_Czas_Do.Interval = 1000
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "CYREZA"
        Me.NotifyIcon1.Visible = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(546, 136)
        Me.Controls.Add(Me.Panel3)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Generuj RO do WZ"
        Me.Controls.SetChildIndex(Me.Panel3, 0)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NotifyIcon1 As NotifyIcon
End Class
