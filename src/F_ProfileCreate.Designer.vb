<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F_ProfileCreate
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(F_ProfileCreate))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel15 = New System.Windows.Forms.Panel
        Me.COMB_AlignmentSelect = New System.Windows.Forms.ComboBox
        Me.CMD_AlignmentSelect = New System.Windows.Forms.Button
        Me.PAN_YesNoHelp = New System.Windows.Forms.Panel
        Me.CMD_Help = New System.Windows.Forms.Button
        Me.CMD_Cancel = New System.Windows.Forms.Button
        Me.CMD_OK = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.CMD_CreateProfileFromPolyline = New System.Windows.Forms.Button
        Me.CMD_AlignmentsParallelSelect = New System.Windows.Forms.Button
        Me.CMD_PointsSelect = New System.Windows.Forms.Button
        Me.CMD_SurfaceAdd = New System.Windows.Forms.Button
        Me.LST_Surfaces = New System.Windows.Forms.ListBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.DGV_Profiles = New System.Windows.Forms.DataGridView
        Me.ProfileName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ProfileSurfaceName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ProfilePoints = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CMD_ProfileErase = New System.Windows.Forms.Button
        Me.CMD_ProfileSortDown = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.CMD_ProfileSortUp = New System.Windows.Forms.Button
        Me.TTMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel15.SuspendLayout()
        Me.PAN_YesNoHelp.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        CType(Me.DGV_Profiles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Achse:"
        '
        'Panel15
        '
        Me.Panel15.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel15.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel15.Controls.Add(Me.COMB_AlignmentSelect)
        Me.Panel15.Location = New System.Drawing.Point(54, 1)
        Me.Panel15.Margin = New System.Windows.Forms.Padding(1, 3, 3, 3)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Size = New System.Drawing.Size(487, 19)
        Me.Panel15.TabIndex = 18
        '
        'COMB_AlignmentSelect
        '
        Me.COMB_AlignmentSelect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.COMB_AlignmentSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.COMB_AlignmentSelect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.COMB_AlignmentSelect.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.COMB_AlignmentSelect.FormattingEnabled = True
        Me.COMB_AlignmentSelect.IntegralHeight = False
        Me.COMB_AlignmentSelect.ItemHeight = 13
        Me.COMB_AlignmentSelect.Location = New System.Drawing.Point(0, 0)
        Me.COMB_AlignmentSelect.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.COMB_AlignmentSelect.Name = "COMB_AlignmentSelect"
        Me.COMB_AlignmentSelect.Size = New System.Drawing.Size(485, 21)
        Me.COMB_AlignmentSelect.TabIndex = 0
        '
        'CMD_AlignmentSelect
        '
        Me.CMD_AlignmentSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_AlignmentSelect.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CMD_AlignmentSelect.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_AlignmentSelect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_AlignmentSelect.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CMD_AlignmentSelect.Image = CType(resources.GetObject("CMD_AlignmentSelect.Image"), System.Drawing.Image)
        Me.CMD_AlignmentSelect.Location = New System.Drawing.Point(542, 1)
        Me.CMD_AlignmentSelect.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_AlignmentSelect.Name = "CMD_AlignmentSelect"
        Me.CMD_AlignmentSelect.Size = New System.Drawing.Size(24, 19)
        Me.CMD_AlignmentSelect.TabIndex = 25
        Me.CMD_AlignmentSelect.UseVisualStyleBackColor = True
        '
        'PAN_YesNoHelp
        '
        Me.PAN_YesNoHelp.Controls.Add(Me.CMD_Help)
        Me.PAN_YesNoHelp.Controls.Add(Me.CMD_Cancel)
        Me.PAN_YesNoHelp.Controls.Add(Me.CMD_OK)
        Me.PAN_YesNoHelp.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PAN_YesNoHelp.Location = New System.Drawing.Point(0, 332)
        Me.PAN_YesNoHelp.Margin = New System.Windows.Forms.Padding(0)
        Me.PAN_YesNoHelp.Name = "PAN_YesNoHelp"
        Me.PAN_YesNoHelp.Size = New System.Drawing.Size(570, 24)
        Me.PAN_YesNoHelp.TabIndex = 31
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
        Me.CMD_OK.Size = New System.Drawing.Size(444, 22)
        Me.CMD_OK.TabIndex = 0
        Me.CMD_OK.Text = "SCHLIESSEN"
        Me.CMD_OK.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.CMD_AlignmentSelect)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Panel15)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(570, 23)
        Me.Panel1.TabIndex = 32
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 23)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(570, 3)
        Me.Panel2.TabIndex = 33
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.CMD_CreateProfileFromPolyline)
        Me.Panel3.Controls.Add(Me.CMD_AlignmentsParallelSelect)
        Me.Panel3.Controls.Add(Me.CMD_PointsSelect)
        Me.Panel3.Controls.Add(Me.CMD_SurfaceAdd)
        Me.Panel3.Controls.Add(Me.LST_Surfaces)
        Me.Panel3.Controls.Add(Me.Label2)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel3.Location = New System.Drawing.Point(0, 26)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(264, 306)
        Me.Panel3.TabIndex = 34
        '
        'CMD_CreateProfileFromPolyline
        '
        Me.CMD_CreateProfileFromPolyline.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_CreateProfileFromPolyline.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CMD_CreateProfileFromPolyline.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_CreateProfileFromPolyline.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_CreateProfileFromPolyline.Image = CType(resources.GetObject("CMD_CreateProfileFromPolyline.Image"), System.Drawing.Image)
        Me.CMD_CreateProfileFromPolyline.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CMD_CreateProfileFromPolyline.Location = New System.Drawing.Point(237, 81)
        Me.CMD_CreateProfileFromPolyline.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_CreateProfileFromPolyline.Name = "CMD_CreateProfileFromPolyline"
        Me.CMD_CreateProfileFromPolyline.Size = New System.Drawing.Size(24, 19)
        Me.CMD_CreateProfileFromPolyline.TabIndex = 31
        Me.TTMain.SetToolTip(Me.CMD_CreateProfileFromPolyline, "Längenschnitt/Gradiente aus Polylinie im Höhen-" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "plan erstellen (Höhenplan muß als Referenz vor-" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "handen sein).")
        Me.CMD_CreateProfileFromPolyline.UseVisualStyleBackColor = True
        '
        'CMD_AlignmentsParallelSelect
        '
        Me.CMD_AlignmentsParallelSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_AlignmentsParallelSelect.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CMD_AlignmentsParallelSelect.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_AlignmentsParallelSelect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_AlignmentsParallelSelect.Image = CType(resources.GetObject("CMD_AlignmentsParallelSelect.Image"), System.Drawing.Image)
        Me.CMD_AlignmentsParallelSelect.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CMD_AlignmentsParallelSelect.Location = New System.Drawing.Point(237, 40)
        Me.CMD_AlignmentsParallelSelect.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_AlignmentsParallelSelect.Name = "CMD_AlignmentsParallelSelect"
        Me.CMD_AlignmentsParallelSelect.Size = New System.Drawing.Size(24, 19)
        Me.CMD_AlignmentsParallelSelect.TabIndex = 30
        Me.TTMain.SetToolTip(Me.CMD_AlignmentsParallelSelect, "Längenschnitt aus Gelände über Polylinie/Querprofilen" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(z.B. linker und rechter Fahrbahnrand) erstellen.")
        Me.CMD_AlignmentsParallelSelect.UseVisualStyleBackColor = True
        '
        'CMD_PointsSelect
        '
        Me.CMD_PointsSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_PointsSelect.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CMD_PointsSelect.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_PointsSelect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_PointsSelect.Image = CType(resources.GetObject("CMD_PointsSelect.Image"), System.Drawing.Image)
        Me.CMD_PointsSelect.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CMD_PointsSelect.Location = New System.Drawing.Point(237, 60)
        Me.CMD_PointsSelect.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_PointsSelect.Name = "CMD_PointsSelect"
        Me.CMD_PointsSelect.Size = New System.Drawing.Size(24, 19)
        Me.CMD_PointsSelect.TabIndex = 28
        Me.TTMain.SetToolTip(Me.CMD_PointsSelect, "Längenschnitt aus Vermessungspunkten" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(nahe Achse) erstellen.")
        Me.CMD_PointsSelect.UseVisualStyleBackColor = True
        '
        'CMD_SurfaceAdd
        '
        Me.CMD_SurfaceAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_SurfaceAdd.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CMD_SurfaceAdd.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_SurfaceAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_SurfaceAdd.Image = CType(resources.GetObject("CMD_SurfaceAdd.Image"), System.Drawing.Image)
        Me.CMD_SurfaceAdd.Location = New System.Drawing.Point(237, 20)
        Me.CMD_SurfaceAdd.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_SurfaceAdd.Name = "CMD_SurfaceAdd"
        Me.CMD_SurfaceAdd.Size = New System.Drawing.Size(24, 19)
        Me.CMD_SurfaceAdd.TabIndex = 26
        Me.TTMain.SetToolTip(Me.CMD_SurfaceAdd, "Längenschnitt aus Gelände über Achse erstellen.")
        Me.CMD_SurfaceAdd.UseVisualStyleBackColor = True
        '
        'LST_Surfaces
        '
        Me.LST_Surfaces.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LST_Surfaces.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LST_Surfaces.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LST_Surfaces.FormattingEnabled = True
        Me.LST_Surfaces.IntegralHeight = False
        Me.LST_Surfaces.Location = New System.Drawing.Point(2, 20)
        Me.LST_Surfaces.Name = "LST_Surfaces"
        Me.LST_Surfaces.Size = New System.Drawing.Size(233, 281)
        Me.LST_Surfaces.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(0, 2)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(261, 17)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Auswahl Gelände:"
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(264, 26)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 306)
        Me.Splitter1.TabIndex = 35
        Me.Splitter1.TabStop = False
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.DGV_Profiles)
        Me.Panel4.Controls.Add(Me.CMD_ProfileErase)
        Me.Panel4.Controls.Add(Me.CMD_ProfileSortDown)
        Me.Panel4.Controls.Add(Me.Label3)
        Me.Panel4.Controls.Add(Me.CMD_ProfileSortUp)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(268, 26)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(302, 306)
        Me.Panel4.TabIndex = 36
        '
        'DGV_Profiles
        '
        Me.DGV_Profiles.AllowUserToAddRows = False
        Me.DGV_Profiles.AllowUserToDeleteRows = False
        Me.DGV_Profiles.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DGV_Profiles.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DGV_Profiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DGV_Profiles.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DGV_Profiles.BackgroundColor = System.Drawing.SystemColors.Window
        Me.DGV_Profiles.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DGV_Profiles.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Profiles.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ProfileName, Me.ProfileSurfaceName, Me.ProfilePoints})
        Me.DGV_Profiles.Location = New System.Drawing.Point(2, 20)
        Me.DGV_Profiles.MultiSelect = False
        Me.DGV_Profiles.Name = "DGV_Profiles"
        Me.DGV_Profiles.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DGV_Profiles.RowHeadersWidth = 20
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DGV_Profiles.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.DGV_Profiles.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DGV_Profiles.RowTemplate.Height = 18
        Me.DGV_Profiles.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGV_Profiles.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGV_Profiles.ShowCellToolTips = False
        Me.DGV_Profiles.ShowEditingIcon = False
        Me.DGV_Profiles.Size = New System.Drawing.Size(271, 281)
        Me.DGV_Profiles.TabIndex = 31
        '
        'ProfileName
        '
        Me.ProfileName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ProfileName.DataPropertyName = "ProfileName"
        Me.ProfileName.FillWeight = 30.0!
        Me.ProfileName.HeaderText = "Name"
        Me.ProfileName.Name = "ProfileName"
        '
        'ProfileSurfaceName
        '
        Me.ProfileSurfaceName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ProfileSurfaceName.DataPropertyName = "ProfileSurfaceName"
        Me.ProfileSurfaceName.FillWeight = 30.0!
        Me.ProfileSurfaceName.HeaderText = "Dgm"
        Me.ProfileSurfaceName.Name = "ProfileSurfaceName"
        '
        'ProfilePoints
        '
        Me.ProfilePoints.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ProfilePoints.DataPropertyName = "ProfilePoints"
        Me.ProfilePoints.FillWeight = 30.0!
        Me.ProfilePoints.HeaderText = "Punkte"
        Me.ProfilePoints.Name = "ProfilePoints"
        '
        'CMD_ProfileErase
        '
        Me.CMD_ProfileErase.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_ProfileErase.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CMD_ProfileErase.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_ProfileErase.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_ProfileErase.Image = CType(resources.GetObject("CMD_ProfileErase.Image"), System.Drawing.Image)
        Me.CMD_ProfileErase.Location = New System.Drawing.Point(274, 282)
        Me.CMD_ProfileErase.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_ProfileErase.Name = "CMD_ProfileErase"
        Me.CMD_ProfileErase.Size = New System.Drawing.Size(24, 19)
        Me.CMD_ProfileErase.TabIndex = 30
        Me.TTMain.SetToolTip(Me.CMD_ProfileErase, "Längenschnitt löschen")
        Me.CMD_ProfileErase.UseVisualStyleBackColor = True
        '
        'CMD_ProfileSortDown
        '
        Me.CMD_ProfileSortDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_ProfileSortDown.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CMD_ProfileSortDown.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_ProfileSortDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_ProfileSortDown.Image = CType(resources.GetObject("CMD_ProfileSortDown.Image"), System.Drawing.Image)
        Me.CMD_ProfileSortDown.Location = New System.Drawing.Point(274, 40)
        Me.CMD_ProfileSortDown.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_ProfileSortDown.Name = "CMD_ProfileSortDown"
        Me.CMD_ProfileSortDown.Size = New System.Drawing.Size(24, 19)
        Me.CMD_ProfileSortDown.TabIndex = 29
        Me.CMD_ProfileSortDown.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(0, 2)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(299, 17)
        Me.Label3.TabIndex = 28
        Me.Label3.Text = "Längenschnitte/Profile:"
        '
        'CMD_ProfileSortUp
        '
        Me.CMD_ProfileSortUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_ProfileSortUp.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CMD_ProfileSortUp.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_ProfileSortUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_ProfileSortUp.Image = CType(resources.GetObject("CMD_ProfileSortUp.Image"), System.Drawing.Image)
        Me.CMD_ProfileSortUp.Location = New System.Drawing.Point(274, 20)
        Me.CMD_ProfileSortUp.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_ProfileSortUp.Name = "CMD_ProfileSortUp"
        Me.CMD_ProfileSortUp.Size = New System.Drawing.Size(24, 19)
        Me.CMD_ProfileSortUp.TabIndex = 27
        Me.CMD_ProfileSortUp.UseVisualStyleBackColor = True
        '
        'F_ProfileCreate
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(570, 356)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PAN_YesNoHelp)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "F_ProfileCreate"
        Me.ShowInTaskbar = False
        Me.Text = "Längenschnitt/Profil erstellen"
        Me.TopMost = True
        Me.Panel15.ResumeLayout(False)
        Me.PAN_YesNoHelp.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        CType(Me.DGV_Profiles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel15 As System.Windows.Forms.Panel
    Friend WithEvents COMB_AlignmentSelect As System.Windows.Forms.ComboBox
    Friend WithEvents CMD_AlignmentSelect As System.Windows.Forms.Button
    Friend WithEvents PAN_YesNoHelp As System.Windows.Forms.Panel
    Friend WithEvents CMD_Help As System.Windows.Forms.Button
    Friend WithEvents CMD_Cancel As System.Windows.Forms.Button
    Friend WithEvents CMD_OK As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents CMD_SurfaceAdd As System.Windows.Forms.Button
    Friend WithEvents LST_Surfaces As System.Windows.Forms.ListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CMD_ProfileSortUp As System.Windows.Forms.Button
    Friend WithEvents CMD_ProfileErase As System.Windows.Forms.Button
    Friend WithEvents CMD_ProfileSortDown As System.Windows.Forms.Button
    Friend WithEvents CMD_PointsSelect As System.Windows.Forms.Button
    Friend WithEvents DGV_Profiles As System.Windows.Forms.DataGridView
    Friend WithEvents ProfileName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ProfileSurfaceName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ProfilePoints As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CMD_AlignmentsParallelSelect As System.Windows.Forms.Button
    Friend WithEvents TTMain As System.Windows.Forms.ToolTip
    Friend WithEvents CMD_CreateProfileFromPolyline As System.Windows.Forms.Button
End Class
