<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class F_StyleLayerList
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.DGV_ListResult = New System.Windows.Forms.DataGridView()
        Me.CMD_Start = New System.Windows.Forms.Button()
        Me.TXT_Info = New System.Windows.Forms.TextBox()
        Me.ProgBar = New System.Windows.Forms.ProgressBar()
        CType(Me.DGV_ListResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DGV_ListResult
        '
        Me.DGV_ListResult.AllowUserToAddRows = False
        Me.DGV_ListResult.AllowUserToDeleteRows = False
        Me.DGV_ListResult.AllowUserToOrderColumns = True
        Me.DGV_ListResult.AllowUserToResizeRows = False
        Me.DGV_ListResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.DGV_ListResult.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DGV_ListResult.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_ListResult.Location = New System.Drawing.Point(1, 77)
        Me.DGV_ListResult.Name = "DGV_ListResult"
        Me.DGV_ListResult.RowHeadersWidth = 22
        Me.DGV_ListResult.ShowEditingIcon = False
        Me.DGV_ListResult.Size = New System.Drawing.Size(554, 248)
        Me.DGV_ListResult.TabIndex = 0
        '
        'CMD_Start
        '
        Me.CMD_Start.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_Start.Location = New System.Drawing.Point(450, 1)
        Me.CMD_Start.Name = "CMD_Start"
        Me.CMD_Start.Size = New System.Drawing.Size(105, 56)
        Me.CMD_Start.TabIndex = 1
        Me.CMD_Start.Text = "Analyse START"
        Me.CMD_Start.UseVisualStyleBackColor = True
        '
        'TXT_Info
        '
        Me.TXT_Info.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_Info.Location = New System.Drawing.Point(1, 2)
        Me.TXT_Info.Multiline = True
        Me.TXT_Info.Name = "TXT_Info"
        Me.TXT_Info.ReadOnly = True
        Me.TXT_Info.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TXT_Info.Size = New System.Drawing.Size(448, 54)
        Me.TXT_Info.TabIndex = 2
        Me.TXT_Info.Text = "This tool gets a list of all Civil 3D styles in the current drawing and shows the" &
    "m in the grid below." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "You can then sort, search or copy & paste the list e.g. into" &
    " Excel."
        '
        'ProgBar
        '
        Me.ProgBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgBar.Location = New System.Drawing.Point(1, 59)
        Me.ProgBar.Name = "ProgBar"
        Me.ProgBar.Size = New System.Drawing.Size(554, 16)
        Me.ProgBar.TabIndex = 3
        '
        'F_StyleLayerList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(557, 326)
        Me.Controls.Add(Me.ProgBar)
        Me.Controls.Add(Me.TXT_Info)
        Me.Controls.Add(Me.CMD_Start)
        Me.Controls.Add(Me.DGV_ListResult)
        Me.MinimumSize = New System.Drawing.Size(460, 240)
        Me.Name = "F_StyleLayerList"
        Me.Text = "F_StyleLayerList"
        CType(Me.DGV_ListResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents DGV_ListResult As System.Windows.Forms.DataGridView
    Friend WithEvents CMD_Start As System.Windows.Forms.Button
    Friend WithEvents TXT_Info As System.Windows.Forms.TextBox
    Friend WithEvents ProgBar As System.Windows.Forms.ProgressBar
End Class
