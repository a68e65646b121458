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
        Me.Button_Wczytaj = New System.Windows.Forms.Button()
        Me.Button_Zapisz = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBox_Bazy_Wielofirmowosc = New System.Windows.Forms.ComboBox()
        Me.ComboBox_Raport = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBox_Rejestr = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.RadioButton_Zakladaj_Brakujacych_KNT = New System.Windows.Forms.RadioButton()
        Me.RadioButton_Nieokreslony = New System.Windows.Forms.RadioButton()
        Me.CheckBox_Odszukuj_KNT_po_Nipie_dla_KP_KW = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'Form_Opcje
        '
        Me._Form_Opcje.Location = New System.Drawing.Point(176, 232)
        '
        'Button_Wczytaj
        '
        Me.Button_Wczytaj.BackgroundImage = CType(resources.GetObject("Button_Wczytaj.BackgroundImage"), System.Drawing.Image)
        Me.Button_Wczytaj.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_Wczytaj.FlatAppearance.BorderColor = System.Drawing.Color.Blue
        Me.Button_Wczytaj.Image = CType(resources.GetObject("Button_Wczytaj.Image"), System.Drawing.Image)
        Me.Button_Wczytaj.Location = New System.Drawing.Point(15, 68)
        Me.Button_Wczytaj.Name = "Button_Wczytaj"
        Me.Button_Wczytaj.Size = New System.Drawing.Size(398, 58)
        Me.Button_Wczytaj.TabIndex = 79
        Me.Button_Wczytaj.Text = "Otwórz plik EPP"
        Me.Button_Wczytaj.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button_Wczytaj.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button_Wczytaj.UseVisualStyleBackColor = True
        '
        'Button_Zapisz
        '
        Me.Button_Zapisz.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_Zapisz.BackgroundImage = CType(resources.GetObject("Button_Zapisz.BackgroundImage"), System.Drawing.Image)
        Me.Button_Zapisz.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_Zapisz.Enabled = False
        Me.Button_Zapisz.FlatAppearance.BorderColor = System.Drawing.Color.Blue
        Me.Button_Zapisz.Image = CType(resources.GetObject("Button_Zapisz.Image"), System.Drawing.Image)
        Me.Button_Zapisz.Location = New System.Drawing.Point(15, 357)
        Me.Button_Zapisz.Name = "Button_Zapisz"
        Me.Button_Zapisz.Size = New System.Drawing.Size(398, 58)
        Me.Button_Zapisz.TabIndex = 78
        Me.Button_Zapisz.Text = "Rozpocznij import"
        Me.Button_Zapisz.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button_Zapisz.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button_Zapisz.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(20, 41)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(83, 13)
        Me.Label1.TabIndex = 89
        Me.Label1.Text = "Importuj do firmy"
        '
        'ComboBox_Bazy_Wielofirmowosc
        '
        Me.ComboBox_Bazy_Wielofirmowosc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Bazy_Wielofirmowosc.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboBox_Bazy_Wielofirmowosc.FormattingEnabled = True
        Me.ComboBox_Bazy_Wielofirmowosc.Location = New System.Drawing.Point(110, 38)
        Me.ComboBox_Bazy_Wielofirmowosc.MinimumSize = New System.Drawing.Size(299, 0)
        Me.ComboBox_Bazy_Wielofirmowosc.Name = "ComboBox_Bazy_Wielofirmowosc"
        Me.ComboBox_Bazy_Wielofirmowosc.Size = New System.Drawing.Size(303, 21)
        Me.ComboBox_Bazy_Wielofirmowosc.TabIndex = 90
        '
        'ComboBox_Raport
        '
        Me.ComboBox_Raport.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Raport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboBox_Raport.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ComboBox_Raport.FormattingEnabled = True
        Me.ComboBox_Raport.Items.AddRange(New Object() {"Sprzedaż", "Zakup"})
        Me.ComboBox_Raport.Location = New System.Drawing.Point(23, 315)
        Me.ComboBox_Raport.Name = "ComboBox_Raport"
        Me.ComboBox_Raport.Size = New System.Drawing.Size(375, 24)
        Me.ComboBox_Raport.TabIndex = 97
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(24, 299)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(133, 13)
        Me.Label3.TabIndex = 96
        Me.Label3.Text = "Raport kasowo / bankowy"
        '
        'ComboBox_Rejestr
        '
        Me.ComboBox_Rejestr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Rejestr.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboBox_Rejestr.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ComboBox_Rejestr.FormattingEnabled = True
        Me.ComboBox_Rejestr.Items.AddRange(New Object() {"Sprzedaż", "Zakup"})
        Me.ComboBox_Rejestr.Location = New System.Drawing.Point(23, 265)
        Me.ComboBox_Rejestr.Name = "ComboBox_Rejestr"
        Me.ComboBox_Rejestr.Size = New System.Drawing.Size(375, 24)
        Me.ComboBox_Rejestr.TabIndex = 95
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(24, 249)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(134, 13)
        Me.Label2.TabIndex = 94
        Me.Label2.Text = "Rejestr kasowo / bankowy"
        '
        'RadioButton_Zakladaj_Brakujacych_KNT
        '
        Me.RadioButton_Zakladaj_Brakujacych_KNT.AutoSize = True
        Me.RadioButton_Zakladaj_Brakujacych_KNT.BackColor = System.Drawing.Color.Transparent
        Me.RadioButton_Zakladaj_Brakujacych_KNT.Checked = True
        Me.RadioButton_Zakladaj_Brakujacych_KNT.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton_Zakladaj_Brakujacych_KNT.Location = New System.Drawing.Point(26, 197)
        Me.RadioButton_Zakladaj_Brakujacych_KNT.Name = "RadioButton_Zakladaj_Brakujacych_KNT"
        Me.RadioButton_Zakladaj_Brakujacych_KNT.Size = New System.Drawing.Size(196, 17)
        Me.RadioButton_Zakladaj_Brakujacych_KNT.TabIndex = 86
        Me.RadioButton_Zakladaj_Brakujacych_KNT.TabStop = True
        Me.RadioButton_Zakladaj_Brakujacych_KNT.Text = "Zakładaj brakujących kontrahentów"
        Me.RadioButton_Zakladaj_Brakujacych_KNT.UseVisualStyleBackColor = False
        '
        'RadioButton_Nieokreslony
        '
        Me.RadioButton_Nieokreslony.AutoSize = True
        Me.RadioButton_Nieokreslony.BackColor = System.Drawing.Color.Transparent
        Me.RadioButton_Nieokreslony.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton_Nieokreslony.Location = New System.Drawing.Point(26, 220)
        Me.RadioButton_Nieokreslony.Name = "RadioButton_Nieokreslony"
        Me.RadioButton_Nieokreslony.Size = New System.Drawing.Size(343, 17)
        Me.RadioButton_Nieokreslony.TabIndex = 87
        Me.RadioButton_Nieokreslony.Text = "Dla brakujących kontrahentów użyj kontrahenta !NIEOKREŚLONY!"
        Me.RadioButton_Nieokreslony.UseVisualStyleBackColor = False
        '
        'CheckBox_Odszukuj_KNT_po_Nipie_dla_KP_KW
        '
        Me.CheckBox_Odszukuj_KNT_po_Nipie_dla_KP_KW.AutoSize = True
        Me.CheckBox_Odszukuj_KNT_po_Nipie_dla_KP_KW.BackColor = System.Drawing.Color.Transparent
        Me.CheckBox_Odszukuj_KNT_po_Nipie_dla_KP_KW.Checked = True
        Me.CheckBox_Odszukuj_KNT_po_Nipie_dla_KP_KW.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Odszukuj_KNT_po_Nipie_dla_KP_KW.Enabled = False
        Me.CheckBox_Odszukuj_KNT_po_Nipie_dla_KP_KW.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CheckBox_Odszukuj_KNT_po_Nipie_dla_KP_KW.Location = New System.Drawing.Point(27, 142)
        Me.CheckBox_Odszukuj_KNT_po_Nipie_dla_KP_KW.Name = "CheckBox_Odszukuj_KNT_po_Nipie_dla_KP_KW"
        Me.CheckBox_Odszukuj_KNT_po_Nipie_dla_KP_KW.Size = New System.Drawing.Size(226, 17)
        Me.CheckBox_Odszukuj_KNT_po_Nipie_dla_KP_KW.TabIndex = 88
        Me.CheckBox_Odszukuj_KNT_po_Nipie_dla_KP_KW.Text = "KP/KW - odszukuj kontrahentów po NIP-ie"
        Me.CheckBox_Odszukuj_KNT_po_Nipie_dla_KP_KW.UseVisualStyleBackColor = False
        Me.CheckBox_Odszukuj_KNT_po_Nipie_dla_KP_KW.Visible = False
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.BackColor = System.Drawing.Color.Transparent
        Me.CheckBox2.Checked = True
        Me.CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox2.Enabled = False
        Me.CheckBox2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CheckBox2.Location = New System.Drawing.Point(27, 165)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(320, 17)
        Me.CheckBox2.TabIndex = 89
        Me.CheckBox2.Text = "BP/BW - odszukuj kontrahentów po Nr Rachunku bankowego"
        Me.CheckBox2.UseVisualStyleBackColor = False
        Me.CheckBox2.Visible = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(424, 453)
        Me.Controls.Add(Me.CheckBox2)
        Me.Controls.Add(Me.CheckBox_Odszukuj_KNT_po_Nipie_dla_KP_KW)
        Me.Controls.Add(Me.RadioButton_Nieokreslony)
        Me.Controls.Add(Me.RadioButton_Zakladaj_Brakujacych_KNT)
        Me.Controls.Add(Me.ComboBox_Raport)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ComboBox_Rejestr)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ComboBox_Bazy_Wielofirmowosc)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button_Wczytaj)
        Me.Controls.Add(Me.Button_Zapisz)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(430, 338)
        Me.Name = "Form1"
        Me.Text = "Import KB z EPP"
        Me.Controls.SetChildIndex(Me.Button_Zapisz, 0)
        Me.Controls.SetChildIndex(Me.Button_Wczytaj, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.ComboBox_Bazy_Wielofirmowosc, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.ComboBox_Rejestr, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.ComboBox_Raport, 0)
        Me.Controls.SetChildIndex(Me.RadioButton_Zakladaj_Brakujacych_KNT, 0)
        Me.Controls.SetChildIndex(Me.RadioButton_Nieokreslony, 0)
        Me.Controls.SetChildIndex(Me.CheckBox_Odszukuj_KNT_po_Nipie_dla_KP_KW, 0)
        Me.Controls.SetChildIndex(Me.CheckBox2, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public WithEvents Button_Wczytaj As Button
    Public WithEvents Button_Zapisz As Button
    Friend WithEvents Label1 As Label
    Public WithEvents ComboBox_Bazy_Wielofirmowosc As ComboBox
    Public WithEvents ComboBox_Raport As ComboBox
    Friend WithEvents Label3 As Label
    Public WithEvents ComboBox_Rejestr As ComboBox
    Friend WithEvents Label2 As Label
    Public WithEvents RadioButton_Zakladaj_Brakujacych_KNT As RadioButton
    Public WithEvents RadioButton_Nieokreslony As RadioButton
    Public WithEvents CheckBox_Odszukuj_KNT_po_Nipie_dla_KP_KW As CheckBox
    Public WithEvents CheckBox2 As CheckBox
End Class
