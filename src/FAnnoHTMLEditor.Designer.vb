<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FAnnoHTMLEditor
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
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(FAnnoHTMLEditor))
        cmdClose = New Button()
        cmdCancel = New Button()
        trvCats = New ISH.ISH_TreeView()
        TabControl1 = New TabControl()
        tabEdit = New TabPage()
        elHostEditor = New Integration.ElementHost()
        tabPreview = New TabPage()
        Panel1 = New Panel()
        picPreview = New PictureBox()
        navMain = New BindingNavigator(components)
        bndSource = New BindingSource(components)
        BindingNavigatorCountItem = New ToolStripLabel()
        BindingNavigatorMoveFirstItem = New ToolStripButton()
        BindingNavigatorMovePreviousItem = New ToolStripButton()
        BindingNavigatorSeparator = New ToolStripSeparator()
        BindingNavigatorPositionItem = New ToolStripTextBox()
        BindingNavigatorSeparator1 = New ToolStripSeparator()
        BindingNavigatorMoveNextItem = New ToolStripButton()
        BindingNavigatorMoveLastItem = New ToolStripButton()
        ToolStripSeparator1 = New ToolStripSeparator()
        tslRKVID = New ToolStripLabel()
        tabXaml = New TabPage()
        tabHtml = New TabPage()
        txtXaml = New TextBox()
        txtHtml = New TextBox()
        TabControl1.SuspendLayout()
        tabEdit.SuspendLayout()
        tabPreview.SuspendLayout()
        Panel1.SuspendLayout()
        CType(picPreview, ComponentModel.ISupportInitialize).BeginInit()
        CType(navMain, ComponentModel.ISupportInitialize).BeginInit()
        navMain.SuspendLayout()
        CType(bndSource, ComponentModel.ISupportInitialize).BeginInit()
        tabXaml.SuspendLayout()
        tabHtml.SuspendLayout()
        SuspendLayout()
        ' 
        ' cmdClose
        ' 
        cmdClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cmdClose.Location = New Point(732, 441)
        cmdClose.Name = "cmdClose"
        cmdClose.Size = New Size(81, 24)
        cmdClose.TabIndex = 5
        cmdClose.Text = "OK"
        cmdClose.UseVisualStyleBackColor = True
        ' 
        ' cmdCancel
        ' 
        cmdCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cmdCancel.Location = New Point(819, 441)
        cmdCancel.Name = "cmdCancel"
        cmdCancel.Size = New Size(81, 24)
        cmdCancel.TabIndex = 5
        cmdCancel.Text = "Abbrechen"
        cmdCancel.UseVisualStyleBackColor = True
        ' 
        ' trvCats
        ' 
        trvCats.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right
        trvCats.Location = New Point(683, 6)
        trvCats.Name = "trvCats"
        trvCats.Size = New Size(194, 385)
        trvCats.TabIndex = 6
        ' 
        ' TabControl1
        ' 
        TabControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        TabControl1.Controls.Add(tabEdit)
        TabControl1.Controls.Add(tabPreview)
        TabControl1.Controls.Add(tabXaml)
        TabControl1.Controls.Add(tabHtml)
        TabControl1.Location = New Point(9, 12)
        TabControl1.Name = "TabControl1"
        TabControl1.SelectedIndex = 0
        TabControl1.Size = New Size(891, 423)
        TabControl1.TabIndex = 8
        ' 
        ' tabEdit
        ' 
        tabEdit.Controls.Add(elHostEditor)
        tabEdit.Controls.Add(trvCats)
        tabEdit.Location = New Point(4, 22)
        tabEdit.Name = "tabEdit"
        tabEdit.Padding = New Padding(3)
        tabEdit.Size = New Size(883, 397)
        tabEdit.TabIndex = 0
        tabEdit.Text = "Bearbeitung"
        tabEdit.UseVisualStyleBackColor = True
        ' 
        ' elHostEditor
        ' 
        elHostEditor.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        elHostEditor.Location = New Point(6, 6)
        elHostEditor.Name = "elHostEditor"
        elHostEditor.Size = New Size(671, 385)
        elHostEditor.TabIndex = 8
        elHostEditor.Text = "ElementHost1"
        elHostEditor.Child = Nothing
        ' 
        ' tabPreview
        ' 
        tabPreview.Controls.Add(Panel1)
        tabPreview.Location = New Point(4, 22)
        tabPreview.Name = "tabPreview"
        tabPreview.Padding = New Padding(3)
        tabPreview.Size = New Size(883, 397)
        tabPreview.TabIndex = 1
        tabPreview.Text = "Vorschau"
        tabPreview.UseVisualStyleBackColor = True
        ' 
        ' Panel1
        ' 
        Panel1.Controls.Add(picPreview)
        Panel1.Controls.Add(navMain)
        Panel1.Dock = DockStyle.Fill
        Panel1.Location = New Point(3, 3)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(877, 391)
        Panel1.TabIndex = 2
        ' 
        ' picPreview
        ' 
        picPreview.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        picPreview.Location = New Point(7, 7)
        picPreview.Name = "picPreview"
        picPreview.Size = New Size(870, 356)
        picPreview.TabIndex = 0
        picPreview.TabStop = False
        ' 
        ' navMain
        ' 
        navMain.AddNewItem = Nothing
        navMain.BindingSource = bndSource
        navMain.CountItem = BindingNavigatorCountItem
        navMain.CountItemFormat = "von {0}"
        navMain.DeleteItem = Nothing
        navMain.Dock = DockStyle.Bottom
        navMain.GripStyle = ToolStripGripStyle.Hidden
        navMain.Items.AddRange(New ToolStripItem() {BindingNavigatorMoveFirstItem, BindingNavigatorMovePreviousItem, BindingNavigatorSeparator, BindingNavigatorPositionItem, BindingNavigatorCountItem, BindingNavigatorSeparator1, BindingNavigatorMoveNextItem, BindingNavigatorMoveLastItem, ToolStripSeparator1, tslRKVID})
        navMain.Location = New Point(0, 366)
        navMain.MoveFirstItem = BindingNavigatorMoveFirstItem
        navMain.MoveLastItem = BindingNavigatorMoveLastItem
        navMain.MoveNextItem = BindingNavigatorMoveNextItem
        navMain.MovePreviousItem = BindingNavigatorMovePreviousItem
        navMain.Name = "navMain"
        navMain.PositionItem = BindingNavigatorPositionItem
        navMain.Size = New Size(877, 25)
        navMain.TabIndex = 1
        navMain.Text = "BindingNavigator1"
        ' 
        ' bndSource
        ' 
        bndSource.AllowNew = False
        ' 
        ' BindingNavigatorCountItem
        ' 
        BindingNavigatorCountItem.Name = "BindingNavigatorCountItem"
        BindingNavigatorCountItem.Size = New Size(44, 22)
        BindingNavigatorCountItem.Text = "von {0}"
        BindingNavigatorCountItem.ToolTipText = "Total number of items"
        ' 
        ' BindingNavigatorMoveFirstItem
        ' 
        BindingNavigatorMoveFirstItem.DisplayStyle = ToolStripItemDisplayStyle.Image
        BindingNavigatorMoveFirstItem.Image = CType(resources.GetObject("BindingNavigatorMoveFirstItem.Image"), Image)
        BindingNavigatorMoveFirstItem.Name = "BindingNavigatorMoveFirstItem"
        BindingNavigatorMoveFirstItem.RightToLeftAutoMirrorImage = True
        BindingNavigatorMoveFirstItem.Size = New Size(23, 22)
        BindingNavigatorMoveFirstItem.Text = "Zum"
        BindingNavigatorMoveFirstItem.ToolTipText = "Move First"
        ' 
        ' BindingNavigatorMovePreviousItem
        ' 
        BindingNavigatorMovePreviousItem.DisplayStyle = ToolStripItemDisplayStyle.Image
        BindingNavigatorMovePreviousItem.Image = CType(resources.GetObject("BindingNavigatorMovePreviousItem.Image"), Image)
        BindingNavigatorMovePreviousItem.Name = "BindingNavigatorMovePreviousItem"
        BindingNavigatorMovePreviousItem.RightToLeftAutoMirrorImage = True
        BindingNavigatorMovePreviousItem.Size = New Size(23, 22)
        BindingNavigatorMovePreviousItem.Text = "Move previous"
        ' 
        ' BindingNavigatorSeparator
        ' 
        BindingNavigatorSeparator.Name = "BindingNavigatorSeparator"
        BindingNavigatorSeparator.Size = New Size(6, 25)
        ' 
        ' BindingNavigatorPositionItem
        ' 
        BindingNavigatorPositionItem.AccessibleName = "Position"
        BindingNavigatorPositionItem.AutoSize = False
        BindingNavigatorPositionItem.Name = "BindingNavigatorPositionItem"
        BindingNavigatorPositionItem.Size = New Size(50, 23)
        BindingNavigatorPositionItem.Text = "0"
        BindingNavigatorPositionItem.ToolTipText = "Current position"
        ' 
        ' BindingNavigatorSeparator1
        ' 
        BindingNavigatorSeparator1.Name = "BindingNavigatorSeparator1"
        BindingNavigatorSeparator1.Size = New Size(6, 25)
        ' 
        ' BindingNavigatorMoveNextItem
        ' 
        BindingNavigatorMoveNextItem.DisplayStyle = ToolStripItemDisplayStyle.Image
        BindingNavigatorMoveNextItem.Image = CType(resources.GetObject("BindingNavigatorMoveNextItem.Image"), Image)
        BindingNavigatorMoveNextItem.Name = "BindingNavigatorMoveNextItem"
        BindingNavigatorMoveNextItem.RightToLeftAutoMirrorImage = True
        BindingNavigatorMoveNextItem.Size = New Size(23, 22)
        BindingNavigatorMoveNextItem.Text = "Move next"
        ' 
        ' BindingNavigatorMoveLastItem
        ' 
        BindingNavigatorMoveLastItem.DisplayStyle = ToolStripItemDisplayStyle.Image
        BindingNavigatorMoveLastItem.Image = CType(resources.GetObject("BindingNavigatorMoveLastItem.Image"), Image)
        BindingNavigatorMoveLastItem.Name = "BindingNavigatorMoveLastItem"
        BindingNavigatorMoveLastItem.RightToLeftAutoMirrorImage = True
        BindingNavigatorMoveLastItem.Size = New Size(23, 22)
        BindingNavigatorMoveLastItem.Text = "Move last"
        ' 
        ' ToolStripSeparator1
        ' 
        ToolStripSeparator1.Name = "ToolStripSeparator1"
        ToolStripSeparator1.Size = New Size(6, 25)
        ' 
        ' tslRKVID
        ' 
        tslRKVID.Name = "tslRKVID"
        tslRKVID.Size = New Size(0, 22)
        ' 
        ' tabXaml
        ' 
        tabXaml.Controls.Add(txtXaml)
        tabXaml.Location = New Point(4, 22)
        tabXaml.Name = "tabXaml"
        tabXaml.Padding = New Padding(3)
        tabXaml.Size = New Size(883, 397)
        tabXaml.TabIndex = 2
        tabXaml.Text = "XAML"
        tabXaml.UseVisualStyleBackColor = True
        ' 
        ' tabHtml
        ' 
        tabHtml.Controls.Add(txtHtml)
        tabHtml.Location = New Point(4, 22)
        tabHtml.Name = "tabHtml"
        tabHtml.Padding = New Padding(3)
        tabHtml.Size = New Size(883, 397)
        tabHtml.TabIndex = 3
        tabHtml.Text = "HTML"
        tabHtml.UseVisualStyleBackColor = True
        ' 
        ' txtXaml
        ' 
        txtXaml.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        txtXaml.Location = New Point(7, 7)
        txtXaml.Multiline = True
        txtXaml.Name = "txtXaml"
        txtXaml.ReadOnly = True
        txtXaml.ScrollBars = ScrollBars.Both
        txtXaml.Size = New Size(870, 384)
        txtXaml.TabIndex = 0
        ' 
        ' txtHtml
        ' 
        txtHtml.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        txtHtml.Location = New Point(7, 7)
        txtHtml.Multiline = True
        txtHtml.Name = "txtHtml"
        txtHtml.ReadOnly = True
        txtHtml.ScrollBars = ScrollBars.Both
        txtHtml.Size = New Size(870, 384)
        txtHtml.TabIndex = 0
        ' 
        ' FAnnoHTMLEditor
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(912, 471)
        Controls.Add(TabControl1)
        Controls.Add(cmdCancel)
        Controls.Add(cmdClose)
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        Name = "FAnnoHTMLEditor"
        Text = "Beschriftungsvorlage bearbeiten..."
        TabControl1.ResumeLayout(False)
        tabEdit.ResumeLayout(False)
        tabPreview.ResumeLayout(False)
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        CType(picPreview, ComponentModel.ISupportInitialize).EndInit()
        CType(navMain, ComponentModel.ISupportInitialize).EndInit()
        navMain.ResumeLayout(False)
        navMain.PerformLayout()
        CType(bndSource, ComponentModel.ISupportInitialize).EndInit()
        tabXaml.ResumeLayout(False)
        tabXaml.PerformLayout()
        tabHtml.ResumeLayout(False)
        tabHtml.PerformLayout()
        ResumeLayout(False)
    End Sub
    Friend WithEvents cmdClose As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents trvCats As ISH.ISH_TreeView
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents tabEdit As TabPage
    Friend WithEvents elHostEditor As Integration.ElementHost
    Friend WithEvents tabPreview As TabPage
    Friend WithEvents picPreview As PictureBox
    Friend WithEvents navMain As BindingNavigator
    Friend WithEvents BindingNavigatorCountItem As ToolStripLabel
    Friend WithEvents BindingNavigatorMoveFirstItem As ToolStripButton
    Friend WithEvents BindingNavigatorMovePreviousItem As ToolStripButton
    Friend WithEvents BindingNavigatorSeparator As ToolStripSeparator
    Friend WithEvents BindingNavigatorPositionItem As ToolStripTextBox
    Friend WithEvents BindingNavigatorSeparator1 As ToolStripSeparator
    Friend WithEvents BindingNavigatorMoveNextItem As ToolStripButton
    Friend WithEvents BindingNavigatorMoveLastItem As ToolStripButton
    Friend WithEvents bndSource As BindingSource
    Friend WithEvents tslRKVID As ToolStripLabel
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents Panel1 As Panel
    Friend WithEvents tabXaml As TabPage
    Friend WithEvents txtXaml As TextBox
    Friend WithEvents tabHtml As TabPage
    Friend WithEvents txtHtml As TextBox
End Class
