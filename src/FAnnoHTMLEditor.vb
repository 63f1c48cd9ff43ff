' Edits an annotation template as rich text and offers a tree of collected properties that can be
' dragged into the editor as angle-bracket tags. Construction hosts the editor and fills the tree
' from a plug-in query, loading copies HTMLCode into the editor, and OK copies the editor text
' back. Selecting the preview tab clones the template for each graph object, replaces each tag
' with that object's property value, and binds the results to a navigator. Changing the navigator
' position renders and shows the selected preview. The XAML and HTML tabs show the current editor
' text converted to those forms.
Imports ISH.ISH2DEngine
Imports ISH.ISH2DEngine.ISHDocuments
Imports ISH.ISH2DEngine.ISHGraphObjects
Imports ISH.PlugInLib
Imports ISH.XMLStructure
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Public Class FAnnoHTMLEditor
    Public Property AnnotationSet As CAnnotationSet
    Public Property HTMLCode As String
    ''' <summary>
    ''' Property maps returned by the plug-in query, filled in BuildTree and reused by BuildPreviews
    ''' to resolve tag values; the field stays Nothing if the query throws.
    ''' </summary>
    Private m_CollectedData As Dictionary(Of String, Dictionary(Of String, ISH.PropertyValue))
    ''' <summary>
    ''' Holds one preview template per graph object, and only for objects with at least one
    ''' non-empty tag value; SetPicture reads it by navigator position.
    ''' </summary>
    Private m_Annotations As New Dictionary(Of ISHGBase, CAnnotationSet)
    Private WithEvents m_RTEditor As RichTextEditor
    Private m_EnableEvents As Object = True

    Public Sub New()
        InitializeComponent()
        m_RTEditor = New RichTextEditor
        elHostEditor.Child = m_RTEditor
        Call BuildTree()
    End Sub

    Private Sub BuildTree()
        ' Exceptions are swallowed, so a failing query leaves the tree empty or partly filled.
        Try
            m_CollectedData = PlugInManager.Instance.QueryInformation("CollectedData", "GarlaRen.DRARALIODataCollector", "Anno")
            ' Alle Properties aus den Graphobjekten sammeln und die Dopplungen eliminieren
            Dim LCategories = m_CollectedData.Values.SelectMany(
            Function(Props)
                Return Props.Values
            End Function,
            Function(Props, Prop)
                ' Anonymous types with Key fields compare by value, so Distinct merges a property
                ' shared by several objects into one entry. Invisible properties are dropped, and
                ' the rest are sorted by category and then display name before being grouped by
                ' category display name.
                Return New With {Key Prop.Category, Key Prop.CategoryDisplayName, Key Prop.Name, Key Prop.DisplayName, Key Prop.Visible}
            End Function).Where(
                Function(d) d.Visible).OrderBy(
                Function(d) d.Category).ThenBy(
                Function(d) d.DisplayName).Distinct().GroupBy(
                Function(d) d.CategoryDisplayName,
                Function(CategoryDisplayName, d) New With {Key CategoryDisplayName, Key .Properties = d})
            For Each LCat In LCategories.ToList()
                ' Category nodes are keyed by display name so the inner loop can look them up
                ' again; property nodes are keyed by Name, which becomes the tag text when
                ' dragged.
                trvCats.Nodes.Add(LCat.CategoryDisplayName, LCat.CategoryDisplayName)
                For Each LProp In LCat.Properties
                    trvCats.Nodes(LCat.CategoryDisplayName).Nodes.Add(LProp.Name, LProp.DisplayName)
                Next
            Next
        Catch ex As Exception

        End Try

    End Sub
    Private Sub BuildPreviews()
        'rewrites html code to each graphObjects to create annotationsets for each object...
        AnnotationSet.HTMLCode = m_RTEditor.Text

        m_Annotations.Clear()
        ' Initialisation of variables
        Dim LGDoc As ISHGDocument = XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc
        ' Initialize a dictionary for the tags
        Dim LRegexTag As New Regex("\&lt;[a-zA-Z0-9;* ()äöüÄÖÜß_-]+&gt;")
        Dim LDicTags As New Dictionary(Of String, Regex)
        ucAnnotate.GetTags(AnnotationSet.HTMLCode, LRegexTag, LDicTags)

        'creates the structure for rereading
        Dim LAnnotationPropVal = From LBase In LGDoc.GraphObjects.Cast(Of ISHGBase)()
                                 From LTagName In LDicTags.Keys
                                 Select base = LBase, Tag = LTagName, value = ucAnnotate.GetPropValue(LBase, LTagName, m_CollectedData)

        ' The query pairs every graph object with every tag. Grouping by object yields one clone
        ' per object, ordered by RKVId, which fixes the preview order.
        Dim LGroupedAnno = LAnnotationPropVal.GroupBy(
            Function(d) d.base,
            Function(base, g) New With {Key base, Key .Group = g}).OrderBy(Function(d) d.base.RKVId)

        For Each LGroup In LGroupedAnno
            Dim LAnno As CAnnotationSet = AnnotationSet.Clone
            Dim LNotEmpty As Boolean = False
            For Each LTag In LGroup.Group
                ' An object whose tags all resolve to empty strings gets no preview.
                If LTag.value <> String.Empty Then LNotEmpty = True
                Dim Matches = LDicTags(LTag.Tag).Match(LAnno.HTMLCode)
                While Matches.Success
                    ' String.Replace swaps every occurrence of the matched text in the clone, not
                    ' only the one at the match position.
                    LAnno.HTMLCode = LAnno.HTMLCode.Replace(Matches.Value, LTag.value)
                    Matches = Matches.NextMatch()
                End While
            Next
            If LNotEmpty AndAlso Not m_Annotations.ContainsKey(LGroup.base) Then
                m_Annotations.Add(LGroup.base, LAnno)
            End If

        Next
        ' Binding the dictionary resets the navigator list, and its position then drives
        ' SetPicture.
        bndSource.DataSource = m_Annotations


    End Sub

#Region "USER INTERFACE EVENTS"

    Private Sub FAnnoHTMLEditor_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
    End Sub

    Private Sub FAnnoHTMLEditor_Load(sender As Object, e As EventArgs) Handles Me.Load
        m_RTEditor.Text = HTMLCode
        If Not AnnotationSet Is Nothing Then Me.Text = "Beschriftungsvorlage """ & AnnotationSet.Name & """ bearbeiten..."
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        ' Only OK writes the editor text back, so Cancel leaves HTMLCode as it was loaded.
        HTMLCode = m_RTEditor.Text
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub trvCats_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles trvCats.ItemDrag
        If TypeOf e.Item Is TreeNode Then
            Dim LNode As TreeNode = e.Item
            If LNode.Level = 1 Then
                ' A property node drags one tag such as <Name>. A category node drags all its
                ' children's tags, one per line, with the trailing line break trimmed.
                trvCats.DoDragDrop("<" & LNode.Name & ">", DragDropEffects.Copy)
            ElseIf LNode.Level = 0 Then
                Dim LString As String = ""
                For Each ChildNode As TreeNode In LNode.Nodes
                    LString &= "<" & ChildNode.Name & ">" & vbCrLf
                Next
                LString = LString.TrimEnd(vbCrLf.ToCharArray)
                trvCats.DoDragDrop(LString, DragDropEffects.Copy)
            End If
        End If
    End Sub

#End Region

    Private Sub bndSource_PositionChanged(sender As Object, e As EventArgs) Handles bndSource.PositionChanged
        Call SetPicture()
    End Sub

    Private Sub SetPicture()
        ' Keys are picked by position, so the navigator index relies on the key order matching the
        ' order in which BuildPreviews added the previews. Without previews the position is -1.
        If bndSource.Position < 0 Then Return
        Dim LBase = DirectCast(bndSource.DataSource, Dictionary(Of ISHGBase, CAnnotationSet)).Keys(bndSource.Position)
        Dim LAnno As CAnnotationSet = DirectCast(bndSource.DataSource, Dictionary(Of ISHGBase, CAnnotationSet))(LBase)
        ' Each preview is rendered only once, and the picture box graphics are disposed right
        ' after the render.
        If Not LAnno.IsRendered Then
            Using LGraphics As Graphics = Me.picPreview.CreateGraphics
                LAnno.RenderBitmap(LGraphics)
            End Using
        End If
        Me.picPreview.Image = LAnno.Image
        Me.tslRKVID.Text = LBase.RKVId
    End Sub

    Private Sub TabControl1_Selecting(sender As Object, e As TabControlCancelEventArgs) Handles TabControl1.Selecting
        If e.TabPage Is Me.tabPreview Then
            Dim LPos As Integer = bndSource.Position
            ' The position goes to 0 during the rebuild and is then restored, so the navigator
            ' returns to the index the user had selected.
            bndSource.Position = 0
            BuildPreviews()
            bndSource.Position = LPos
        ElseIf e.TabPage Is Me.tabXaml Then
            txtXaml.Text = m_RTEditor.XamlText
        ElseIf e.TabPage Is Me.tabHtml Then
            ' The editor text goes into a clone, so CleanHTMLCode can be shown without changing
            ' the template being edited.
            Dim LAnnoset As CAnnotationSet = AnnotationSet.Clone
            LAnnoset.HTMLCode = m_RTEditor.Text
            txtHtml.Text = LAnnoset.CleanHTMLCode
        End If
    End Sub
End Class
