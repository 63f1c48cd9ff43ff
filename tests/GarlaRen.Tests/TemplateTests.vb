Imports System.ComponentModel
Imports System.Xml.Serialization
Imports ISH

Public Class TemplateTests
    Inherits HostTest

    ''' <summary>
    ''' Builds the path under AppData where each template is stored as "&lt;name&gt;.xml"; the save,
    ''' delete and rename tests check files through it.
    ''' </summary>
    Private Function TemplateFile(ByVal name As String) As String
        Return IO.Path.Combine(AppData, "Annotations", name & ".xml")
    End Function

    <Fact>
    Public Sub LoadShowsTheSavedTemplatesAndGivesOldFilesTheirHtml()
        ' Only "Raumnummer" starts checked, which matches the single entry the session list
        ' "Annotate_SetActiveAnnotate" is expected to hold at the end of this test.
        Assert.True(Template("Raumnummer").Checked)
        Assert.False(Template("Arbeitsplatz").Checked)
        Dim old As CAnnotationSet = CType(Template("Arbeitsplatz").Tag, CAnnotationSet)
        ' Every annotation value becomes its own centered pre block in the model's font, and the
        ' angle brackets are escaped, so "<AP_NR>" appears as "&lt;AP_NR&gt;".
        Dim pre As String = "<pre style=""text-align:center;font-size:10pt;font-family:" & old.AnnotationModel.Font.Name & ";"">"
        Assert.Equal("<HTML><BODY>" & pre & "&lt;AP_NR&gt;</pre>" & pre & "&lt;NUTZER&gt;</pre></BODY></HTML>", old.HTMLCode)
        Assert.True(Annotate.cmdSaveAnnoSets.Visible AndAlso Annotate.cmdClearAnnos.Visible AndAlso Annotate.lvAnnoSets.LabelEdit)
        Assert.True(Annotate.cmnuPositionEdit.Enabled)
        Assert.NotNull(Priv(Annotate, "m_datasource"))
        Assert.Equal({"Raumnummer"}, CType(SessionService.Get("Annotate_SetActiveAnnotate"), List(Of String)))
    End Sub

    <Fact>
    Public Sub NewTemplateIsCheckedAndActiveAndAnEmptyOrTakenNameGivesItsMessage()
        ' An empty name and then "raumnummer", which differs from the existing "Raumnummer" only
        ' in case, are both rejected, so name comparison here ignores case.
        Annotate.txtAnnoSetName.Text = ""
        Annotate.cmdNewAnnoSet.PerformClick()
        Annotate.txtAnnoSetName.Text = "raumnummer"
        Annotate.cmdNewAnnoSet.PerformClick()
        Assert.Equal({"Name für die Beschriftung muss eingegeben werden!", "Eine Beschriftung mit dem selben Namen existiert bereits!"}, Messages)
        ' Neither rejected attempt adds an item; the list still holds the two loaded templates.
        Assert.Equal(2, Annotate.lvAnnoSets.Items.Count)

        Annotate.txtAnnoSetName.Text = "Türschild"
        Annotate.cmdNewAnnoSet.PerformClick()
        Assert.True(Template("Türschild").Checked)
        Assert.True(CType(Template("Türschild").Tag, CAnnotationSet).Active)
        ' The session list is sorted before comparing because only its contents, not its order,
        ' are asserted.
        Assert.Equal({"Raumnummer", "Türschild"}, CType(SessionService.Get("Annotate_SetActiveAnnotate"), List(Of String)).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub SaveWritesAFilePerTemplateThatLoadsBack()
        ' These changes are made on the live set and are only seen on disk after the save click.
        Dim set1 As CAnnotationSet = CType(Template("Arbeitsplatz").Tag, CAnnotationSet)
        set1.ThemeName = "Büro"
        set1.DrawBorder = True
        set1.AnnotationModel.Annos("Nutzer") = "NUTZER" & vbCrLf & "ABTEILUNG"
        Annotate.cmdSaveAnnoSets.PerformClick()

        Using file As New IO.FileStream(TemplateFile("Arbeitsplatz"), IO.FileMode.Open)
            ' The file is read back with a plain XmlSerializer for CAnnotationSet, so the saved
            ' file must be in that serializer's format.
            Dim loaded As CAnnotationSet = CType(New XmlSerializer(GetType(CAnnotationSet)).Deserialize(file), CAnnotationSet)
            Assert.Equal("Büro", loaded.ThemeName)
            Assert.True(loaded.DrawBorder)
            Assert.Equal(set1.HTMLCode, loaded.HTMLCode)
            ' The keys must come back in their original order, and the two-line value must survive
            ' the round trip with its line break.
            Assert.Equal({"Platz", "Nutzer"}, loaded.AnnotationModel.Annos.Keys)
            Assert.Equal({"AP_NR", "NUTZER" & vbCrLf & "ABTEILUNG"}, loaded.AnnotationModel.Annos.Values)
            ' AligmentPoint was never set, so the expected ErsterPunkt is the value the set has
            ' without being set.
            Assert.Equal(CAnnotationSet.AnnotationAligmentEnum.ErsterPunkt, loaded.AligmentPoint)
        End Using

        ' A template that cannot be saved gives a message.
        Annotate.txtAnnoSetName.Text = "Raum/Flur"
        ' The slash in "Raum/Flur" is meant to make saving fail; Assert.Single below also proves
        ' that creating this template gave no message.
        Annotate.cmdNewAnnoSet.PerformClick()
        Annotate.cmdSaveAnnoSets.PerformClick()
        Assert.StartsWith("Fehler beim speichern der Beschriftungssätze!", Assert.Single(Messages))
    End Sub

    <Fact>
    Public Sub DeleteAsksThenRemovesTheTemplateAndItsFile()
        Template("Arbeitsplatz").Selected = True
        ' With the answer No, the confirmation is shown but nothing is removed, so the count stays
        ' 2.
        MessageAnswer = DialogResult.No
        Annotate.cmdClearAnnos.PerformClick()
        Assert.Equal(2, Annotate.lvAnnoSets.Items.Count)

        MessageAnswer = DialogResult.Yes
        Annotate.cmdClearAnnos.PerformClick()
        ' The confirmation text appears once for each click, whatever the answer.
        Assert.Equal({"Wollen Sie die Beschriftung wirklich löschen?", "Wollen Sie die Beschriftung wirklich löschen?"}, Messages)
        Assert.Equal({"Raumnummer"}, Annotate.lvAnnoSets.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        Assert.False(IO.File.Exists(TemplateFile("Arbeitsplatz")))
    End Sub

    ''' <summary>
    ''' Calls the list view's protected OnAfterLabelEdit through Priv with built event args and
    ''' returns them, so the caller can read CancelEdit after the handler has run.
    ''' </summary>
    Private Function Rename(ByVal item As ListViewItem, ByVal label As String) As LabelEditEventArgs
        Dim e As New LabelEditEventArgs(item.Index, label)
        Priv(Annotate.lvAnnoSets, "OnAfterLabelEdit", e)
        Return e
    End Function

    <Fact>
    Public Sub RenameMovesTheFileAndAnEmptyOrTakenNameKeepsTheOld()
        Dim item As ListViewItem = Template("Arbeitsplatz")
        ' A label of a single space counts as empty, and "raumnummer" clashes with "Raumnummer";
        ' both set CancelEdit and give the same message.
        Assert.True(Rename(item, " ").CancelEdit)
        Assert.True(Rename(item, "raumnummer").CancelEdit)
        Assert.Equal(2, Messages.Count)
        Assert.All(Messages, Sub(m) Assert.Equal("Name darf nicht leer sein, oder ist bereits vorhanden!", m))

        ' An accepted rename updates both Name and AnnotationModel.AnnoSetId and moves the file,
        ' while the other template's file stays in place.
        Assert.False(Rename(item, "Platz").CancelEdit)
        Dim renamed As CAnnotationSet = CType(item.Tag, CAnnotationSet)
        Assert.Equal("Platz", renamed.Name)
        Assert.Equal("Platz", renamed.AnnotationModel.AnnoSetId)
        Assert.False(IO.File.Exists(TemplateFile("Arbeitsplatz")))
        Assert.True(IO.File.Exists(TemplateFile("Platz")))
        Assert.True(IO.File.Exists(TemplateFile("Raumnummer")))
    End Sub

    <Fact>
    Public Sub PropertyGridOffersTheDrawingsThemesLayersAndTypes()
        Template("Arbeitsplatz").Selected = True
        Dim rows As Dictionary(Of String, GridItem) = GridRows(Annotate.prgAnno)
        ' Reads the standard values that a row's type converter offers, passing the grid item
        ' itself as the ITypeDescriptorContext.
        Dim choices = Function(label As String) rows(label).PropertyDescriptor.Converter.GetStandardValues(CType(rows(label), ITypeDescriptorContext)).Cast(Of String)

        Assert.Equal({"Arbeitsplatz", "Büro", "Lager", "Verkehrsfläche"}, choices("Thema"))
        Assert.Equal({"A_ARBEITSPLATZ", "R_ARCHIV", "R_RAUM"}, choices("Ebene"))
        Assert.Equal({"Flächenelement", "Punktelement"}, choices("Typ"))
        Assert.Equal("Punktelement", rows("Typ").Value)
    End Sub

    <Fact>
    Public Sub ColoursBecomeDrawingColoursAndTheFirstSaturationComesFromTheHost()
        Dim set1 As New CAnnotationSet("Neu", CAnnotationSet.ObjectTypeEnum.Area) With {.AnnotationModel = New CAnnotation}
        set1.Alpha = 30
        ' The first assignment of 30 reads back as 80; only the second assignment keeps 30.
        Assert.Equal(80, set1.Alpha)
        set1.Alpha = 30
        Assert.Equal(30, set1.Alpha)
        set1.BorderColor = "#0A80FF"
        set1.Background = "Yellow"
        ' "#0A80FF" is parsed as hex: 0A=10, 80=128, FF=255, with full alpha 255.
        Assert.Equal(Color.FromArgb(255, 10, 128, 255), Priv(set1, "m_BorderColorC"))
        Assert.Equal(Color.Yellow, Priv(set1, "m_BackgroundC"))

        ' The colour dialog starts at the value; OK gives its colour as a name or #RRGGBB, Abbrechen keeps the value.
        Dim editor As New UIColorEditor
        MessageAnswer = DialogResult.OK
        Assert.Equal("#0A80FF", editor.EditValue(Nothing, Nothing, "#0A80FF"))
        Assert.Equal("Yellow", editor.EditValue(Nothing, Nothing, "Yellow"))
        MessageAnswer = DialogResult.Cancel
        Assert.Equal("#123456", editor.EditValue(Nothing, Nothing, "#123456"))
        ' Each of the three EditValue calls opens one dialog, and each dialog is recorded in
        ' Messages.
        Assert.Equal(3, Messages.Count)
    End Sub
End Class

Public Class RestrictedUserTests
    Inherits HostTest

    Public Sub New()
        ' Starts the host with group level 150, which puts the user above the level 100 at which
        ' the editing commands are offered.
        MyBase.New("Host.GroupLevel=150")
    End Sub

    <Fact>
    Public Sub AboveGroupLevel100SavingDeletingRenamingAndPositioningAreNotOffered()
        Assert.False(Annotate.cmdSaveAnnoSets.Visible)
        Assert.False(Annotate.cmdClearAnnos.Visible)
        Assert.False(Annotate.lvAnnoSets.LabelEdit)
        Assert.False(Annotate.cmnuPositionEdit.Enabled)

        ' Selecting element F1 reaches the position commands, and they remain disabled for this
        ' user.
        PlugInLib.PlugInManager.Instance.SelectObjects({Element("F1")})
        Assert.False(Annotate.cmdEditPosXPos.Enabled)
        Assert.False(Annotate.cmdEditPosUnHide.Enabled)
        Assert.False(Annotate.cmdEditPosReset.Enabled)
    End Sub
End Class
