Namespace XamlToHtmlParser
    '''<summary>
    ''' Splits HTML into tokens of HtmlTokenType: tags with their names, attributes (Name,
    ''' EqualSign, Atom), text between tags (raw, entities included) and comments.
    '''</summary>
    Friend Class HtmlLexer
        Private ReadOnly m_Html As String
        Private m_Pos As Integer
        ''' <summary>
        ''' True from a tag's name until its &gt; or /&gt;; while set, whitespace is skipped and
        ''' words become Name or Atom tokens instead of Text.
        ''' </summary>
        Private m_InTag As Boolean
        ''' <summary>
        ''' Set by an EqualSign token and cleared by the next token inside the tag, so only the word
        ''' right after = is an unquoted Atom: width=10 id gives Name, EqualSign, Atom "10", Name
        ''' "id".
        ''' </summary>
        Private m_AfterEqualSign As Boolean

        ''' <summary>The text of the last token: a tag or attribute name, a value or a text.</summary>
        Public Property Value As String

        Public Sub New(ByVal html As String)
            ' Nothing is read as empty input, so the first NextToken already returns EOF.
            m_Html = If(html, "")
        End Sub

        Public Function NextToken() As HtmlTokenType
            If m_InTag Then
                Do While m_Pos < m_Html.Length AndAlso Char.IsWhiteSpace(m_Html(m_Pos))
                    m_Pos += 1
                Loop
            End If
            ' At the end every call returns EOF with an empty Value and moves nothing, so callers
            ' may ask again safely.
            If m_Pos >= m_Html.Length Then Return Token(HtmlTokenType.EOF, "", 0)
            Dim rest As String = m_Html.Substring(m_Pos)

            If m_InTag Then
                Dim afterEqualSign As Boolean = m_AfterEqualSign
                m_AfterEqualSign = False
                If rest.StartsWith("/>") Then
                    m_InTag = False
                    Return Token(HtmlTokenType.EmptyTagEnd, "/>", 2)
                ElseIf rest(0) = ">"c Then
                    m_InTag = False
                    Return Token(HtmlTokenType.TagEnd, ">", 1)
                ElseIf rest(0) = "="c Then
                    m_AfterEqualSign = True
                    Return Token(HtmlTokenType.EqualSign, "=", 1)
                ElseIf rest(0) = """"c OrElse rest(0) = "'"c Then
                    ' A quoted value is the text between its quotes: for "a b"> closing is 4,
                    ' Value is a b and 5 characters are taken; an unclosed quote takes the rest,
                    ' and the Min keeps the position from passing the end.
                    Dim closing As Integer = rest.IndexOf(rest(0), 1)
                    If closing < 0 Then closing = rest.Length
                    Return Token(HtmlTokenType.Atom, rest.Substring(1, closing - 1), Math.Min(closing + 1, rest.Length))
                End If
                Dim word As String = New String(rest.TakeWhile(Function(c) Not Char.IsWhiteSpace(c) AndAlso c <> "="c AndAlso c <> ">"c AndAlso c <> "/"c).ToArray)
                ' Only a / not followed by > stops a word at its first character; it is taken
                ' alone so the position always moves on.
                If word = "" Then word = rest.Substring(0, 1)
                Return Token(If(afterEqualSign, HtmlTokenType.Atom, HtmlTokenType.Name), word, word.Length)
            End If

            If rest.StartsWith("<!--") Then
                Dim closing As Integer = rest.IndexOf("-->")
                ' An unclosed comment takes the rest of the input; a closed one such as <!--x-->
                ' gives closing 5, Value x and an advance of 8.
                If closing < 0 Then closing = rest.Length - 3
                Return Token(HtmlTokenType.Comment, rest.Substring(4, Math.Max(0, closing - 4)), closing + 3)
            End If
            Dim isClosing As Boolean = rest.StartsWith("</")
            Dim nameStart As Integer = If(isClosing, 2, 1)
            ' A tag starts only where < or </ is followed by a letter; "a < b" or "<3" stay text.
            If rest(0) = "<"c AndAlso rest.Length > nameStart AndAlso Char.IsLetter(rest(nameStart)) Then
                Dim name As String = New String(rest.Skip(nameStart).TakeWhile(Function(c) Char.IsLetterOrDigit(c)).ToArray)
                m_InTag = True
                Return Token(If(isClosing, HtmlTokenType.ClosingTagStart, HtmlTokenType.OpeningTagStart), name, nameStart + name.Length)
            End If
            ' The search starts at 1 so that a < which did not start a tag becomes the first
            ' character of the text and the lexer still advances.
            Dim textEnd As Integer = rest.IndexOf("<"c, 1)
            If textEnd < 0 Then textEnd = rest.Length
            Return Token(HtmlTokenType.Text, rest.Substring(0, textEnd), textEnd)
        End Function

        ''' <summary>
        ''' Every token goes through here, which sets Value and advances the position by the
        ''' consumed length.
        ''' </summary>
        Private Function Token(ByVal type As HtmlTokenType, ByVal text As String, ByVal length As Integer) As HtmlTokenType
            Value = text
            m_Pos += length
            Return type
        End Function
    End Class
End Namespace
