<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucAnnotate
    Inherits ISH.PlugInLib.AbstractPlugInUC

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucAnnotate))
        Me.cmdBuildAnnotations = New System.Windows.Forms.Button()
        Me.prgAnno = New ISH.ISH_PropertyGrid()
        Me.splMain = New System.Windows.Forms.SplitContainer()
        Me.lvAnnoSets = New ISH.ISH_ListView()
        Me.colhName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cmnuAnnotations = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAnnoLabel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuRenameAnno = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuPositionEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdSaveAnnoSets = New System.Windows.Forms.Button()
        Me.chkAnnotate = New System.Windows.Forms.CheckBox()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdClearAnnos = New System.Windows.Forms.Button()
        Me.cmdNewAnnoSet = New System.Windows.Forms.Button()
        Me.txtAnnoSetName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pbBuildAnnos = New System.Windows.Forms.ProgressBar()
        Me.cmdEditPosReset = New System.Windows.Forms.Button()
        Me.cmdEditPosUnHide = New System.Windows.Forms.Button()
        Me.cmdEditPosScaleNeg = New System.Windows.Forms.Button()
        Me.cmdEditPosYNeg = New System.Windows.Forms.Button()
        Me.cmdEditPosScalePos = New System.Windows.Forms.Button()
        Me.cmdEditPosYPos = New System.Windows.Forms.Button()
        Me.cmdEditPosRotCCW = New System.Windows.Forms.Button()
        Me.cmdEditPosXNeg = New System.Windows.Forms.Button()
        Me.cmdEditPosRotCW = New System.Windows.Forms.Button()
        Me.cmdEditPosXPos = New System.Windows.Forms.Button()
        Me.cmdUpdate = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.hlp = New ISH.BLL.ISHHelpProvider()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.splMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splMain.Panel1.SuspendLayout()
        Me.splMain.Panel2.SuspendLayout()
        Me.splMain.SuspendLayout()
        Me.cmnuAnnotations.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdBuildAnnotations
        '
        Me.cmdBuildAnnotations.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.hlp.SetHelpKeyword(Me.cmdBuildAnnotations, "beschriftenneu")
        Me.hlp.SetHelpNavigator(Me.cmdBuildAnnotations, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmdBuildAnnotations.Image = CType(resources.GetObject("cmdBuildAnnotations.Image"), System.Drawing.Image)
        Me.cmdBuildAnnotations.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdBuildAnnotations.Location = New System.Drawing.Point(114, 252)
        Me.cmdBuildAnnotations.Name = "cmdBuildAnnotations"
        Me.hlp.SetShowHelp(Me.cmdBuildAnnotations, True)
        Me.cmdBuildAnnotations.Size = New System.Drawing.Size(171, 24)
        Me.cmdBuildAnnotations.TabIndex = 5
        Me.cmdBuildAnnotations.Text = "Beschriftungen neu erstellen..."
        Me.cmdBuildAnnotations.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdBuildAnnotations.UseVisualStyleBackColor = True
        Me.cmdBuildAnnotations.Visible = False
        '
        'prgAnno
        '
        Me.prgAnno.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.prgAnno.CategoryForeColor = System.Drawing.Color.FromArgb(CType(CType(35, Byte), Integer), CType(CType(31, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.prgAnno.DisabledItemForeColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(35, Byte), Integer), CType(CType(31, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.hlp.SetHelpKeyword(Me.prgAnno, "beschriftenvorlage")
        Me.hlp.SetHelpNavigator(Me.prgAnno, System.Windows.Forms.HelpNavigator.Topic)
        Me.prgAnno.HelpVisible = False
        Me.prgAnno.Location = New System.Drawing.Point(6, 16)
        Me.prgAnno.Name = "prgAnno"
        Me.hlp.SetShowHelp(Me.prgAnno, True)
        Me.prgAnno.Size = New System.Drawing.Size(363, 197)
        Me.prgAnno.TabIndex = 0
        Me.prgAnno.ToolbarVisible = False
        '
        'splMain
        '
        Me.splMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splMain.Location = New System.Drawing.Point(0, 0)
        Me.splMain.Name = "splMain"
        Me.splMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splMain.Panel1
        '
        Me.splMain.Panel1.Controls.Add(Me.lvAnnoSets)
        Me.splMain.Panel1.Controls.Add(Me.cmdSaveAnnoSets)
        Me.splMain.Panel1.Controls.Add(Me.chkAnnotate)
        Me.splMain.Panel1.Controls.Add(Me.cmdHelp)
        Me.splMain.Panel1.Controls.Add(Me.cmdClearAnnos)
        Me.splMain.Panel1.Controls.Add(Me.cmdNewAnnoSet)
        Me.splMain.Panel1.Controls.Add(Me.txtAnnoSetName)
        Me.splMain.Panel1.Controls.Add(Me.Label1)
        Me.hlp.SetHelpKeyword(Me.splMain.Panel1, "beschriftenbeschreibung")
        Me.hlp.SetHelpNavigator(Me.splMain.Panel1, System.Windows.Forms.HelpNavigator.Topic)
        Me.hlp.SetShowHelp(Me.splMain.Panel1, True)
        '
        'splMain.Panel2
        '
        Me.splMain.Panel2.Controls.Add(Me.pbBuildAnnos)
        Me.splMain.Panel2.Controls.Add(Me.cmdEditPosReset)
        Me.splMain.Panel2.Controls.Add(Me.cmdEditPosUnHide)
        Me.splMain.Panel2.Controls.Add(Me.cmdEditPosScaleNeg)
        Me.splMain.Panel2.Controls.Add(Me.cmdEditPosYNeg)
        Me.splMain.Panel2.Controls.Add(Me.cmdEditPosScalePos)
        Me.splMain.Panel2.Controls.Add(Me.cmdEditPosYPos)
        Me.splMain.Panel2.Controls.Add(Me.cmdEditPosRotCCW)
        Me.splMain.Panel2.Controls.Add(Me.cmdEditPosXNeg)
        Me.splMain.Panel2.Controls.Add(Me.cmdEditPosRotCW)
        Me.splMain.Panel2.Controls.Add(Me.cmdEditPosXPos)
        Me.splMain.Panel2.Controls.Add(Me.prgAnno)
        Me.splMain.Panel2.Controls.Add(Me.cmdUpdate)
        Me.splMain.Panel2.Controls.Add(Me.Label2)
        Me.splMain.Panel2.Controls.Add(Me.cmdBuildAnnotations)
        Me.splMain.Size = New System.Drawing.Size(372, 597)
        Me.splMain.SplitterDistance = 314
        Me.splMain.TabIndex = 4
        '
        'lvAnnoSets
        '
        Me.lvAnnoSets.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvAnnoSets.CheckBoxes = True
        Me.lvAnnoSets.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colhName})
        Me.lvAnnoSets.ContextMenuStrip = Me.cmnuAnnotations
        Me.lvAnnoSets.FullRowSelect = True
        Me.lvAnnoSets.HideSelection = False
        Me.lvAnnoSets.Location = New System.Drawing.Point(6, 57)
        Me.lvAnnoSets.MultiSelect = False
        Me.lvAnnoSets.Name = "lvAnnoSets"
        Me.lvAnnoSets.Size = New System.Drawing.Size(361, 226)
        Me.lvAnnoSets.TabIndex = 8
        Me.lvAnnoSets.UseCompatibleStateImageBehavior = False
        Me.lvAnnoSets.View = System.Windows.Forms.View.Details
        '
        'colhName
        '
        Me.colhName.Text = ""
        Me.colhName.Width = 357
        '
        'cmnuAnnotations
        '
        Me.cmnuAnnotations.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAnnoLabel, Me.mnuSep1, Me.mnuRenameAnno, Me.cmnuPositionEdit})
        Me.cmnuAnnotations.Name = "cmnuAnnotations"
        Me.cmnuAnnotations.Size = New System.Drawing.Size(211, 76)
        '
        'mnuAnnoLabel
        '
        Me.mnuAnnoLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuAnnoLabel.Name = "mnuAnnoLabel"
        Me.mnuAnnoLabel.Size = New System.Drawing.Size(210, 22)
        Me.mnuAnnoLabel.Text = "Beschriftungen"
        '
        'mnuSep1
        '
        Me.mnuSep1.Name = "mnuSep1"
        Me.mnuSep1.Size = New System.Drawing.Size(207, 6)
        '
        'mnuRenameAnno
        '
        Me.mnuRenameAnno.Name = "mnuRenameAnno"
        Me.mnuRenameAnno.Size = New System.Drawing.Size(210, 22)
        Me.mnuRenameAnno.Text = "Umbenennen"
        '
        'cmnuPositionEdit
        '
        Me.cmnuPositionEdit.Image = CType(resources.GetObject("cmnuPositionEdit.Image"), System.Drawing.Image)
        Me.cmnuPositionEdit.Name = "cmnuPositionEdit"
        Me.cmnuPositionEdit.Size = New System.Drawing.Size(210, 22)
        Me.cmnuPositionEdit.Text = "Positionierung bearbeiten"
        '
        'cmdSaveAnnoSets
        '
        Me.cmdSaveAnnoSets.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.hlp.SetHelpKeyword(Me.cmdSaveAnnoSets, "beschriftensave")
        Me.hlp.SetHelpNavigator(Me.cmdSaveAnnoSets, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmdSaveAnnoSets.Image = CType(resources.GetObject("cmdSaveAnnoSets.Image"), System.Drawing.Image)
        Me.cmdSaveAnnoSets.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdSaveAnnoSets.Location = New System.Drawing.Point(6, 287)
        Me.cmdSaveAnnoSets.Name = "cmdSaveAnnoSets"
        Me.hlp.SetShowHelp(Me.cmdSaveAnnoSets, True)
        Me.cmdSaveAnnoSets.Size = New System.Drawing.Size(82, 24)
        Me.cmdSaveAnnoSets.TabIndex = 3
        Me.cmdSaveAnnoSets.Text = "Speichern"
        Me.cmdSaveAnnoSets.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdSaveAnnoSets.UseVisualStyleBackColor = True
        Me.cmdSaveAnnoSets.Visible = False
        '
        'chkAnnotate
        '
        Me.chkAnnotate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkAnnotate.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkAnnotate.AutoSize = True
        Me.chkAnnotate.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.hlp.SetHelpKeyword(Me.chkAnnotate, "beschriftenbeschreibung")
        Me.hlp.SetHelpNavigator(Me.chkAnnotate, System.Windows.Forms.HelpNavigator.Topic)
        Me.chkAnnotate.Location = New System.Drawing.Point(299, 289)
        Me.chkAnnotate.Name = "chkAnnotate"
        Me.hlp.SetShowHelp(Me.chkAnnotate, True)
        Me.chkAnnotate.Size = New System.Drawing.Size(70, 23)
        Me.chkAnnotate.TabIndex = 0
        Me.chkAnnotate.Text = "Beschriften"
        Me.chkAnnotate.UseVisualStyleBackColor = False
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.Image = CType(resources.GetObject("cmdHelp.Image"), System.Drawing.Image)
        Me.cmdHelp.Location = New System.Drawing.Point(337, 3)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(30, 23)
        Me.cmdHelp.TabIndex = 1
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdClearAnnos
        '
        Me.cmdClearAnnos.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.hlp.SetHelpKeyword(Me.cmdClearAnnos, "beschriftendelete")
        Me.hlp.SetHelpNavigator(Me.cmdClearAnnos, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmdClearAnnos.Image = CType(resources.GetObject("cmdClearAnnos.Image"), System.Drawing.Image)
        Me.cmdClearAnnos.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdClearAnnos.Location = New System.Drawing.Point(94, 287)
        Me.cmdClearAnnos.Name = "cmdClearAnnos"
        Me.hlp.SetShowHelp(Me.cmdClearAnnos, True)
        Me.cmdClearAnnos.Size = New System.Drawing.Size(70, 24)
        Me.cmdClearAnnos.TabIndex = 4
        Me.cmdClearAnnos.Text = "Löschen"
        Me.cmdClearAnnos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdClearAnnos.UseVisualStyleBackColor = True
        Me.cmdClearAnnos.Visible = False
        '
        'cmdNewAnnoSet
        '
        Me.cmdNewAnnoSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.hlp.SetHelpKeyword(Me.cmdNewAnnoSet, "beschriftenadd")
        Me.hlp.SetHelpNavigator(Me.cmdNewAnnoSet, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmdNewAnnoSet.Image = CType(resources.GetObject("cmdNewAnnoSet.Image"), System.Drawing.Image)
        Me.cmdNewAnnoSet.Location = New System.Drawing.Point(337, 29)
        Me.cmdNewAnnoSet.Name = "cmdNewAnnoSet"
        Me.hlp.SetShowHelp(Me.cmdNewAnnoSet, True)
        Me.cmdNewAnnoSet.Size = New System.Drawing.Size(30, 24)
        Me.cmdNewAnnoSet.TabIndex = 1
        Me.cmdNewAnnoSet.UseVisualStyleBackColor = True
        '
        'txtAnnoSetName
        '
        Me.txtAnnoSetName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.hlp.SetHelpKeyword(Me.txtAnnoSetName, "beschriftenadd")
        Me.hlp.SetHelpNavigator(Me.txtAnnoSetName, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtAnnoSetName.Location = New System.Drawing.Point(6, 31)
        Me.txtAnnoSetName.Name = "txtAnnoSetName"
        Me.hlp.SetShowHelp(Me.txtAnnoSetName, True)
        Me.txtAnnoSetName.Size = New System.Drawing.Size(327, 20)
        Me.txtAnnoSetName.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(118, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Name der Beschriftung:"
        '
        'pbBuildAnnos
        '
        Me.pbBuildAnnos.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbBuildAnnos.Location = New System.Drawing.Point(6, 249)
        Me.pbBuildAnnos.Name = "pbBuildAnnos"
        Me.pbBuildAnnos.Size = New System.Drawing.Size(363, 23)
        Me.pbBuildAnnos.TabIndex = 8
        '
        'cmdEditPosReset
        '
        Me.cmdEditPosReset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdEditPosReset.Image = CType(resources.GetObject("cmdEditPosReset.Image"), System.Drawing.Image)
        Me.cmdEditPosReset.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdEditPosReset.Location = New System.Drawing.Point(321, 219)
        Me.cmdEditPosReset.Name = "cmdEditPosReset"
        Me.cmdEditPosReset.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.cmdEditPosReset.Size = New System.Drawing.Size(29, 24)
        Me.cmdEditPosReset.TabIndex = 3
        Me.cmdEditPosReset.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.cmdEditPosReset, "Alle zurücksetzen")
        Me.cmdEditPosReset.UseVisualStyleBackColor = True
        '
        'cmdEditPosUnHide
        '
        Me.cmdEditPosUnHide.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdEditPosUnHide.Image = CType(resources.GetObject("cmdEditPosUnHide.Image"), System.Drawing.Image)
        Me.cmdEditPosUnHide.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdEditPosUnHide.Location = New System.Drawing.Point(286, 219)
        Me.cmdEditPosUnHide.Name = "cmdEditPosUnHide"
        Me.cmdEditPosUnHide.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.cmdEditPosUnHide.Size = New System.Drawing.Size(29, 24)
        Me.cmdEditPosUnHide.TabIndex = 3
        Me.cmdEditPosUnHide.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.cmdEditPosUnHide, "Sichtbarkeit umschalten")
        Me.cmdEditPosUnHide.UseVisualStyleBackColor = True
        '
        'cmdEditPosScaleNeg
        '
        Me.cmdEditPosScaleNeg.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdEditPosScaleNeg.Image = CType(resources.GetObject("cmdEditPosScaleNeg.Image"), System.Drawing.Image)
        Me.cmdEditPosScaleNeg.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdEditPosScaleNeg.Location = New System.Drawing.Point(251, 219)
        Me.cmdEditPosScaleNeg.Name = "cmdEditPosScaleNeg"
        Me.cmdEditPosScaleNeg.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.cmdEditPosScaleNeg.Size = New System.Drawing.Size(29, 24)
        Me.cmdEditPosScaleNeg.TabIndex = 3
        Me.cmdEditPosScaleNeg.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.cmdEditPosScaleNeg, "Verkleinern")
        Me.cmdEditPosScaleNeg.UseVisualStyleBackColor = True
        '
        'cmdEditPosYNeg
        '
        Me.cmdEditPosYNeg.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdEditPosYNeg.Image = CType(resources.GetObject("cmdEditPosYNeg.Image"), System.Drawing.Image)
        Me.cmdEditPosYNeg.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdEditPosYNeg.Location = New System.Drawing.Point(111, 219)
        Me.cmdEditPosYNeg.Name = "cmdEditPosYNeg"
        Me.cmdEditPosYNeg.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.cmdEditPosYNeg.Size = New System.Drawing.Size(29, 24)
        Me.cmdEditPosYNeg.TabIndex = 3
        Me.cmdEditPosYNeg.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.cmdEditPosYNeg, "Nach Unten verschieben")
        Me.cmdEditPosYNeg.UseVisualStyleBackColor = True
        '
        'cmdEditPosScalePos
        '
        Me.cmdEditPosScalePos.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdEditPosScalePos.Image = CType(resources.GetObject("cmdEditPosScalePos.Image"), System.Drawing.Image)
        Me.cmdEditPosScalePos.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdEditPosScalePos.Location = New System.Drawing.Point(216, 219)
        Me.cmdEditPosScalePos.Name = "cmdEditPosScalePos"
        Me.cmdEditPosScalePos.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.cmdEditPosScalePos.Size = New System.Drawing.Size(29, 24)
        Me.cmdEditPosScalePos.TabIndex = 3
        Me.cmdEditPosScalePos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.cmdEditPosScalePos, "Vergrößern")
        Me.cmdEditPosScalePos.UseVisualStyleBackColor = True
        '
        'cmdEditPosYPos
        '
        Me.cmdEditPosYPos.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdEditPosYPos.Image = CType(resources.GetObject("cmdEditPosYPos.Image"), System.Drawing.Image)
        Me.cmdEditPosYPos.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdEditPosYPos.Location = New System.Drawing.Point(76, 219)
        Me.cmdEditPosYPos.Name = "cmdEditPosYPos"
        Me.cmdEditPosYPos.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.cmdEditPosYPos.Size = New System.Drawing.Size(29, 24)
        Me.cmdEditPosYPos.TabIndex = 3
        Me.cmdEditPosYPos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.cmdEditPosYPos, "Nach Oben verschieben")
        Me.cmdEditPosYPos.UseVisualStyleBackColor = True
        '
        'cmdEditPosRotCCW
        '
        Me.cmdEditPosRotCCW.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdEditPosRotCCW.Image = CType(resources.GetObject("cmdEditPosRotCCW.Image"), System.Drawing.Image)
        Me.cmdEditPosRotCCW.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdEditPosRotCCW.Location = New System.Drawing.Point(181, 219)
        Me.cmdEditPosRotCCW.Name = "cmdEditPosRotCCW"
        Me.cmdEditPosRotCCW.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.cmdEditPosRotCCW.Size = New System.Drawing.Size(29, 24)
        Me.cmdEditPosRotCCW.TabIndex = 3
        Me.cmdEditPosRotCCW.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.cmdEditPosRotCCW, "Gegen Uhrzeigersinn drehen")
        Me.cmdEditPosRotCCW.UseVisualStyleBackColor = True
        '
        'cmdEditPosXNeg
        '
        Me.cmdEditPosXNeg.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdEditPosXNeg.Image = CType(resources.GetObject("cmdEditPosXNeg.Image"), System.Drawing.Image)
        Me.cmdEditPosXNeg.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdEditPosXNeg.Location = New System.Drawing.Point(6, 219)
        Me.cmdEditPosXNeg.Name = "cmdEditPosXNeg"
        Me.cmdEditPosXNeg.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.cmdEditPosXNeg.Size = New System.Drawing.Size(29, 24)
        Me.cmdEditPosXNeg.TabIndex = 3
        Me.cmdEditPosXNeg.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.cmdEditPosXNeg, "Nach Links verschieben")
        Me.cmdEditPosXNeg.UseVisualStyleBackColor = True
        '
        'cmdEditPosRotCW
        '
        Me.cmdEditPosRotCW.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdEditPosRotCW.Image = CType(resources.GetObject("cmdEditPosRotCW.Image"), System.Drawing.Image)
        Me.cmdEditPosRotCW.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdEditPosRotCW.Location = New System.Drawing.Point(146, 219)
        Me.cmdEditPosRotCW.Name = "cmdEditPosRotCW"
        Me.cmdEditPosRotCW.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.cmdEditPosRotCW.Size = New System.Drawing.Size(29, 24)
        Me.cmdEditPosRotCW.TabIndex = 3
        Me.cmdEditPosRotCW.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.cmdEditPosRotCW, "Im Uhrzeigersinn drehen")
        Me.cmdEditPosRotCW.UseVisualStyleBackColor = True
        '
        'cmdEditPosXPos
        '
        Me.cmdEditPosXPos.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdEditPosXPos.Image = CType(resources.GetObject("cmdEditPosXPos.Image"), System.Drawing.Image)
        Me.cmdEditPosXPos.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdEditPosXPos.Location = New System.Drawing.Point(41, 219)
        Me.cmdEditPosXPos.Name = "cmdEditPosXPos"
        Me.cmdEditPosXPos.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.cmdEditPosXPos.Size = New System.Drawing.Size(29, 24)
        Me.cmdEditPosXPos.TabIndex = 3
        Me.cmdEditPosXPos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.cmdEditPosXPos, "Nach Rechts verschieben")
        Me.cmdEditPosXPos.UseVisualStyleBackColor = True
        '
        'cmdUpdate
        '
        Me.cmdUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdUpdate.Enabled = False
        Me.cmdUpdate.Location = New System.Drawing.Point(74, 249)
        Me.cmdUpdate.Name = "cmdUpdate"
        Me.cmdUpdate.Size = New System.Drawing.Size(25, 24)
        Me.cmdUpdate.TabIndex = 6
        Me.cmdUpdate.Text = "Geänderte Eigenschaften auf vorhandene Übertragen"
        Me.cmdUpdate.UseVisualStyleBackColor = True
        Me.cmdUpdate.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(158, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Eigenschaften der Beschriftung:"
        '
        'ucAnnotate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.splMain)
        Me.Name = "ucAnnotate"
        Me.Size = New System.Drawing.Size(372, 597)
        Me.splMain.Panel1.ResumeLayout(False)
        Me.splMain.Panel1.PerformLayout()
        Me.splMain.Panel2.ResumeLayout(False)
        Me.splMain.Panel2.PerformLayout()
        CType(Me.splMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splMain.ResumeLayout(False)
        Me.cmnuAnnotations.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents cmdBuildAnnotations As System.Windows.Forms.Button
    Friend WithEvents splMain As System.Windows.Forms.SplitContainer
    Friend WithEvents cmdNewAnnoSet As System.Windows.Forms.Button
    Friend WithEvents txtAnnoSetName As System.Windows.Forms.TextBox
    Friend WithEvents cmdClearAnnos As System.Windows.Forms.Button
    Friend WithEvents cmdUpdate As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkAnnotate As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdSaveAnnoSets As System.Windows.Forms.Button
    Friend WithEvents cmnuAnnotations As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuAnnoLabel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuRenameAnno As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents pbBuildAnnos As System.Windows.Forms.ProgressBar
    Friend WithEvents lvAnnoSets As System.Windows.Forms.ListView
    Friend WithEvents colhName As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmnuPositionEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents hlp As ISH.BLL.ISHHelpProvider
    Friend WithEvents cmdEditPosXPos As System.Windows.Forms.Button
    Friend WithEvents cmdEditPosScaleNeg As System.Windows.Forms.Button
    Friend WithEvents cmdEditPosYNeg As System.Windows.Forms.Button
    Friend WithEvents cmdEditPosScalePos As System.Windows.Forms.Button
    Friend WithEvents cmdEditPosYPos As System.Windows.Forms.Button
    Friend WithEvents cmdEditPosRotCCW As System.Windows.Forms.Button
    Friend WithEvents cmdEditPosXNeg As System.Windows.Forms.Button
    Friend WithEvents cmdEditPosRotCW As System.Windows.Forms.Button
    Friend WithEvents cmdEditPosUnHide As System.Windows.Forms.Button
    Friend WithEvents cmdEditPosReset As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents prgAnno As ISH.ISH_PropertyGrid

End Class
