Imports GarlaRen.XamlToHtmlParser

Public Class LineEditorTests
    Inherits HostTest

    ''' <summary>
    ''' The base class's dialog timer calls this for each visible modal form. A list editor is
    ''' filled in here instead of being recorded and answered: the first row's value becomes "1.02",
    ''' a row "Nutzung"/"Büro" is added, and OK is pressed. Every other dialog takes the base path.
    ''' </summary>
    Protected Overrides Sub AnswerDialog(ByVal dialog As Form)
        Dim lines As FAnnoListEditor = TryCast(dialog, FAnnoListEditor)
        If lines Is Nothing Then
            MyBase.AnswerDialog(dialog)
            Return
        End If
        ' Column 1 holds the values and column 0 the keys, so row 0, the existing "Raum" line,
        ' keeps its key and gets a new value.
        lines.dgLines.Rows(0).Cells(1).Value = "1.02"
        lines.dgLines.Rows.Add("Nutzung", "Büro")
        lines.cmdOK.PerformClick()
    End Sub

    <Fact>
    Public Sub LinesEditedInTheDialogReachTheAnnotationThePreviewDrawsThemAndClosingRebuilds()
        ' With a single line "Raum" = "1.01", the dialog's edits show up both as a changed value
        ' and as an appended key.
        Dim annotation As New CAnnotation
        annotation.Annos.Add("Raum", "1.01")
        Dim editor As New FAnnotationEditor With {.Annotation = annotation}
        editor.Show()
        Pump()
        ' The row "Zeilen" opens its editor with the grid's editor service. Mono's grid drops a row
        ' whose label is its category's, so another row of the same annotation stands for it.
        Dim row As GridItem = GridRows(editor.prgAnno)("Leertext")
        ' The editor comes from TypeDescriptor for AnnotationModelEdit and is called directly. The
        ' service container wraps the grid row and supplies the grid's IWindowsFormsEditorService,
        ' which the editor uses to show its dialog modally while the dialog timer answers it.
        Dim lines As Drawing.Design.UITypeEditor = CType(System.ComponentModel.TypeDescriptor.GetProperties(annotation)("AnnotationModelEdit").GetEditor(GetType(Drawing.Design.UITypeEditor)), Drawing.Design.UITypeEditor)
        Dim services As New System.ComponentModel.Design.ServiceContainer(CType(row, IServiceProvider))
        services.AddService(GetType(Design.IWindowsFormsEditorService), Priv(editor.prgAnno, "property_grid_view"))
        ' EditValue returns only after the dialog has closed, so the following asserts see the
        ' lines the dialog wrote into Annos.
        lines.EditValue(CType(row, System.ComponentModel.ITypeDescriptorContext), services, annotation.AnnotationModelEdit)
        Assert.Equal({"Raum", "Nutzung"}, annotation.Annos.Keys)
        Assert.Equal({"1.02", "Büro"}, annotation.Annos.Values)

        editor.cmdPreview.PerformClick()
        Using image As New Bitmap(200, 100), g As Graphics = Graphics.FromImage(image)
            g.Clear(Color.White)
            annotation.DrawAnnotation(g, 10, 100, 50, 0)
            ' A band counts as inked when any pixel in rows y0 to y1-1, across the full width, has
            ' a red channel below 128. The white background has 255, so only drawn text qualifies.
            Dim inked = Function(y0 As Integer, y1 As Integer) Enumerable.Range(y0, y1 - y0).Any(Function(y) Enumerable.Range(0, 200).Any(Function(x) image.GetPixel(x, y).R < 128))
            ' One row per line, 12 pixels apart, the first starting at y - fsize.
            Assert.True(inked(40, 52))
            Assert.True(inked(53, 64))
            Assert.False(inked(70, 100))
        End Using

        ' The timer is stopped first so that Enabled afterwards can only come from closing the
        ' editor.
        RebuildTimer.Stop()
        editor.Close()
        Assert.True(RebuildTimer.Enabled)

        ' The clone must carry alignment and style. The style is read back through Font, so
        ' setting FontStyle has to reach the font itself.
        annotation.HorizontalAlignment = CAnnotation.HorizontalAnnotationAlignment.Rechts
        annotation.FontStyle = FontStyle.Bold
        Dim copy As CAnnotation = CType(annotation.Clone, CAnnotation)
        Assert.Equal(CAnnotation.HorizontalAnnotationAlignment.Rechts, copy.HorizontalAlignment)
        Assert.Equal(FontStyle.Bold, copy.Font.Style)
    End Sub
End Class

Public Class XamlHtmlTests
    ''' <summary>
    ''' The two converters are chained, so a string returned unchanged shows that alignment, span
    ''' styles, entities and BR survive both directions.
    ''' </summary>
    Private Shared Function RoundTrip(ByVal html As String) As String
        Return XamlToHtmlConverter.ConvertXamlToHtml(HtmlToXamlConverter.ConvertHtmlToXaml(html))
    End Function

    <Fact>
    Public Sub TemplateHtmlGoesToXamlAndBackInTheFormThatCleanHtmlCodeCleans()
        Dim editorHtml As String = "<HTML><BODY><P STYLE=""text-align:Center;""><SPAN STYLE=""font-size:12;font-weight:Bold;"">&lt;TUERSNR&gt;</SPAN></P>" &
            "<P STYLE=""text-align:Right;""><SPAN STYLE=""font-size:9;font-style:Italic;color:#FF0000;"">&lt;NUTZUNG&gt; &amp; m²</SPAN><BR /></P></BODY></HTML>"
        Assert.Equal(editorHtml, RoundTrip(editorHtml))

        ' An old-style set whose model has one line "Nr" = "RAUM_ID". The expected HTML turns only
        ' the value into a centred placeholder, at size 10 in the model's font. The key does not
        ' appear.
        Dim old As New CAnnotationSet("Alt", CAnnotationSet.ObjectTypeEnum.Area) With {.AnnotationModel = New CAnnotation}
        old.AnnotationModel.Annos.Add("Nr", "RAUM_ID")
        old.GetHTMLFromOld()
        old.HTMLCode = RoundTrip(old.HTMLCode)
        Assert.Equal("<HTML><BODY><P STYLE=""text-align:Center;""><SPAN STYLE=""font-size:10;font-family:" & old.AnnotationModel.Font.Name & ";"">&lt;RAUM_ID&gt;</SPAN></P></BODY></HTML>", old.HTMLCode)
        ' CleanHTMLCode wraps everything in a table cell, turns P and SPAN into nested pre
        ' elements, lowercases the alignment and adds "pt" to the size.
        Assert.Equal("<table border=""0""><tr><td><pre><pre style=""text-align:center;""><pre style=""font-size:10pt;font-family:" & old.AnnotationModel.Font.Name & ";"">&lt;RAUM_ID&gt;</pre></pre></td></tr></table>", old.CleanHTMLCode)

        ' An empty input still yields the HTML/BODY skeleton.
        Assert.Equal("<HTML><BODY></BODY></HTML>", RoundTrip(""))

        ' Only sizes without a unit get one, whether repeated, one the start of another, or already with a unit.
        Dim sizes As New CAnnotationSet With {.HTMLCode = "<HTML><BODY><SPAN STYLE=""font-size:1;"">a</SPAN><SPAN STYLE=""font-size:12;"">b</SPAN><SPAN STYLE=""font-size:12;"">c</SPAN><SPAN STYLE=""font-size:10pt;"">d</SPAN></BODY></HTML>"}
        ' A plain text replace of "font-size:1" would also hit "font-size:12" and
        ' "font-size:10pt". The expected output shows that each value is handled as a whole.
        Assert.Equal("<table border=""0""><tr><td><pre><pre style=""font-size:1pt;"">a</pre><pre style=""font-size:12pt;"">b</pre><pre style=""font-size:12pt;"">c</pre><pre style=""font-size:10pt;"">d</pre></pre></td></tr></table>", sizes.CleanHTMLCode)
    End Sub

    <Fact>
    Public Sub EditorXamlGivesEachRunTheValuesItInherits()
        ' Section gives the defaults, Paragraph overrides the alignment, Run the size, and Bold
        ' adds the weight. Each SPAN must carry the full resulting set. The colour loses its alpha
        ' (#FF000000 becomes #000000), the second paragraph takes Left from the Section, and
        ' LineBreak becomes BR.
        Dim xaml As String = "<Section xmlns=""http://schemas.microsoft.com/winfx/2006/xaml/presentation"" xml:space=""preserve"" TextAlignment=""Left"" FontFamily=""Segoe UI"" FontSize=""12"" Foreground=""#FF000000"">" &
            "<Paragraph TextAlignment=""Right""><Run FontSize=""14.5"">&lt;RAUM_ID&gt;</Run><LineBreak /><Bold><Run>x</Run></Bold></Paragraph><Paragraph><Run>y</Run></Paragraph></Section>"
        Assert.Equal("<HTML><BODY><P STYLE=""text-align:Right;""><SPAN STYLE=""font-size:14.5;font-family:Segoe UI;color:#000000;"">&lt;RAUM_ID&gt;</SPAN><BR />" &
                     "<SPAN STYLE=""font-size:12;font-family:Segoe UI;font-weight:Bold;color:#000000;"">x</SPAN></P>" &
                     "<P STYLE=""text-align:Left;""><SPAN STYLE=""font-size:12;font-family:Segoe UI;color:#000000;"">y</SPAN></P></BODY></HTML>", XamlToHtmlConverter.ConvertXamlToHtml(xaml))
    End Sub
End Class
