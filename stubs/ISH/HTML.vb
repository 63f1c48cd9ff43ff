' Stand-in for the host's HTML renderer (ISH.HTML): it parses the label HTML into a tree of boxes
' and draws the words of each box that holds text on a line of their own, with the box's font
' size, family, weight, style, colour and alignment. Not the real renderer.
Imports System.Text.RegularExpressions

Namespace HTML
    Public Class CssBoxWord
        ''' <summary>The raw text, entities included.</summary>
        Public Property Text As String
        Public Property OwnerBox As CssBox
        Public Property Left As Single
        Public Property Top As Single
        Public Property Right As Single
        Public Property Bottom As Single
        Public Property Width As Single
        Public Property Height As Single
        Public Property Size As SizeF
        Public Property Bounds As RectangleF

        Public Sub New(ByVal text As String, ByVal owner As CssBox)
            Me.Text = text
            OwnerBox = owner
        End Sub
    End Class

    Public Class CssBox
        Public ReadOnly Property Boxes As New List(Of CssBox)
        Public ReadOnly Property Words As New List(Of CssBoxWord)
        ''' <summary>The CSS properties of the box, those of its parents included.</summary>
        Public ReadOnly Property Style As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Public Property TagName As String = ""
        Public Property WordsSizeMeasured As Boolean
        Public Property MaximumSize As SizeF
        Public Property ActualRight As Single
        Public Property ActualBottom As Single
        Private m_Text As String = ""

        ''' <summary>The box's own text; setting it splits the words again.</summary>
        Public Property Text As String
            Get
                Return m_Text
            End Get
            Set(ByVal value As String)
                m_Text = value
                Words.Clear()
                For Each word As String In value.Split({" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                    Words.Add(New CssBoxWord(word, Me))
                Next
            End Set
        End Property

        Public Function Descendants() As IEnumerable(Of CssBox)
            Return Boxes.SelectMany(Function(b) {b}.Concat(b.Descendants))
        End Function
    End Class

    Public Class InitialContainer
        Inherits CssBox
    End Class

    Public Class HtmlRenderer
        Private Shared ReadOnly Token As New Regex("<(?<close>/)?(?<name>[a-zA-Z0-9]+)(?<attrs>[^>]*?)(?<empty>/)?>|(?<text>[^<]+)")
        Private Shared ReadOnly StyleAttribute As New Regex("style\s*=\s*""(?<css>[^""]*)""", RegexOptions.IgnoreCase)
        Private Shared ReadOnly VoidTags As String() = {"br", "img", "hr", "meta"}

        Public Shared Function GetInitialContainer(ByVal g As Graphics, ByVal html As String, ByVal location As PointF, ByVal width As Single) As InitialContainer
            Dim root As New InitialContainer
            Dim open As New Stack(Of CssBox)
            open.Push(root)
            For Each m As Match In Token.Matches(html)
                If m.Groups("text").Success Then
                    If m.Value.Trim <> "" Then open.Peek.Boxes.Add(NewBox(open.Peek, "", "", m.Value))
                ElseIf m.Groups("close").Success Then
                    If open.Any(Function(b) b.TagName.Equals(m.Groups("name").Value, StringComparison.OrdinalIgnoreCase)) Then
                        Do While Not open.Pop.TagName.Equals(m.Groups("name").Value, StringComparison.OrdinalIgnoreCase)
                        Loop
                    End If
                Else
                    Dim box As CssBox = NewBox(open.Peek, m.Groups("name").Value, StyleAttribute.Match(m.Groups("attrs").Value).Groups("css").Value, "")
                    open.Peek.Boxes.Add(box)
                    If Not m.Groups("empty").Success AndAlso Not VoidTags.Contains(box.TagName.ToLower) Then open.Push(box)
                End If
            Next
            Return root
        End Function

        Private Shared Function NewBox(ByVal parent As CssBox, ByVal tag As String, ByVal css As String, ByVal text As String) As CssBox
            Dim box As New CssBox With {.TagName = tag, .Text = text}
            ' Every property of the parent is copied, including ones CSS does not inherit, such as
            ' background-color or border, so a child box also carries them.
            For Each p In parent.Style
                box.Style(p.Key) = p.Value
            Next
            For Each declaration As String In css.Split(";"c).Where(Function(d) d.Contains(":"))
                box.Style(declaration.Split(":"c)(0).Trim) = declaration.Substring(declaration.IndexOf(":"c) + 1).Trim
            Next
            Return box
        End Function

        Private Shared Function FontOf(ByVal box As CssBox) As Font
            Dim value As String = ""
            ' Val reads only the leading number, so "9pt" and "12px" both give that many points,
            ' whereas CSS makes a px three quarters of a pt; em and % sizes are not resolved
            ' against the parent here.
            Dim size As Single = If(box.Style.TryGetValue("font-size", value), CSng(Val(value)), 10)
            Dim style As FontStyle = FontStyle.Regular
            If box.Style.TryGetValue("font-weight", value) AndAlso (value.ToLower = "bold" OrElse Val(value) >= 600) Then style = style Or FontStyle.Bold
            If box.Style.TryGetValue("font-style", value) AndAlso value.ToLower = "italic" Then style = style Or FontStyle.Italic
            Return New Font(If(box.Style.TryGetValue("font-family", value), value.Trim("'"c, """"c), "Arial"), If(size > 0, size, 10), style, GraphicsUnit.Point)
        End Function

        ''' <summary>Draws each box that holds text as one line, aligned within the widest line.</summary>
        Public Shared Sub Render(ByVal g As Graphics, ByVal container As CssBox, ByVal area As RectangleF)
            ' Each box with its own text becomes a separate line, so "a <b>b</b> c" is drawn as
            ' three lines, unlike HTML, which flows inline text together.
            Dim lines = container.Descendants.Where(Function(b) b.Words.Count > 0).Select(Function(b) New With {
                .Box = b, .Font = FontOf(b), .Text = Net.WebUtility.HtmlDecode(String.Join(" ", b.Words.Select(Function(w) w.Text)))}).ToList
            Dim sizes As List(Of SizeF) = lines.Select(Function(l) g.MeasureString(l.Text, l.Font)).ToList
            Dim width As Single = If(sizes.Count = 0, 0, sizes.Max(Function(s) s.Width))
            Dim y As Single = area.Top
            For i As Integer = 0 To lines.Count - 1
                Dim align As String = ""
                lines(i).Box.Style.TryGetValue("text-align", align)
                Dim x As Single = area.Left + If(align?.ToLower = "center", (width - sizes(i).Width) / 2, If(align?.ToLower = "right", width - sizes(i).Width, 0))
                Dim color As String = ""
                Using brush As New SolidBrush(If(lines(i).Box.Style.TryGetValue("color", color), ColorTranslator.FromHtml(color), Drawing.Color.Black))
                    g.DrawString(lines(i).Text, lines(i).Font, brush, x, y)
                End Using
                lines(i).Box.WordsSizeMeasured = True
                y += sizes(i).Height
            Next
            container.ActualRight = area.Left + width
            container.ActualBottom = y
        End Sub
    End Class
End Namespace
