Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Markup

''' <summary>
''' The WPF rich-text editor of FAnnoHTMLEditor: a tool bar for bold, italic, alignment and font
''' size over a RichTextBox that takes typed text and the tree's dropped &lt;NAME&gt; strings.
''' Text gets and sets the document as template HTML, XamlText gives its XAML.
''' </summary>
Public Class RichTextEditor
    Inherits UserControl

    Private ReadOnly m_Box As New RichTextBox With {.AcceptsTab = True, .AllowDrop = True}

    Public Sub New()
        Dim bar As New ToolBar
        bar.Items.Add(CommandButton("F", EditingCommands.ToggleBold))
        bar.Items.Add(CommandButton("K", EditingCommands.ToggleItalic))
        bar.Items.Add(CommandButton("Links", EditingCommands.AlignLeft))
        bar.Items.Add(CommandButton("Mitte", EditingCommands.AlignCenter))
        bar.Items.Add(CommandButton("Rechts", EditingCommands.AlignRight))
        bar.Items.Add(CommandButton("A+", EditingCommands.IncreaseFontSize))
        bar.Items.Add(CommandButton("A-", EditingCommands.DecreaseFontSize))
        Dim panel As New DockPanel
        DockPanel.SetDock(bar, Dock.Top)
        panel.Children.Add(bar)
        panel.Children.Add(m_Box)
        Content = panel
    End Sub

    Private Function CommandButton(ByVal caption As String, ByVal command As System.Windows.Input.RoutedUICommand) As Button
        Return New Button With {.Content = caption, .Command = command, .CommandTarget = m_Box}
    End Function

    ''' <summary>The document as template HTML; setting it shows the HTML.</summary>
    Public Property Text() As String
        Get
            Return XamlToHtmlParser.XamlToHtmlConverter.ConvertXamlToHtml(XamlText)
        End Get
        Set(ByVal value As String)
            m_Box.Document = CType(XamlReader.Parse(XamlToHtmlParser.HtmlToXamlConverter.ConvertHtmlToXaml(value)), FlowDocument)
        End Set
    End Property

    ''' <summary>The document as XAML, as the RichTextBox saves it.</summary>
    Public ReadOnly Property XamlText() As String
        Get
            Using stream As New IO.MemoryStream
                Dim range As New TextRange(m_Box.Document.ContentStart, m_Box.Document.ContentEnd)
                range.Save(stream, System.Windows.DataFormats.Xaml)
                Return System.Text.Encoding.UTF8.GetString(stream.ToArray)
            End Using
        End Get
    End Property
End Class
