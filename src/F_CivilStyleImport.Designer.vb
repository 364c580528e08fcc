<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F_CivilStyleImport
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(F_CivilStyleImport))
        Me.TXT_DwgName = New System.Windows.Forms.TextBox()
        Me.CMD_DwgNameSelect = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.CMD_DwgOpen = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RAD_ImportUsage03 = New System.Windows.Forms.RadioButton()
        Me.RAD_ImportUsage02 = New System.Windows.Forms.RadioButton()
        Me.RAD_ImportUsage01 = New System.Windows.Forms.RadioButton()
        Me.CMD_Import = New System.Windows.Forms.Button()
        Me.L_LabelStyle = New System.Windows.Forms.Label()
        Me.Labelxx = New System.Windows.Forms.Label()
        Me.CHKLST_Styles = New System.Windows.Forms.CheckedListBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.PAN_YesNoHelp = New System.Windows.Forms.Panel()
        Me.CMD_Help = New System.Windows.Forms.Button()
        Me.CMD_Cancel = New System.Windows.Forms.Button()
        Me.CMD_OK = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.FDLG_TemplateSelect = New System.Windows.Forms.OpenFileDialog()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.PAN_YesNoHelp.SuspendLayout()
        Me.SuspendLayout()
        '
        'TXT_DwgName
        '
        Me.TXT_DwgName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_DwgName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_DwgName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TXT_DwgName.Location = New System.Drawing.Point(107, 2)
        Me.TXT_DwgName.Name = "TXT_DwgName"
        Me.TXT_DwgName.Size = New System.Drawing.Size(412, 21)
        Me.TXT_DwgName.TabIndex = 18
        Me.ToolTip1.SetToolTip(Me.TXT_DwgName, "Zeichnungsname der Vorlage, aus der Stildefinitionen zu holen sind")
        '
        'CMD_DwgNameSelect
        '
        Me.CMD_DwgNameSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_DwgNameSelect.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CMD_DwgNameSelect.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_DwgNameSelect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_DwgNameSelect.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CMD_DwgNameSelect.Image = CType(resources.GetObject("CMD_DwgNameSelect.Image"), System.Drawing.Image)
        Me.CMD_DwgNameSelect.Location = New System.Drawing.Point(521, 2)
        Me.CMD_DwgNameSelect.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_DwgNameSelect.Name = "CMD_DwgNameSelect"
        Me.CMD_DwgNameSelect.Size = New System.Drawing.Size(24, 20)
        Me.CMD_DwgNameSelect.TabIndex = 25
        Me.ToolTip1.SetToolTip(Me.CMD_DwgNameSelect, "Auswählen der Vorlagedatei")
        Me.CMD_DwgNameSelect.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(-1, 6)
        Me.Label13.Margin = New System.Windows.Forms.Padding(6, 6, 3, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(110, 13)
        Me.Label13.TabIndex = 26
        Me.Label13.Text = "Zeichnung für Import:"
        '
        'CMD_DwgOpen
        '
        Me.CMD_DwgOpen.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_DwgOpen.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CMD_DwgOpen.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_DwgOpen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_DwgOpen.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CMD_DwgOpen.Location = New System.Drawing.Point(2, 23)
        Me.CMD_DwgOpen.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_DwgOpen.Name = "CMD_DwgOpen"
        Me.CMD_DwgOpen.Size = New System.Drawing.Size(543, 22)
        Me.CMD_DwgOpen.TabIndex = 27
        Me.CMD_DwgOpen.Text = "Öffnen / Einlesen"
        Me.ToolTip1.SetToolTip(Me.CMD_DwgOpen, "Einlesen der Stildefinitionen aus Vorlage")
        Me.CMD_DwgOpen.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.L_LabelStyle)
        Me.Panel1.Controls.Add(Me.Labelxx)
        Me.Panel1.Controls.Add(Me.CHKLST_Styles)
        Me.Panel1.Location = New System.Drawing.Point(1, 51)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(549, 226)
        Me.Panel1.TabIndex = 28
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Controls.Add(Me.RAD_ImportUsage03)
        Me.Panel3.Controls.Add(Me.RAD_ImportUsage02)
        Me.Panel3.Controls.Add(Me.RAD_ImportUsage01)
        Me.Panel3.Controls.Add(Me.CMD_Import)
        Me.Panel3.Location = New System.Drawing.Point(435, 18)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(110, 204)
        Me.Panel3.TabIndex = 29
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(108, 42)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Verhalten, wenn Stil in aktueller Zeichnung existiert:"
        '
        'RAD_ImportUsage03
        '
        Me.RAD_ImportUsage03.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RAD_ImportUsage03.Checked = True
        Me.RAD_ImportUsage03.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RAD_ImportUsage03.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RAD_ImportUsage03.Location = New System.Drawing.Point(3, 81)
        Me.RAD_ImportUsage03.Name = "RAD_ImportUsage03"
        Me.RAD_ImportUsage03.Size = New System.Drawing.Size(102, 19)
        Me.RAD_ImportUsage03.TabIndex = 5
        Me.RAD_ImportUsage03.TabStop = True
        Me.RAD_ImportUsage03.Text = "belassen"
        Me.ToolTip1.SetToolTip(Me.RAD_ImportUsage03, "existieren Stildefinitionen mit gleichem Namen, werden" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "diese nicht erneut importiert.")
        Me.RAD_ImportUsage03.UseVisualStyleBackColor = True
        '
        'RAD_ImportUsage02
        '
        Me.RAD_ImportUsage02.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RAD_ImportUsage02.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RAD_ImportUsage02.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RAD_ImportUsage02.Location = New System.Drawing.Point(3, 63)
        Me.RAD_ImportUsage02.Name = "RAD_ImportUsage02"
        Me.RAD_ImportUsage02.Size = New System.Drawing.Size(102, 19)
        Me.RAD_ImportUsage02.TabIndex = 4
        Me.RAD_ImportUsage02.Text = "umbennenen"
        Me.ToolTip1.SetToolTip(Me.RAD_ImportUsage02, "existieren Stildefinitionen mit gleichem Namen, werden" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "die importierten Stile umbenannt.")
        Me.RAD_ImportUsage02.UseVisualStyleBackColor = True
        '
        'RAD_ImportUsage01
        '
        Me.RAD_ImportUsage01.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RAD_ImportUsage01.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RAD_ImportUsage01.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RAD_ImportUsage01.Location = New System.Drawing.Point(3, 45)
        Me.RAD_ImportUsage01.Name = "RAD_ImportUsage01"
        Me.RAD_ImportUsage01.Size = New System.Drawing.Size(102, 19)
        Me.RAD_ImportUsage01.TabIndex = 3
        Me.RAD_ImportUsage01.Text = "überschreiben"
        Me.ToolTip1.SetToolTip(Me.RAD_ImportUsage01, "bestehende Stildefinitionen mit gleichem Namen werden überschrieben")
        Me.RAD_ImportUsage01.UseVisualStyleBackColor = True
        '
        'CMD_Import
        '
        Me.CMD_Import.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_Import.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CMD_Import.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_Import.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_Import.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CMD_Import.Location = New System.Drawing.Point(1, 179)
        Me.CMD_Import.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_Import.Name = "CMD_Import"
        Me.CMD_Import.Size = New System.Drawing.Size(106, 22)
        Me.CMD_Import.TabIndex = 2
        Me.CMD_Import.Text = "IMPORT"
        Me.ToolTip1.SetToolTip(Me.CMD_Import, "Markierte (angehakte) Stildefinitionen werden von der Vorlage" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "in die aktuelle Zeichnung eingefügt.")
        Me.CMD_Import.UseVisualStyleBackColor = True
        '
        'L_LabelStyle
        '
        Me.L_LabelStyle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.L_LabelStyle.Location = New System.Drawing.Point(50, 2)
        Me.L_LabelStyle.Margin = New System.Windows.Forms.Padding(6, 6, 3, 0)
        Me.L_LabelStyle.Name = "L_LabelStyle"
        Me.L_LabelStyle.Size = New System.Drawing.Size(495, 13)
        Me.L_LabelStyle.TabIndex = 28
        '
        'Labelxx
        '
        Me.Labelxx.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Labelxx.Location = New System.Drawing.Point(-1, 2)
        Me.Labelxx.Margin = New System.Windows.Forms.Padding(6, 6, 3, 0)
        Me.Labelxx.Name = "Labelxx"
        Me.Labelxx.Size = New System.Drawing.Size(42, 13)
        Me.Labelxx.TabIndex = 27
        Me.Labelxx.Text = "Stiltyp:"
        '
        'CHKLST_Styles
        '
        Me.CHKLST_Styles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CHKLST_Styles.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CHKLST_Styles.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CHKLST_Styles.FormattingEnabled = True
        Me.CHKLST_Styles.IntegralHeight = False
        Me.CHKLST_Styles.Location = New System.Drawing.Point(2, 18)
        Me.CHKLST_Styles.Name = "CHKLST_Styles"
        Me.CHKLST_Styles.Size = New System.Drawing.Size(431, 204)
        Me.CHKLST_Styles.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.CHKLST_Styles, "Liste der Stildefinitionen in der Vorlage, die zu importierenden" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "sind anzuhaken, dann auf 'IMPORT' klicken.")
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.TXT_DwgName)
        Me.Panel2.Controls.Add(Me.Label13)
        Me.Panel2.Controls.Add(Me.CMD_DwgOpen)
        Me.Panel2.Controls.Add(Me.CMD_DwgNameSelect)
        Me.Panel2.Location = New System.Drawing.Point(1, 1)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(549, 48)
        Me.Panel2.TabIndex = 29
        '
        'PAN_YesNoHelp
        '
        Me.PAN_YesNoHelp.Controls.Add(Me.CMD_Help)
        Me.PAN_YesNoHelp.Controls.Add(Me.CMD_Cancel)
        Me.PAN_YesNoHelp.Controls.Add(Me.CMD_OK)
        Me.PAN_YesNoHelp.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PAN_YesNoHelp.Location = New System.Drawing.Point(0, 277)
        Me.PAN_YesNoHelp.Margin = New System.Windows.Forms.Padding(0)
        Me.PAN_YesNoHelp.Name = "PAN_YesNoHelp"
        Me.PAN_YesNoHelp.Size = New System.Drawing.Size(550, 24)
        Me.PAN_YesNoHelp.TabIndex = 30
        '
        'CMD_Help
        '
        Me.CMD_Help.Enabled = False
        Me.CMD_Help.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CMD_Help.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_Help.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_Help.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CMD_Help.Location = New System.Drawing.Point(1, 2)
        Me.CMD_Help.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_Help.Name = "CMD_Help"
        Me.CMD_Help.Size = New System.Drawing.Size(60, 22)
        Me.CMD_Help.TabIndex = 2
        Me.CMD_Help.Text = "Hilfe"
        Me.CMD_Help.UseVisualStyleBackColor = True
        '
        'CMD_Cancel
        '
        Me.CMD_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CMD_Cancel.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CMD_Cancel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_Cancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_Cancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CMD_Cancel.Location = New System.Drawing.Point(63, 2)
        Me.CMD_Cancel.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_Cancel.Name = "CMD_Cancel"
        Me.CMD_Cancel.Size = New System.Drawing.Size(60, 22)
        Me.CMD_Cancel.TabIndex = 1
        Me.CMD_Cancel.Text = "Abbruch"
        Me.ToolTip1.SetToolTip(Me.CMD_Cancel, "Abbrechen")
        Me.CMD_Cancel.UseVisualStyleBackColor = True
        '
        'CMD_OK
        '
        Me.CMD_OK.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CMD_OK.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CMD_OK.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_OK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_OK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CMD_OK.Location = New System.Drawing.Point(125, 2)
        Me.CMD_OK.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_OK.Name = "CMD_OK"
        Me.CMD_OK.Size = New System.Drawing.Size(424, 22)
        Me.CMD_OK.TabIndex = 0
        Me.CMD_OK.Text = "SCHLIESSEN"
        Me.ToolTip1.SetToolTip(Me.CMD_OK, "Schliessen des Dialogs")
        Me.CMD_OK.UseVisualStyleBackColor = True
        '
        'FDLG_TemplateSelect
        '
        Me.FDLG_TemplateSelect.DefaultExt = "dwg"
        Me.FDLG_TemplateSelect.RestoreDirectory = True
        '
        'F_CivilStyleImport
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(550, 301)
        Me.Controls.Add(Me.PAN_YesNoHelp)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "F_CivilStyleImport"
        Me.ShowInTaskbar = False
        Me.Text = "Zeichnungs-/Stilauswahl"
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.PAN_YesNoHelp.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TXT_DwgName As System.Windows.Forms.TextBox
    Friend WithEvents CMD_DwgNameSelect As System.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents CMD_DwgOpen As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents PAN_YesNoHelp As System.Windows.Forms.Panel
    Friend WithEvents CMD_Help As System.Windows.Forms.Button
    Friend WithEvents CMD_Cancel As System.Windows.Forms.Button
    Friend WithEvents CMD_OK As System.Windows.Forms.Button
    Friend WithEvents CHKLST_Styles As System.Windows.Forms.CheckedListBox
    Friend WithEvents Labelxx As System.Windows.Forms.Label
    Friend WithEvents L_LabelStyle As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents CMD_Import As System.Windows.Forms.Button
    Friend WithEvents RAD_ImportUsage02 As System.Windows.Forms.RadioButton
    Friend WithEvents RAD_ImportUsage01 As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RAD_ImportUsage03 As System.Windows.Forms.RadioButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents FDLG_TemplateSelect As System.Windows.Forms.OpenFileDialog
End Class
