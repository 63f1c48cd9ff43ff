<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FPositionierung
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FPositionierung))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lbBeschriftung = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.NRUPDrotation = New System.Windows.Forms.NumericUpDown()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdReload = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.dgPosition = New ISH.ADGV.AdvancedDataGridView()
        Me.cmsAuswahl = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnuAlle = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuKeine = New System.Windows.Forms.ToolStripMenuItem()
        Me.NRUPDxwert = New System.Windows.Forms.NumericUpDown()
        Me.NRUPDywert = New System.Windows.Forms.NumericUpDown()
        Me.NRUPDskalierung = New System.Windows.Forms.NumericUpDown()
        Me.cmdSaveEingabe = New System.Windows.Forms.Button()
        Me.chkShowAlleRaueme = New System.Windows.Forms.CheckBox()
        Me.FlowLayoutPanel2 = New System.Windows.Forms.FlowLayoutPanel()
        Me.DataGridFilterBox1 = New ISH.DataGridFilterBox()
        Me.lblFilterCount = New System.Windows.Forms.Label()
        Me.chkShowAlleRauemeLiegenschaft = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkShowAlleAP = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.NRUPDrotation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FlowLayoutPanel1.SuspendLayout()
        CType(Me.dgPosition, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsAuswahl.SuspendLayout()
        CType(Me.NRUPDxwert, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NRUPDywert, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NRUPDskalierung, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FlowLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.SystemColors.Window
        Me.TableLayoutPanel1.ColumnCount = 6
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 131.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 68.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lbBeschriftung, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label4, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label5, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label6, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Label7, 2, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.NRUPDrotation, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.FlowLayoutPanel1, 2, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.dgPosition, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.NRUPDxwert, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.NRUPDywert, 3, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.NRUPDskalierung, 3, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.cmdSaveEingabe, 4, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.chkShowAlleRaueme, 4, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.FlowLayoutPanel2, 5, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.chkShowAlleRauemeLiegenschaft, 5, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 7
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 14.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(888, 366)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.TableLayoutPanel1.SetColumnSpan(Me.Label1, 6)
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 5)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(107, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Positionierung"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 31)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(98, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "für die Beschriftung"
        '
        'lbBeschriftung
        '
        Me.lbBeschriftung.AutoSize = True
        Me.TableLayoutPanel1.SetColumnSpan(Me.lbBeschriftung, 2)
        Me.lbBeschriftung.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbBeschriftung.Location = New System.Drawing.Point(123, 31)
        Me.lbBeschriftung.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
        Me.lbBeschriftung.Name = "lbBeschriftung"
        Me.lbBeschriftung.Size = New System.Drawing.Size(118, 13)
        Me.lbBeschriftung.TabIndex = 1
        Me.lbBeschriftung.Text = "für die Beschriftung"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 57)
        Me.Label4.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(103, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "x-Wert (links, rechts)"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(254, 57)
        Me.Label5.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(106, 13)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Y-Wert (oben, unten)"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 83)
        Me.Label6.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(47, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Rotation"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(254, 83)
        Me.Label7.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(57, 13)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Skalierung"
        '
        'NRUPDrotation
        '
        Me.NRUPDrotation.Location = New System.Drawing.Point(123, 81)
        Me.NRUPDrotation.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
        Me.NRUPDrotation.Minimum = New Decimal(New Integer() {360, 0, 0, -2147483648})
        Me.NRUPDrotation.Name = "NRUPDrotation"
        Me.NRUPDrotation.Size = New System.Drawing.Size(57, 20)
        Me.NRUPDrotation.TabIndex = 2
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.SetColumnSpan(Me.FlowLayoutPanel1, 4)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdClose)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdSave)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdReload)
        Me.FlowLayoutPanel1.Controls.Add(Me.chkShowAlleAP)
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(257, 338)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(628, 25)
        Me.FlowLayoutPanel1.TabIndex = 4
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(550, 3)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(75, 23)
        Me.cmdClose.TabIndex = 0
        Me.cmdClose.Text = "Schließen"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Image = CType(resources.GetObject("cmdSave.Image"), System.Drawing.Image)
        Me.cmdSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdSave.Location = New System.Drawing.Point(456, 3)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(88, 23)
        Me.cmdSave.TabIndex = 1
        Me.cmdSave.Text = "Speichern"
        Me.cmdSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.cmdSave, "Änderung in der Tabelle werden gespeichert")
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdReload
        '
        Me.cmdReload.Image = CType(resources.GetObject("cmdReload.Image"), System.Drawing.Image)
        Me.cmdReload.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdReload.Location = New System.Drawing.Point(307, 3)
        Me.cmdReload.Name = "cmdReload"
        Me.cmdReload.Size = New System.Drawing.Size(143, 23)
        Me.cmdReload.TabIndex = 2
        Me.cmdReload.Text = "Beschriftung neu laden"
        Me.cmdReload.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdReload.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = ISH.ISH_Theming.Theming.CurrentTheme.AccentColor
        Me.TableLayoutPanel1.SetColumnSpan(Me.Panel2, 6)
        Me.Panel2.Location = New System.Drawing.Point(3, 113)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(882, 3)
        Me.Panel2.TabIndex = 26
        '
        'dgPosition
        '
        Me.dgPosition.AllowUserToAddRows = False
        Me.dgPosition.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Cornsilk
        Me.dgPosition.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgPosition.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.dgPosition.BackgroundColor = System.Drawing.Color.White
        Me.dgPosition.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(185, Byte), Integer), CType(CType(151, Byte), Integer))
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(185, Byte), Integer), CType(CType(151, Byte), Integer))
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgPosition.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgPosition.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TableLayoutPanel1.SetColumnSpan(Me.dgPosition, 6)
        Me.dgPosition.ContextMenuStrip = Me.cmsAuswahl
        Me.dgPosition.DefaultCellBehavior = CType((((ISH.ADGV.ADGVColumnHeaderCellBehavior.showSortAscendingMenuItem Or ISH.ADGV.ADGVColumnHeaderCellBehavior.showSortDescendingMenuItem) _
            Or ISH.ADGV.ADGVColumnHeaderCellBehavior.showSortMenuItemSeparator) _
            Or ISH.ADGV.ADGVColumnHeaderCellBehavior.showFilterMenuItem), ISH.ADGV.ADGVColumnHeaderCellBehavior)
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.Khaki
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgPosition.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgPosition.DefaultDateTimeGrouping = ISH.ADGV.ADGVFilterMenuDateTimeGrouping.Years_Months_Days_Hours_Minutes_Seconds
        Me.dgPosition.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgPosition.EnableHeadersVisualStyles = False
        Me.dgPosition.Location = New System.Drawing.Point(0, 122)
        Me.dgPosition.Margin = New System.Windows.Forms.Padding(0)
        Me.dgPosition.MultiSelect = False
        Me.dgPosition.Name = "dgPosition"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgPosition.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.dgPosition.RowHeadersWidth = 25
        Me.dgPosition.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgPosition.ShowEditingIcon = False
        Me.dgPosition.Size = New System.Drawing.Size(888, 210)
        Me.dgPosition.SortDescription = CType(resources.GetObject("dgPosition.SortDescription"), System.Collections.Generic.Dictionary(Of String, String))
        Me.dgPosition.TabIndex = 27
        '
        'cmsAuswahl
        '
        Me.cmsAuswahl.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnuAlle, Me.cmnuKeine})
        Me.cmsAuswahl.Name = "cmsAuswahl"
        Me.cmsAuswahl.Size = New System.Drawing.Size(164, 48)
        '
        'cmnuAlle
        '
        Me.cmnuAlle.Name = "cmnuAlle"
        Me.cmnuAlle.Size = New System.Drawing.Size(163, 22)
        Me.cmnuAlle.Text = "alle Auswählen"
        '
        'cmnuKeine
        '
        Me.cmnuKeine.Name = "cmnuKeine"
        Me.cmnuKeine.Size = New System.Drawing.Size(163, 22)
        Me.cmnuKeine.Text = "keine Auswählen"
        '
        'NRUPDxwert
        '
        Me.NRUPDxwert.Location = New System.Drawing.Point(123, 55)
        Me.NRUPDxwert.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.NRUPDxwert.Minimum = New Decimal(New Integer() {200, 0, 0, -2147483648})
        Me.NRUPDxwert.Name = "NRUPDxwert"
        Me.NRUPDxwert.Size = New System.Drawing.Size(57, 20)
        Me.NRUPDxwert.TabIndex = 2
        '
        'NRUPDywert
        '
        Me.NRUPDywert.Location = New System.Drawing.Point(374, 55)
        Me.NRUPDywert.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.NRUPDywert.Minimum = New Decimal(New Integer() {200, 0, 0, -2147483648})
        Me.NRUPDywert.Name = "NRUPDywert"
        Me.NRUPDywert.Size = New System.Drawing.Size(57, 20)
        Me.NRUPDywert.TabIndex = 2
        '
        'NRUPDskalierung
        '
        Me.NRUPDskalierung.Location = New System.Drawing.Point(374, 81)
        Me.NRUPDskalierung.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.NRUPDskalierung.Name = "NRUPDskalierung"
        Me.NRUPDskalierung.Size = New System.Drawing.Size(57, 20)
        Me.NRUPDskalierung.TabIndex = 2
        '
        'cmdSaveEingabe
        '
        Me.cmdSaveEingabe.Image = CType(resources.GetObject("cmdSaveEingabe.Image"), System.Drawing.Image)
        Me.cmdSaveEingabe.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdSaveEingabe.Location = New System.Drawing.Point(439, 78)
        Me.cmdSaveEingabe.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdSaveEingabe.Name = "cmdSaveEingabe"
        Me.cmdSaveEingabe.Size = New System.Drawing.Size(88, 23)
        Me.cmdSaveEingabe.TabIndex = 29
        Me.cmdSaveEingabe.Text = "Speichern"
        Me.cmdSaveEingabe.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.cmdSaveEingabe, "Eingabe aus dem oberen Bereich," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "werden für alle angezeigten Räume übernomme" & _
        "n")
        Me.cmdSaveEingabe.UseVisualStyleBackColor = True
        '
        'chkShowAlleRaueme
        '
        Me.chkShowAlleRaueme.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkShowAlleRaueme.AutoSize = True
        Me.TableLayoutPanel1.SetColumnSpan(Me.chkShowAlleRaueme, 2)
        Me.chkShowAlleRaueme.Location = New System.Drawing.Point(686, 29)
        Me.chkShowAlleRaueme.Name = "chkShowAlleRaueme"
        Me.chkShowAlleRaueme.Size = New System.Drawing.Size(199, 17)
        Me.chkShowAlleRaueme.TabIndex = 28
        Me.chkShowAlleRaueme.Text = "Alle Räume vom Geschoss anzeigen"
        Me.chkShowAlleRaueme.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel2
        '
        Me.FlowLayoutPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FlowLayoutPanel2.Controls.Add(Me.DataGridFilterBox1)
        Me.FlowLayoutPanel2.Controls.Add(Me.lblFilterCount)
        Me.FlowLayoutPanel2.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.FlowLayoutPanel2.Location = New System.Drawing.Point(539, 78)
        Me.FlowLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
        Me.FlowLayoutPanel2.Name = "FlowLayoutPanel2"
        Me.FlowLayoutPanel2.Size = New System.Drawing.Size(349, 29)
        Me.FlowLayoutPanel2.TabIndex = 67
        '
        'DataGridFilterBox1
        '
        Me.DataGridFilterBox1.Datagrid = Me.dgPosition
        Me.DataGridFilterBox1.ExcludeColumns = New String(-1) {}
        Me.DataGridFilterBox1.FilterDelay = 250
        Me.DataGridFilterBox1.FilterLabel = Me.lblFilterCount
        Me.DataGridFilterBox1.FilterPrefix = Nothing
        Me.DataGridFilterBox1.FilterPrefixOr = False
        Me.DataGridFilterBox1.Location = New System.Drawing.Point(149, 3)
        Me.DataGridFilterBox1.ManualFilter = Nothing
        Me.DataGridFilterBox1.ManualFilterOr = False
        Me.DataGridFilterBox1.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
        Me.DataGridFilterBox1.MinimumSize = New System.Drawing.Size(0, 22)
        Me.DataGridFilterBox1.Name = "DataGridFilterBox1"
        Me.DataGridFilterBox1.SetFiltertext = ""
        Me.DataGridFilterBox1.Size = New System.Drawing.Size(197, 22)
        Me.DataGridFilterBox1.TabIndex = 41
        '
        'lblFilterCount
        '
        Me.lblFilterCount.AutoSize = True
        Me.lblFilterCount.BackColor = System.Drawing.Color.Transparent
        Me.lblFilterCount.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFilterCount.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblFilterCount.Location = New System.Drawing.Point(11, 8)
        Me.lblFilterCount.Margin = New System.Windows.Forms.Padding(3, 8, 3, 0)
        Me.lblFilterCount.Name = "lblFilterCount"
        Me.lblFilterCount.Size = New System.Drawing.Size(135, 15)
        Me.lblFilterCount.TabIndex = 40
        Me.lblFilterCount.Text = "keine Daten gefunden!"
        '
        'chkShowAlleRauemeLiegenschaft
        '
        Me.chkShowAlleRauemeLiegenschaft.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkShowAlleRauemeLiegenschaft.AutoSize = True
        Me.chkShowAlleRauemeLiegenschaft.Location = New System.Drawing.Point(656, 55)
        Me.chkShowAlleRauemeLiegenschaft.Name = "chkShowAlleRauemeLiegenschaft"
        Me.chkShowAlleRauemeLiegenschaft.Size = New System.Drawing.Size(229, 17)
        Me.chkShowAlleRauemeLiegenschaft.TabIndex = 28
        Me.chkShowAlleRauemeLiegenschaft.Text = "Alle Räume von der Liegenschaft anzeigen"
        Me.chkShowAlleRauemeLiegenschaft.UseVisualStyleBackColor = True
        '
        'chkShowAlleAP
        '
        Me.chkShowAlleAP.AutoSize = True
        Me.chkShowAlleAP.Location = New System.Drawing.Point(76, 3)
        Me.chkShowAlleAP.Name = "chkShowAlleAP"
        Me.chkShowAlleAP.Size = New System.Drawing.Size(225, 17)
        Me.chkShowAlleAP.TabIndex = 3
        Me.chkShowAlleAP.Text = "Alle Arbeitsplätze vom Geschoss anzeigen"
        Me.chkShowAlleAP.UseVisualStyleBackColor = True
        '
        'FPositionierung
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(888, 366)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "FPositionierung"
        Me.Text = "Positionierung"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.NRUPDrotation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        CType(Me.dgPosition, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsAuswahl.ResumeLayout(False)
        CType(Me.NRUPDxwert, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NRUPDywert, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NRUPDskalierung, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FlowLayoutPanel2.ResumeLayout(False)
        Me.FlowLayoutPanel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lbBeschriftung As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents NRUPDxwert As System.Windows.Forms.NumericUpDown
    Friend WithEvents NRUPDywert As System.Windows.Forms.NumericUpDown
    Friend WithEvents NRUPDrotation As System.Windows.Forms.NumericUpDown
    Friend WithEvents NRUPDskalierung As System.Windows.Forms.NumericUpDown
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents dgPosition As ISH.ADGV.AdvancedDataGridView
    Friend WithEvents chkShowAlleRaueme As System.Windows.Forms.CheckBox
    Friend WithEvents cmdSaveEingabe As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents FlowLayoutPanel2 As FlowLayoutPanel
    Friend WithEvents DataGridFilterBox1 As ISH.DataGridFilterBox
    Friend WithEvents lblFilterCount As Label
    Friend WithEvents cmsAuswahl As ContextMenuStrip
    Friend WithEvents cmnuAlle As ToolStripMenuItem
    Friend WithEvents cmnuKeine As ToolStripMenuItem
    Friend WithEvents chkShowAlleRauemeLiegenschaft As CheckBox
    Friend WithEvents cmdReload As Button
    Friend WithEvents chkShowAlleAP As CheckBox
End Class
