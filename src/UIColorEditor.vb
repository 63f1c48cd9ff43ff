' Property-grid editor for a colour kept as a string, either a colour name or a "#RRGGBB" hex
' code. EditValue turns the incoming string into the ColorDialog's starting colour and shows that
' dialog directly rather than through the editor service. It then turns the picked colour back
' into a string: the name for a named colour, otherwise a hex code. Cancelling returns the
' original value unchanged. The nested DummyForm wraps a ColorDialog of its own, shows it from its
' Load handler while hidden, and keeps the dialog result.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design
Imports System.Drawing.Design

Public Class UIColorEditor
    Inherits UITypeEditor

    Private m_Color As Color

    Public Sub New()
    End Sub

    Public Property EditColor() As Color
        Get
            Return m_Color
        End Get
        Set(ByVal value As Color)
            m_Color = value
        End Set
    End Property

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        If Not (context Is Nothing) Then
            Return UITypeEditorEditStyle.Modal
        End If
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim cd As New ColorDialog
        ' CStr of Nothing gives Nothing, which VB's string comparison treats as equal to
        ' String.Empty, so a null value skips parsing.
        Dim Temp As String = CStr(value)
        If Temp <> String.Empty Then
            If Temp.StartsWith("#") Then
                ' For example, "#FF8000" becomes "&H00FF8000", which is 16744448, giving R=FF,
                ' G=80, B=00 with an alpha byte of 0. Non-hex text after "#" makes CInt throw.
                cd.Color = Color.FromArgb(CInt("&H00" & Temp.Replace("#", "")))
            Else
                cd.Color = Color.FromName(Temp)
            End If
        End If

        If cd.ShowDialog() = DialogResult.OK Then
            If cd.Color.IsNamedColor Then
                value = cd.Color.Name
            Else
                ' Hex writes no leading zero, so each channel is padded to two digits, for example
                ' R=5 becomes "05". Alpha is not written.
                Dim t_Rot As String = Hex(cd.Color.R).PadLeft(2, "0"c)
                Dim t_Gruen As String = Hex(cd.Color.G).PadLeft(2, "0"c)
                Dim t_Blau As String = Hex(cd.Color.B).PadLeft(2, "0"c)
                value = "#" & t_Rot & t_Gruen & t_Blau
            End If
        End If
        Return value
    End Function

    Private Class DummyForm
        Inherits Form
        Private pColorDialog As ColorDialog
        Private pResult As DialogResult

        Public Property ColorDialog() As ColorDialog
            Get
                Return (Me.pColorDialog)
            End Get
            Set(ByVal Value As ColorDialog)
                Me.pColorDialog = Value
            End Set
        End Property

        Public ReadOnly Property ColorDialogResult() As DialogResult
            Get
                Return (Me.pResult)
            End Get
        End Property

        Public Sub New()
            MyBase.New()
            Me.pColorDialog = New ColorDialog
            ' The Load handler hides the form, runs the colour dialog modally, stores its result
            ' and closes the form. ShowDialog on a DummyForm therefore returns once a colour is
            ' chosen or cancelled.
            AddHandler Me.Load, AddressOf Me.LoadForm
        End Sub

        Public Sub LoadForm(ByVal sender As Object, ByVal e As EventArgs)
            Me.Visible = False
            Me.pResult = Me.pColorDialog.ShowDialog
            Me.Close()
        End Sub

    End Class

End Class
