Namespace XamlToHtmlParser
    '''<summary>
    ''' Turns the HTML of a label template (the editor's P/SPAN form or the pre form of
    ''' CAnnotationSet.GetHTMLFromOld) into FlowDocument XAML: P and pre open paragraphs with their
    ''' alignment, text becomes runs with the font size, family, weight, style and colour that
    ''' apply to it, BR a line break. Entities are decoded into text.
    '''</summary>
    Friend Class HtmlToXamlConverter
        ''' <summary>
        ''' The WPF presentation namespace: every element is made in it so the result parses as a
        ''' FlowDocument with XamlReader.Parse.
        ''' </summary>
        Friend Shared ReadOnly XamlNamespace As XNamespace = "http://schemas.microsoft.com/winfx/2006/xaml/presentation"
        ''' <summary>
        ''' Only these tags open paragraphs; every other tag only carries style to the text inside
        ''' it.
        ''' </summary>
        Private Shared ReadOnly BlockTags As String() = {"p", "pre"}

        Public Shared Function ConvertHtmlToXaml(ByVal html As String) As String
            Dim document As New XElement(XamlNamespace + "FlowDocument")
            Dim paragraph As XElement = Nothing
            Dim openTags As New Stack(Of KeyValuePair(Of String, Dictionary(Of String, String)))
            ' A base entry with no name and no style; closing tag names always start with a
            ' letter, so it is never popped and Peek always has an entry.
            openTags.Push(New KeyValuePair(Of String, Dictionary(Of String, String))("", New Dictionary(Of String, String)))
            Dim lexer As New HtmlLexer(html)

            Do
                Select Case lexer.NextToken()
                    Case HtmlTokenType.EOF
                        Exit Do
                    Case HtmlTokenType.OpeningTagStart
                        Dim tag As String = lexer.Value.ToLower
                        ' Starts from a copy of the innermost open tag's style, so a SPAN inside a
                        ' P with a font size keeps that size unless it sets its own.
                        Dim style As New Dictionary(Of String, String)(openTags.Peek.Value)
                        Dim attribute As String = ""
                        Dim token As HtmlTokenType = lexer.NextToken()
                        ' Reads attributes up to the end of the tag; only an Atom after the name
                        ' style counts, split at ; and at the first :, so style="font-size:12pt;
                        ' color:red" gives font-size 12pt and color red, with later names
                        ' overwriting earlier ones.
                        Do Until token = HtmlTokenType.TagEnd OrElse token = HtmlTokenType.EmptyTagEnd OrElse token = HtmlTokenType.EOF
                            If token = HtmlTokenType.Name Then attribute = lexer.Value.ToLower
                            If token = HtmlTokenType.Atom AndAlso attribute = "style" Then
                                For Each declaration As String In lexer.Value.Split(";"c).Where(Function(d) d.Contains(":"))
                                    style(declaration.Split(":"c)(0).Trim.ToLower) = declaration.Substring(declaration.IndexOf(":"c) + 1).Trim
                                Next
                            End If
                            token = lexer.NextToken()
                        Loop
                        If tag = "br" Then
                            ' BR is handled before the push below, so it never enters the stack,
                            ' even when written as <br>; outside a paragraph it is dropped.
                            paragraph?.Add(New XElement(XamlNamespace + "LineBreak"))
                            Continue Do
                        End If
                        If BlockTags.Contains(tag) Then
                            paragraph = New XElement(XamlNamespace + "Paragraph")
                            ' ProperCase turns center into Center, the name TextAlignment expects.
                            If style.ContainsKey("text-align") Then paragraph.SetAttributeValue("TextAlignment", StrConv(style("text-align"), VbStrConv.ProperCase))
                            document.Add(paragraph)
                        End If
                        ' Only a tag ended by > is pushed; one closed with /> or cut off at the
                        ' end gets no entry, though a self-closing P still opens a paragraph.
                        If token = HtmlTokenType.TagEnd Then openTags.Push(New KeyValuePair(Of String, Dictionary(Of String, String))(tag, style))
                    Case HtmlTokenType.ClosingTagStart
                        Dim tag As String = lexer.Value.ToLower
                        ' Skips any attributes of the closing tag up to its >, or to the end of
                        ' input, where Value is empty.
                        Do
                        Loop Until lexer.NextToken() = HtmlTokenType.TagEnd OrElse lexer.Value = ""
                        ' A closing tag without an open match is ignored; otherwise every tag
                        ' opened after it is popped with it, and closing a block makes the next
                        ' text open a new paragraph.
                        If openTags.Any(Function(t) t.Key = tag) Then
                            Do Until openTags.Pop.Key = tag
                            Loop
                            If BlockTags.Contains(tag) Then paragraph = Nothing
                        End If
                    Case HtmlTokenType.Text
                        If paragraph Is Nothing Then
                            ' Whitespace between blocks is dropped; other text outside a block
                            ' gets a paragraph of its own.
                            If lexer.Value.Trim = "" Then Continue Do
                            paragraph = New XElement(XamlNamespace + "Paragraph")
                            document.Add(paragraph)
                        End If
                        ' The lexer leaves entities raw, so they are decoded here: &lt;RAUM_ID&gt;
                        ' becomes the text <RAUM_ID> of the Run.
                        paragraph.Add(NewRun(Net.WebUtility.HtmlDecode(lexer.Value), openTags.Peek.Value))
                End Select
            Loop
            ' No indentation whitespace is added between the elements.
            Return document.ToString(SaveOptions.DisableFormatting)
        End Function

        Private Shared Function NewRun(ByVal text As String, ByVal style As Dictionary(Of String, String)) As XElement
            Dim run As New XElement(XamlNamespace + "Run", text)
            Dim value As String = ""
            ' Val reads the leading number, so 12pt and 12px both give 12; a size of 0 or one that
            ' is not a number is left out, and the invariant culture writes 10.5 with a dot.
            If style.TryGetValue("font-size", value) AndAlso Val(value) > 0 Then run.SetAttributeValue("FontSize", Val(value).ToString(Globalization.CultureInfo.InvariantCulture))
            ' Quotes around a family name are dropped: 'Arial' becomes Arial.
            If style.TryGetValue("font-family", value) Then run.SetAttributeValue("FontFamily", value.Trim("'"c, """"c))
            If style.TryGetValue("font-weight", value) Then run.SetAttributeValue("FontWeight", StrConv(value, VbStrConv.ProperCase))
            If style.TryGetValue("font-style", value) Then run.SetAttributeValue("FontStyle", StrConv(value, VbStrConv.ProperCase))
            If style.TryGetValue("color", value) Then run.SetAttributeValue("Foreground", value)
            Return run
        End Function
    End Class
End Namespace
