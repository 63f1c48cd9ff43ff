Namespace XamlToHtmlParser
    '''<summary>
    ''' Turns the XAML of the editor's document into the HTML that CAnnotationSet.CleanHTMLCode
    ''' cleans: &lt;HTML&gt;&lt;BODY&gt;, a P per paragraph with its alignment as WPF names it,
    ''' a SPAN per run with its font size as a bare number, family, weight, style and colour, BR
    ''' per line break, and the text escaped, so that "&lt;RAUM_ID&gt;" stays a placeholder.
    '''</summary>
    Friend Class XamlToHtmlConverter
        Public Shared Function ConvertXamlToHtml(ByVal xaml As String) As String
            Dim html As New Text.StringBuilder("<HTML><BODY>")
            For Each paragraph As XElement In XElement.Parse(xaml).DescendantsAndSelf.Where(Function(e) e.Name.LocalName = "Paragraph")
                html.Append("<P STYLE=""text-align:" & If(Inherited(paragraph, "TextAlignment"), "Left") & ";"">")
                For Each inline As XElement In paragraph.Descendants.Where(Function(e) e.Name.LocalName = "Run" OrElse e.Name.LocalName = "LineBreak")
                    If inline.Name.LocalName = "LineBreak" Then
                        html.Append("<BR />")
                    Else
                        html.Append("<SPAN STYLE=""" & RunStyle(inline) & """>" & inline.Value.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;") & "</SPAN>")
                    End If
                Next
                html.Append("</P>")
            Next
            Return html.Append("</BODY></HTML>").ToString
        End Function

        ''' <summary>The value set on the element or on the nearest parent that sets it.</summary>
        Private Shared Function Inherited(ByVal element As XElement, ByVal name As String) As String
            Return element.AncestorsAndSelf.Select(Function(e) e.Attributes.FirstOrDefault(Function(a) a.Name.LocalName = name)?.Value).FirstOrDefault(Function(v) v IsNot Nothing)
        End Function

        Private Shared Function RunStyle(ByVal run As XElement) As String
            Dim style As String = ""
            Dim size As String = Inherited(run, "FontSize")
            If size IsNot Nothing Then style &= "font-size:" & Val(size).ToString("0.##", Globalization.CultureInfo.InvariantCulture) & ";"
            Dim family As String = Inherited(run, "FontFamily")
            If family IsNot Nothing Then style &= "font-family:" & family & ";"
            Dim weight As String = If(run.Ancestors.Any(Function(e) e.Name.LocalName = "Bold"), "Bold", Inherited(run, "FontWeight"))
            If weight IsNot Nothing Then style &= "font-weight:" & weight & ";"
            Dim fontStyle As String = If(run.Ancestors.Any(Function(e) e.Name.LocalName = "Italic"), "Italic", Inherited(run, "FontStyle"))
            If fontStyle IsNot Nothing Then style &= "font-style:" & fontStyle & ";"
            Dim color As String = Inherited(run, "Foreground")
            If color IsNot Nothing Then style &= "color:" & If(color.StartsWith("#") AndAlso color.Length = 9, "#" & color.Substring(3), color) & ";"
            Return style
        End Function
    End Class
End Namespace
