Namespace XamlToHtmlParser
    '''<summary>
    ''' Token classification type.
    '''</summary>
    Friend Enum HtmlTokenType
        ''' <summary>
        ''' Opened tag, e.g. &lt;tag ...
        ''' </summary>
        OpeningTagStart

        ''' <summary>
        ''' Closing tag with name, e.g. &lt;/tag ...
        ''' </summary>
        ClosingTagStart

        ''' <summary>
        ''' Tag end &gt; sign.</summary>
        TagEnd

        ''' <summary>
        ''' Leaf &gt; sign.</summary>
        EmptyTagEnd

        ''' <summary>
        ''' = sign.</summary>
        EqualSign

        ''' <summary>
        ''' Tag or attribute name.</summary>
        Name

        ''' <summary>
        ''' Attribute value.</summary>
        Atom

        ''' <summary>
        ''' Text between tags.</summary>
        Text

        ''' <summary>
        ''' Markup comment &lt;!-- ... --&gt;.
        ''' </summary>
        Comment

        ''' <summary>
        ''' End of input reached.</summary>
        EOF
    End Enum
End Namespace
