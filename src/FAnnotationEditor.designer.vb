<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FAnnotationEditor
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FAnnotationEditor))
        Me.prgAnno = New ISH.ISH_PropertyGrid()
        Me.cmdPreview = New System.Windows.Forms.Button()
        Me.picPreview = New System.Windows.Forms.PictureBox()
        Me.spl1 = New System.Windows.Forms.SplitContainer()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdClose = New System.Windows.Forms.Button()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spl1.Panel1.SuspendLayout()
        Me.spl1.Panel2.SuspendLayout()
        Me.spl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'prgAnno
        '
        Me.prgAnno.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.prgAnno.HelpVisible = False
        Me.prgAnno.Location = New System.Drawing.Point(0, 33)
        Me.prgAnno.Name = "prgAnno"
        Me.prgAnno.Size = New System.Drawing.Size(239, 273)
        Me.prgAnno.TabIndex = 0
        Me.prgAnno.ToolbarVisible = False
        '
        'cmdPreview
        '
        Me.cmdPreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPreview.Image = CType(resources.GetObject("cmdPreview.Image"), System.Drawing.Image)
        Me.cmdPreview.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdPreview.Location = New System.Drawing.Point(209, 3)
        Me.cmdPreview.Name = "cmdPreview"
        Me.cmdPreview.Size = New System.Drawing.Size(77, 24)
        Me.cmdPreview.TabIndex = 1
        Me.cmdPreview.Text = "Vorschau"
        Me.cmdPreview.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdPreview.UseVisualStyleBackColor = True
        '
        'picPreview
        '
        Me.picPreview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picPreview.BackColor = ISH.ISH_Theming.Theming.CurrentTheme.InfoColor
        Me.picPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picPreview.Location = New System.Drawing.Point(2, 33)
        Me.picPreview.Name = "picPreview"
        Me.picPreview.Size = New System.Drawing.Size(284, 273)
        Me.picPreview.TabIndex = 2
        Me.picPreview.TabStop = False
        '
        'spl1
        '
        Me.spl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.spl1.Location = New System.Drawing.Point(12, 12)
        Me.spl1.Name = "spl1"
        '
        'spl1.Panel1
        '
        Me.spl1.Panel1.Controls.Add(Me.prgAnno)
        Me.spl1.Panel1.Controls.Add(Me.Label1)
        '
        'spl1.Panel2
        '
        Me.spl1.Panel2.Controls.Add(Me.picPreview)
        Me.spl1.Panel2.Controls.Add(Me.cmdPreview)
        Me.spl1.Size = New System.Drawing.Size(529, 306)
        Me.spl1.SplitterDistance = 239
        Me.spl1.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(185, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Eigenschaften der Beschriftung:"
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(460, 324)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(81, 24)
        Me.cmdClose.TabIndex = 4
        Me.cmdClose.Text = "OK"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'FAnnotationEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(553, 360)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.spl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FAnnotationEditor"
        Me.Text = "Beschriftungsvorlage bearbeiten..."
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spl1.Panel1.ResumeLayout(False)
        Me.spl1.Panel1.PerformLayout()
        Me.spl1.Panel2.ResumeLayout(False)
        Me.spl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents prgAnno As System.Windows.Forms.PropertyGrid
    Friend WithEvents cmdPreview As System.Windows.Forms.Button
    Friend WithEvents picPreview As System.Windows.Forms.PictureBox
    Friend WithEvents spl1 As System.Windows.Forms.SplitContainer
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
