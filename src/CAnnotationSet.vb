' Holds one annotation template, serialized to XML as an AnnotationSet element. The template has
' its target filter (theme, layer, point or area type), an HTML label text, and frame and
' background styling. CAD placement and scaling values are not stored here; they are read from and
' written to the contained CAnnotation model, so AnnotationModel must be assigned before any of
' them is touched. RenderBitmap lays out the HTML through InitialContainer into an in-memory
' metafile once per distinct HTMLCode. DrawAnnotation replays that metafile at a point: rotated,
' sized by font size and area class, aligned, and drawn either opaque or faded. Dispose releases
' the recorded stream.
Imports System
Imports System.Xml.Serialization
Imports System.Drawing
Imports System.ComponentModel

Imports System.Drawing.Drawing2D

Imports ISH.ISHGeometrics
Imports ISH.HTML
Imports System.Drawing.Imaging
Imports ISH.ISH2DEngine
Imports ISH.ISH2DEngine.ISHGraphObjects


''' <summary>
''' The DisplayName, Category, Editor and TypeConverter attributes set how members appear in a
''' property grid. Browsable(False) hides the plumbing members from the grid, and XmlIgnore keeps
''' the forwarding and display-only members out of the serialized form.
''' </summary>
<XmlRoot("AnnotationSet")> _
Public Class CAnnotationSet
    Implements ICloneable, IDisposable

    ''' <summary>
    ''' Matches only digits directly after "font-size:" that no further digit, point, comma, unit
    ''' or percent sign follows, so sizes with a space or a unit are not changed.
    ''' </summary>
    Private Shared FontSizeRegex As Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex("font-size:[0-9]+(?![0-9.,a-zA-Z%])")

    Private m_Name As String
    Private m_ObjectType As ObjectTypeEnum
    Private m_ThemeName As String = "*"
    Private m_Layer As String = "*"
    Private m_Active As Boolean = True
    Private m_DrawOnFrozenLayer As Boolean = False
    Private m_AnnotationModel As CAnnotation

#Region "Rahmen"
    Private m_DrawBorder As Boolean
    Private m_BorderThickness As Single
    Private m_BorderColor As String
    Private m_BorderColorC As Color
#End Region

#Region "Hintergrund"
    Private m_DrawBackground As Boolean
    Private m_Background As String
    Private m_BackgroundC As Color
    ''' <summary>
    ''' Saturation as a percentage, capped at 100 by the Alpha setter; m_Alpha holds the same value
    ''' scaled to 0–255 for the background fill colour.
    ''' </summary>
    Private m_Alpha_Percentage As Integer
    Private m_Alpha As Byte
#End Region


    ''' <summary>
    ''' Set until the first assignment to Alpha, which then takes its value from the host settings
    ''' instead of from the assigned value.
    ''' </summary>
    Private isFirstOpen As Boolean = True

    Private m_HTMLCode As String
    Private m_BasePoint As ISHPoint

    Private m_InitialContainer As InitialContainer
    Private m_Rotate As Boolean
    ''' <summary>
    ''' HTMLCode as it was at the last RenderBitmap call, used as the cache key that decides whether
    ''' a new rendering is needed.
    ''' </summary>
    Private m_HTML As String


    Private m_MetaImage As Imaging.Metafile
    ''' <summary>
    ''' Reference font size for the recorded metafile; DrawAnnotation scales the drawing by fsize
    ''' divided by this value.
    ''' </summary>
    Private m_StartFontSize As Single = 12.0F
    ''' <summary>
    ''' Metafile bytes recorded by RenderBitmap; Nothing means not rendered, and DrawAnnotation then
    ''' draws nothing.
    ''' </summary>
    Private m_Stream As IO.MemoryStream

    Public Sub New()
    End Sub

    Public Sub New(ByVal Name As String, ByVal ObjectType As ObjectTypeEnum)
        m_Name = Name
        m_ObjectType = ObjectType
    End Sub


    ''' <summary>
    ''' Maps a graph object's full type name to the object kind: polylines count as areas, and icons
    ''' and group instances count as points.
    ''' </summary>
    Public Shared Function ObjectTypeFromTypeName(ByVal FullName As String) As CAnnotationSet.ObjectTypeEnum
        Select Case FullName
            Case GetType(ISHGPolyLine).FullName
                Return CAnnotationSet.ObjectTypeEnum.Area
            Case GetType(ISHGIcon).FullName, GetType(ISHGGroupInstance).FullName
                Return CAnnotationSet.ObjectTypeEnum.Point
        End Select
    End Function
    ''' <summary>
    ''' A value starting with "#" is parsed as a hex colour by ColorConverter; any other text is
    ''' looked up as a colour name. An empty value yields the default Color structure.
    ''' </summary>
    Private Function GetColorFromString(ByVal Value As String) As Color
        If Value <> String.Empty Then
            If Value.StartsWith("#") Then
                Dim Converter As ColorConverter = New ColorConverter()
                Return CType(Converter.ConvertFromString(Value), Color)
            Else
                Return Color.FromName(Value)
            End If
        End If
    End Function
    ''' <summary>
    ''' Draws the cached metafile with its anchor at (x, y), rotated by Rotation degrees around that
    ''' point. fsize is the current font size and baseArea selects a scale step. AlphaBlend selects
    ''' the faded style, in which background, border and text are drawn at 40% opacity.
    ''' </summary>
    Public Sub DrawAnnotation(ByVal g As Graphics, ByVal fsize As Single, ByVal x As Single, ByVal y As Single, ByVal Rotation As Double, ByVal AlphaBlend As Boolean, ByVal baseArea As Nullable(Of Double))

        If m_Stream IsNot Nothing Then
            ' Two copies of the transform are made: gtmp gets the rotation, and tmp is put back at
            ' the end so the caller's transform is unchanged after drawing.
            Dim gtmp As Drawing2D.Matrix = g.Transform.Clone
            Dim tmp As Drawing2D.Matrix = g.Transform.Clone

            gtmp.RotateAt(CSng(Rotation), New PointF(x, y))
            g.Transform = gtmp

            Try
                ' Rewinds the stream because each earlier FromStream call left its position at the
                ' end.
                m_Stream.Position = 0

                Dim tImage As Image = Imaging.Metafile.FromStream(m_Stream)

                If m_StartFontSize = 0.0F Then m_StartFontSize = fsize
                ' Example: with the default start size of 12 and fsize 6, pst is 2. A 200 by 80
                ' metafile at scale 1 is then drawn 100 by 40, so the label grows and shrinks with
                ' the font size.
                Dim pst As Single = m_StartFontSize / fsize

                Dim scale As Single = CalcScale(baseArea)

                Dim aw As Single = (tImage.Width * scale) / pst
                Dim ah As Single = (tImage.Height * scale) / pst

                Dim yAnno As Single
                ' The vertical anchor is offset by fsize at the top and bottom. With y = 50, fsize
                ' = 10 and ah = 40: Oben gives 40, Unten gives 20 and Zentriert gives 30.
                Select Case VerticalAlignment
                    Case CAnnotation.VerticalAnnotationAlignment.Oben
                        yAnno = y - fsize
                    Case CAnnotation.VerticalAnnotationAlignment.Unten
                        yAnno = y - ah + fsize
                    Case CAnnotation.VerticalAnnotationAlignment.Zentriert
                        yAnno = y - ah / 2
                End Select

                Dim xAnno As Single
                ' Links starts at x, Rechts ends at x and Zentriert centres the box on x. With x =
                ' 100 and aw = 60 these give 100, 40 and 70.
                Select Case HorizontalAlignment
                    Case CAnnotation.HorizontalAnnotationAlignment.Links
                        xAnno = x
                    Case CAnnotation.HorizontalAnnotationAlignment.Rechts
                        xAnno = x - aw
                    Case CAnnotation.HorizontalAnnotationAlignment.Zentriert
                        xAnno = x - aw / 2
                End Select
                ' Opaque style: the background uses the saturation alpha, the border uses its own
                ' colour, and the image is drawn unchanged.
                If AlphaBlend = False Then


                    If m_DrawBackground Then
                        ' The box is 5 units wider than the scaled image; the border and the image
                        ' use the same widened width so they line up.
                        g.FillRectangle(New SolidBrush(Color.FromArgb(m_Alpha, m_BackgroundC)), xAnno, yAnno, aw + 5, ah)
                    End If
                    If m_DrawBorder Then
                        ' The border rectangle is grown by half the pen width on each side, so the
                        ' stroke lies just outside the background box.
                        g.DrawRectangle(New Pen(New SolidBrush(m_BorderColorC), m_BorderThickness), xAnno - m_BorderThickness / 2, yAnno - m_BorderThickness / 2, aw + 5 + m_BorderThickness, ah + m_BorderThickness)
                    End If

                    g.DrawImage(tImage, xAnno, yAnno, aw + 5, ah)
                Else

                    ' Faded style: the background alpha and the border colour's own alpha are both
                    ' multiplied by 0.4, for example 255 becomes 102.
                    If m_DrawBackground Then
                        g.FillRectangle(New SolidBrush(Color.FromArgb(CType(m_Alpha * 0.4, Integer), m_BackgroundC)), xAnno, yAnno, aw + 5, ah)
                    End If
                    If m_DrawBorder Then
                        g.DrawRectangle(New Pen(New SolidBrush(Color.FromArgb(CType(m_BorderColorC.A * 0.4, Integer), m_BorderColorC)), m_BorderThickness), xAnno - m_BorderThickness / 2, yAnno - m_BorderThickness / 2, aw + 5 + m_BorderThickness, ah + m_BorderThickness)
                    End If

                    Dim cm As New ColorMatrix
                    ' A new ColorMatrix is the identity; setting Matrix33 scales only the alpha
                    ' channel, so the text is drawn at 40% opacity.
                    cm.Matrix33 = 0.4F
                    Dim ia As New ImageAttributes
                    ia.SetColorMatrix(cm)

                    ' The faded image goes through ImageAttributes, which needs a destination
                    ' rectangle, so the position and size are truncated to whole units here.
                    g.DrawImage(tImage, New Rectangle(CType(xAnno, Integer), CType(yAnno, Integer), CType(aw, Integer), CType(ah, Integer)), 0, 0, tImage.Width + 3, tImage.Height, GraphicsUnit.Pixel, ia)

                End If
                tImage.Dispose()
            Catch ex As Exception

            End Try

            ' Restores the original transform even after a swallowed drawing error, because the
            ' Try block ends before this line.
            g.Transform = tmp
        End If
    End Sub

    ''' <summary>
    ''' Picks the scale for an area: the first threshold the area does not exceed decides the step
    ''' factor, checking from low to high. Example: with thresholds 10, 50 and 100, an area of 30
    ''' gives CadScale times CadScaleStepMid. An area above 100, or no area at all, gives plain
    ''' CadScale.
    ''' </summary>
    Private Function CalcScale(ByVal baseArea As Nullable(Of Double)) As Single
        If baseArea IsNot Nothing Then
            Select Case baseArea.Value
                Case Is <= AnnotationModel.CadScaleStepLowArea
                    Return AnnotationModel.CadScale * CadScaleStepLow
                Case Is <= CadScaleStepMidArea
                    Return AnnotationModel.CadScale * CadScaleStepMid
                Case Is <= CadScaleStepHighArea
                    Return AnnotationModel.CadScale * CadScaleStepHigh
            End Select
        End If
        Return AnnotationModel.CadScale

    End Function

    ''' <summary>
    ''' Convenience overload that unpacks the point and forwards to the coordinate version.
    ''' </summary>
    Public Sub DrawAnnotation(ByVal g As Graphics, ByVal fsize As Single, ByVal pt As System.Drawing.PointF, ByVal Rotation As Double, ByVal AlphaBlend As Boolean, ByVal baseArea As Nullable(Of Double))
        DrawAnnotation(g, fsize, pt.X, pt.Y, Rotation, AlphaBlend, baseArea)
    End Sub
    ''' <summary>
    ''' Matches an opening pre tag with only attribute-like text inside it, followed directly by its
    ''' closing tag, which is an empty paragraph left by CleanHTMLCode.
    ''' </summary>
    Private Shared EmptyPre As New System.Text.RegularExpressions.Regex("<pre[a-z0-9A-Z=""-:; ]*></pre>")
    ''' <summary>
    ''' Matches an escaped placeholder of the form "&amp;lt;name&amp;gt;", whose name may contain
    ''' letters, digits, German umlauts, spaces and a few punctuation characters.
    ''' </summary>
    Private Shared TagRegEx As Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex("\&lt;[a-zA-Z0-9;* ()äöüÄÖÜß_-]+&gt;")

    ''' <summary>
    ''' Records the HTML layout held in InitialContainer into an in-memory metafile. g supplies the
    ''' device context the metafile is based on, and HtmlRenderer draws into the metafile's
    ''' Graphics.
    ''' </summary>
    Public Sub RenderBitmap(ByVal g As System.Drawing.Graphics)

        Dim hdc As IntPtr

        Try
            ' Rendering is skipped when HTMLCode has not changed since the last call, so repeated
            ' calls per paint are cheap.
            If m_HTML = HTMLCode Then
                Return
            End If

            m_HTML = HTMLCode

            Dim tm As New IO.MemoryStream()

            ' A Metafile built on a stream needs a reference device context; the HDC borrowed from
            ' g must be released before g can be used again.
            hdc = g.GetHdc()


            Dim tMetaOut As New Metafile(tm, hdc)

            Dim tMetaG As Graphics = Graphics.FromImage(tMetaOut)
            HtmlRenderer.Render(tMetaG, m_InitialContainer, RectangleF.Empty)
            tMetaG.Flush()
            ' The metafile Graphics and the Metafile are disposed before the stream is kept, so
            ' the whole recording is written into tm.
            tMetaG.Dispose()

            tMetaOut.Dispose()

            g.ReleaseHdc(hdc)
            ' The new stream becomes visible to DrawAnnotation and IsRendered only after the
            ' recording has finished.
            m_Stream = tm

        Catch ex As System.Threading.ThreadAbortException
            ' If thread is Aborted
            System.Threading.Thread.ResetAbort()
            ' The cleanup runs only if the HDC was obtained. It releases the HDC and discards the
            ' previous rendering, so IsRendered becomes False.
            If hdc <> IntPtr.Zero Then
                g.ReleaseHdc(hdc)
                If m_Stream IsNot Nothing Then
                    m_Stream.Dispose()
                    m_Stream = Nothing
                End If
            End If
            ' ResetAbort above cancelled the pending abort so the cleanup could run; aborting
            ' again lets the abort continue on this thread.
            Threading.Thread.CurrentThread.Abort()
        Catch ex As Exception
            ' Any other failure gets the same cleanup and is then swallowed, leaving the set
            ' unrendered.
            If hdc <> IntPtr.Zero Then
                g.ReleaseHdc(hdc)
                If m_Stream IsNot Nothing Then
                    m_Stream.Dispose()
                    m_Stream = Nothing
                End If
            End If
        End Try
    End Sub
#Region "Properties"

#Region "Identification"

    ''' <summary>
    ''' Shown read-only in the grid but writable from code and XML.
    ''' </summary>
    <DisplayName("Vorlagenname")> _
<System.ComponentModel.ReadOnly(True)> _
<CategoryAttribute("Vorlage Eigenschaften")> _
<XmlAttribute("Name")> _
Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Public Enum ObjectTypeEnum
        Point
        Area
    End Enum

    <BrowsableAttribute(False)> _
    <XmlElement("ObjectType")> _
    Public Property ObjectType() As ObjectTypeEnum
        Get
            Return m_ObjectType
        End Get
        Set(ByVal Value As ObjectTypeEnum)
            m_ObjectType = Value
        End Set
    End Property

    ''' <summary>
    ''' Grid-facing text form of ObjectType. It shows "Punktelement" or "Flächenelement", and any
    ''' other text assigned to it leaves the type unchanged.
    ''' </summary>
    <DisplayName("Typ")> _
    <CategoryAttribute("Vorlage Eigenschaften")> _
    <TypeConverterAttribute(GetType(ObjectTypeConverter))> _
    <XmlIgnore()> _
    Public Property ObjectTypeEdit() As String
        Get
            Select Case m_ObjectType
                Case ObjectTypeEnum.Point
                    Return "Punktelement"
                Case ObjectTypeEnum.Area
                    Return "Flächenelement"
                Case Else
                    Return ""
            End Select
        End Get
        Set(ByVal Value As String)
            Select Case Value
                Case "Flächenelement"
                    m_ObjectType = ObjectTypeEnum.Area
                Case "Punktelement"
                    m_ObjectType = ObjectTypeEnum.Point
            End Select
        End Set
    End Property


    <DisplayName("Thema")> _
    <CategoryAttribute("Vorlage Eigenschaften")> _
    <TypeConverterAttribute(GetType(ThemeListTypeConverter))> _
    <XmlElement("ThemeName")> _
    Public Property ThemeName() As String
        Get
            Return m_ThemeName
        End Get
        Set(ByVal Value As String)
            m_ThemeName = Value
        End Set
    End Property


    <DisplayName("Zeichnen bei gefrorener Ebene")> _
    <XmlElement("DrawOnFrozenLayer")> _
    <CategoryAttribute("Vorlage Eigenschaften")> _
    Public Property DrawOnFrozenLayer() As Boolean
        Get
            Return m_DrawOnFrozenLayer
        End Get
        Set(ByVal Value As Boolean)
            m_DrawOnFrozenLayer = Value
        End Set
    End Property

    <DisplayName("Ebene")> _
    <CategoryAttribute("Vorlage Eigenschaften")> _
    <TypeConverterAttribute(GetType(LayerListTypeConverter))> _
    <XmlElement("LayerName")> _
    Public Property LayerName() As String
        Get
            Return m_Layer
        End Get
        Set(ByVal Value As String)
            m_Layer = Value
        End Set
    End Property


    <DisplayName("Aktiv")> _
    <CategoryAttribute("Vorlage Eigenschaften")> _
    <System.ComponentModel.ReadOnly(True)> _
    <TypeConverterAttribute(GetType(BooleanConverter))> _
    <XmlAttribute("Active")> _
    Public Property Active() As Boolean
        Get
            Return m_Active
        End Get
        Set(ByVal Value As Boolean)
            m_Active = Value
        End Set
    End Property

    ''' <summary>
    ''' Serialized as a nested element; every CAD property below reads and writes through it, so it
    ''' must not be Nothing when they are used.
    ''' </summary>
    <BrowsableAttribute(False)> _
    <XmlElement("AnnotationModel", GetType(CAnnotation))> _
    Public Property AnnotationModel() As CAnnotation
        Get
            Return m_AnnotationModel
        End Get
        Set(ByVal Value As CAnnotation)
            m_AnnotationModel = Value
        End Set
    End Property
    ''' <summary>
    ''' Exists only to show an editor button in the grid. It always reads "Bearbeiten..." and drops
    ''' assigned values, and the editor changes AnnotationModel itself.
    ''' </summary>
    <DisplayName("Beschriftungsvorlage")> _
    <XmlIgnore()> _
    <CategoryAttribute("Vorlage Eigenschaften")> _
    <Editor(GetType(UIAnnotationEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property AnnotationModelEdit() As String
        Get
            Return "Bearbeiten..."
        End Get
        Set(ByVal Value As String)
        End Set
    End Property


#End Region

#Region "CAD Eigenschaften"
    ''' <summary>
    ''' This and the other CAD properties are XmlIgnore because their values are saved inside the
    ''' AnnotationModel element.
    ''' </summary>
    <DisplayName("Vertikale Ausrichtung")> _
    <XmlIgnore()> _
    <CategoryAttribute("CAD Eigenschaften")> _
    Public Property VerticalAlignment() As CAnnotation.VerticalAnnotationAlignment
        Get
            Return AnnotationModel.VerticalAlignment
        End Get
        Set(ByVal Value As CAnnotation.VerticalAnnotationAlignment)
            AnnotationModel.VerticalAlignment = Value
        End Set
    End Property

    <DisplayName("Horizontale Ausrichtung")> _
    <XmlIgnore()> _
    <CategoryAttribute("CAD Eigenschaften")> _
    Public Property HorizontalAlignment() As CAnnotation.HorizontalAnnotationAlignment
        Get
            Return AnnotationModel.HorizontalAlignment
        End Get
        Set(ByVal Value As CAnnotation.HorizontalAnnotationAlignment)
            AnnotationModel.HorizontalAlignment = Value
        End Set
    End Property

    <DisplayName("Verschiebung X")> _
    <XmlIgnore()> _
    <CategoryAttribute("CAD Eigenschaften")> _
    Public Property OffsetX() As Single
        Get
            Return AnnotationModel.OffsetX
        End Get
        Set(ByVal Value As Single)
            AnnotationModel.OffsetX = Value
        End Set
    End Property

    <DisplayName("Verschiebung Y")> _
    <XmlIgnore()> _
    <CategoryAttribute("CAD Eigenschaften")> _
    Public Property OffsetY() As Single
        Get
            Return AnnotationModel.OffsetY
        End Get
        Set(ByVal Value As Single)
            AnnotationModel.OffsetY = Value
        End Set
    End Property

    <DisplayName("Skalierung")> _
    <XmlIgnore()> _
    <CategoryAttribute("CAD Eigenschaften")> _
    Public Property CadScale() As Double
        Get
            Return AnnotationModel.CadScale
        End Get
        Set(ByVal Value As Double)
            AnnotationModel.CadScale = Value
        End Set
    End Property

    ''' <summary>
    ''' Factor applied to CadScale by CalcScale when the area is at or below CadScaleStepLowArea;
    ''' the Mid and High pairs work the same way with higher thresholds.
    ''' </summary>
    <DisplayName("Skalierung Abstufung klein")> _
  <XmlIgnore()> _
    <CategoryAttribute("CAD Eigenschaften")> _
    Public Property CadScaleStepLow() As Double
        Get
            Return AnnotationModel.CadScaleStepLow
        End Get
        Set(ByVal Value As Double)
            AnnotationModel.CadScaleStepLow = Value
        End Set
    End Property

    <DisplayName("Skalierung Abstufung klein Fläche")> _
<XmlIgnore()> _
   <CategoryAttribute("CAD Eigenschaften")> _
   Public Property CadScaleStepLowArea() As Double
        Get
            Return AnnotationModel.CadScaleStepLowArea
        End Get
        Set(ByVal Value As Double)
            AnnotationModel.CadScaleStepLowArea = Value
        End Set
    End Property

    <DisplayName("Skalierung Abstufung mittel")> _
  <XmlIgnore()> _
    <CategoryAttribute("CAD Eigenschaften")> _
    Public Property CadScaleStepMid() As Double
        Get
            Return AnnotationModel.CadScaleStepMid
        End Get
        Set(ByVal Value As Double)
            AnnotationModel.CadScaleStepMid = Value
        End Set
    End Property
    <DisplayName("Skalierung Abstufung mittel Fläche")> _
<XmlIgnore()> _
   <CategoryAttribute("CAD Eigenschaften")> _
   Public Property CadScaleStepMidArea() As Double
        Get
            Return AnnotationModel.CadScaleStepMidArea
        End Get
        Set(ByVal Value As Double)
            AnnotationModel.CadScaleStepMidArea = Value
        End Set
    End Property

    <DisplayName("Skalierung Abstufung groß")> _
    <XmlIgnore()> _
  <CategoryAttribute("CAD Eigenschaften")> _
  Public Property CadScaleStepHigh() As Double
        Get
            Return AnnotationModel.CadScaleStepHigh
        End Get
        Set(ByVal Value As Double)
            AnnotationModel.CadScaleStepHigh = Value
        End Set
    End Property

    <DisplayName("Skalierung Abstufung groß Fläche")> _
   <XmlIgnore()> _
 <CategoryAttribute("CAD Eigenschaften")> _
 Public Property CadScaleStepHighArea() As Double
        Get
            Return AnnotationModel.CadScaleStepHighArea
        End Get
        Set(ByVal Value As Double)
            AnnotationModel.CadScaleStepHighArea = Value
        End Set
    End Property

    <DisplayName("Cad Texthöhe")> _
    <XmlIgnore()> _
    <CategoryAttribute("CAD Eigenschaften")> _
    Public Property CadFontSize() As Double
        Get
            Return AnnotationModel.CadFontSize
        End Get
        Set(ByVal Value As Double)
            AnnotationModel.CadFontSize = Value
        End Set
    End Property

    Public Enum AnnotationAligmentEnum
        FlaechengrenzenMitte
        Flaechenbeschriftungspunkt
        ErsterPunkt
        RKVDatenbank
    End Enum

    <DisplayName("Ausrichtungpunkt")> _
    <XmlIgnore()> _
    <CategoryAttribute("CAD Eigenschaften")> _
    Public Property AligmentPoint() As AnnotationAligmentEnum
        Get
            ' Converts between the two enums by number, so the member order of this enum must
            ' match CAnnotation.AnnotationAligmentEnum.
            Return CType(AnnotationModel.AligmentPoint, AnnotationAligmentEnum)
        End Get
        Set(ByVal Value As AnnotationAligmentEnum)
            AnnotationModel.AligmentPoint = CType(Value, CAnnotation.AnnotationAligmentEnum)
        End Set
    End Property


#End Region
#Region "Rahmen"
    <DisplayName("Rahmen zeichnen")> _
<CategoryAttribute("Rahmen")> _
<TypeConverterAttribute(GetType(BooleanConverter))> _
    Public Property DrawBorder() As Boolean
        Get
            Return m_DrawBorder
        End Get
        Set(ByVal Value As Boolean)
            m_DrawBorder = Value
        End Set
    End Property

    <DisplayName("Rahmenbreite")> _
<CategoryAttribute("Rahmen")> _
    Public Property BorderThickness() As Single
        Get
            Return m_BorderThickness
        End Get
        Set(ByVal Value As Single)
            m_BorderThickness = Value
        End Set
    End Property

    <DisplayName("Rahmenfarbe")> _
<CategoryAttribute("Rahmen")> _
<Editor(GetType(UIColorEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property BorderColor() As String
        Get
            Return m_BorderColor
        End Get
        Set(ByVal Value As String)
            m_BorderColor = Value
            ' Keeps the parsed colour next to the text so that drawing does not parse the string
            ' again.
            m_BorderColorC = GetColorFromString(Value)
        End Set
    End Property


#End Region
#Region "Hintergrund"
    <DisplayName("Hintergrund drucken")> _
<CategoryAttribute("Hintergrund")> _
<TypeConverterAttribute(GetType(BooleanConverter))> _
    Public Property DrawBackground() As Boolean
        Get
            Return m_DrawBackground
        End Get
        Set(ByVal Value As Boolean)
            m_DrawBackground = Value
        End Set
    End Property

    <DisplayName("Hintergrund")> _
<CategoryAttribute("Hintergrund")> _
    <Editor(GetType(UIColorEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Background() As String
        Get
            Return m_Background
        End Get
        Set(ByVal Value As String)
            m_Background = Value
            m_BackgroundC = GetColorFromString(Value)
        End Set
    End Property

    <DisplayName("Sättigung")> _
<CategoryAttribute("Hintergrund")> _
    Public Property Alpha() As Byte
        Get
            ' Refreshes the 0–255 value from the stored percentage and returns the percentage, so
            ' reading gives back 0–100.
            m_Alpha = (m_Alpha_Percentage / 100) * 255
            Return m_Alpha_Percentage
        End Get
        Set(ByVal Value As Byte)
            ' On the first assignment after construction the assigned value is dropped. The
            ' saturation comes from the host setting "RKVView.Saettigung.Value" instead: it is
            ' capped at 100, becomes 100 when the setting is empty, and becomes 100 when it is
            ' unreadable or fails to convert.
            If isFirstOpen Then
                Try
                    Dim tmp As String
                    tmp = ISH.PropertyService.Get("RKVView.Saettigung.Value")

                    If tmp <> "" Then
                        If CInt(tmp) > 100 Then
                            m_Alpha_Percentage = 100
                        Else
                            m_Alpha_Percentage = CInt(tmp)
                        End If
                    Else
                        tmp = "100"
                        If CInt(tmp) > 100 Then
                            m_Alpha_Percentage = 100
                        Else
                            m_Alpha_Percentage = CInt(tmp)
                        End If
                    End If
                Catch ex As Exception
                    m_Alpha_Percentage = 100


                End Try
                m_Alpha = (m_Alpha_Percentage / 100) * 255
                isFirstOpen = False
                Return
            End If

            ' Later assignments are capped at 100 percent.
            If Value > 100 Then
                Value = 100
            End If
            m_Alpha_Percentage = Value
            ' Example: 40 percent gives 0.4 times 255 = 102 as the fill alpha.
            m_Alpha = (Value / 100) * 255
        End Set
    End Property

#End Region
#End Region

    <Browsable(False)> _
    Public Property HTMLCode() As String
        Get
            Return m_HTMLCode
        End Get
        Set(ByVal Value As String)
            m_HTMLCode = Value
        End Set
    End Property
    <Browsable(False)> _
    <XmlIgnore()> _
    Public ReadOnly Property CleanHTMLCode() As String
        Get
            ' Rewrites the stored HTML for the renderer. The body is wrapped in a borderless table
            ' with a pre block, upper-case tags and attributes are lowered, spans and paragraphs
            ' become pre blocks, and capitalized alignment values are lowered. HTMLCode must be
            ' set before this is read.
            Dim myHtmlCode As String = HTMLCode

            ' nachmodifikation des html-Textes
            myHtmlCode = myHtmlCode.Replace("<HTML><BODY>", "<table border=""0""><tr><td><pre>").Replace("</BODY></HTML>", "</pre></td></tr></table>")

            myHtmlCode = myHtmlCode.Replace("STYLE", "style").Replace("SPAN", "pre").Replace("<P>", "").Replace("</P>", "").Replace("<P ", "<pre ")
            myHtmlCode = myHtmlCode.Replace(":Center", ":center").Replace(":Right", ":right").Replace(":Left", ":left")

            ' $0 is the whole match, so "font-size:12;" becomes "font-size:12pt;", while
            ' "font-size:12px" or "font-size: 12" stay as they are.
            myHtmlCode = FontSizeRegex.Replace(myHtmlCode, "$0pt")


            ' Each pass replaces every copy of the matched empty pre pair with a single closing
            ' tag and searches again, until no empty pair is left.
            Dim Match As Text.RegularExpressions.Match = EmptyPre.Match(myHtmlCode)
            While Match.Success
                myHtmlCode = myHtmlCode.Replace(Match.Value, "</pre>")
                Match = EmptyPre.Match(myHtmlCode)
            End While

            ' Removes spaces inside escaped placeholders, so "&lt;Field Name&gt;" becomes
            ' "&lt;FieldName&gt;".
            Dim m3 As Text.RegularExpressions.Match = TagRegEx.Match(myHtmlCode)
            While m3.Success
                myHtmlCode = myHtmlCode.Replace(m3.Value, m3.Value.Replace(" ", ""))
                m3 = m3.NextMatch
            End While

            Return myHtmlCode

        End Get
    End Property
    <Browsable(False)> _
    Public Property BasePoint() As ISHPoint
        Get
            Return m_BasePoint

        End Get
        Set(ByVal Value As ISHPoint)
            m_BasePoint = Value
        End Set
    End Property


    <Browsable(False)> _
    <XmlIgnore> _
    Public Property InitialContainer() As InitialContainer
        Get
            Return m_InitialContainer
        End Get
        Set(ByVal Value As InitialContainer)
            m_InitialContainer = Value
        End Set
    End Property

    <DisplayName("mit Objekt rotieren")> _
<CategoryAttribute("CAD Eigenschaften")> _
    Public Property Rotate() As Boolean
        Get
            Return m_Rotate

        End Get
        Set(ByVal Value As Boolean)
            m_Rotate = Value
        End Set
    End Property

    <BrowsableAttribute(False)> _
    Public ReadOnly Property IsRendered() As Boolean
        Get
            ' True once RenderBitmap has stored a metafile, and False again after a failed
            ' rendering.
            Return m_Stream IsNot Nothing
        End Get
    End Property

    <BrowsableAttribute(False)> _
    Public ReadOnly Property Image() As Image
        Get
            ' Decodes a new Image from the recorded stream on every read; the caller owns the
            ' result, and RenderBitmap must have succeeded first.
            m_Stream.Position = 0
            Return System.Drawing.Image.FromStream(m_Stream)

        End Get
    End Property

    ''' <summary>
    ''' Builds HTMLCode from the older list of annotation fields. Each field becomes a centred pre
    ''' block with the model font's point size and family, and the field value is wrapped as an
    ''' escaped placeholder inside the "&lt;HTML&gt;&lt;BODY&gt;" frame that CleanHTMLCode expects.
    ''' </summary>
    Public Sub GetHTMLFromOld()
        HTMLCode = "<HTML><BODY>"
        For Each pointer As KeyValuePair(Of String, String) In AnnotationModel.Annos
            HTMLCode += "<pre style=""text-align:center;font-size:" & AnnotationModel.Font.SizeInPoints & "pt;font-family:" + AnnotationModel.Font.Name + ";"">&lt;" + pointer.Value + "&gt;</pre>"
        Next
        HTMLCode = HTMLCode + "</BODY></HTML>"
    End Sub
    ''' <summary>
    ''' Builds a copy through the public properties. The rendered stream and the render cache key
    ''' are not copied, so the copy renders again on its first RenderBitmap call.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim newAnnoationSet As New CAnnotationSet
        ' The model must be assigned first, because the alignment, offset and scale setters that
        ' follow write into it.
        newAnnoationSet.AnnotationModel = CType(Me.AnnotationModel.Clone, CAnnotation)
        newAnnoationSet.VerticalAlignment = VerticalAlignment
        newAnnoationSet.HorizontalAlignment = HorizontalAlignment
        newAnnoationSet.AligmentPoint = AligmentPoint
        newAnnoationSet.AnnotationModelEdit = AnnotationModelEdit
        newAnnoationSet.CadFontSize = CadFontSize
        newAnnoationSet.CadScale = CadScale
        newAnnoationSet.HTMLCode = HTMLCode
        newAnnoationSet.LayerName = LayerName
        newAnnoationSet.Name = Name
        newAnnoationSet.ObjectType = ObjectType
        newAnnoationSet.ObjectTypeEdit = ObjectTypeEdit
        newAnnoationSet.OffsetX = OffsetX
        newAnnoationSet.OffsetY = OffsetY
        newAnnoationSet.ThemeName = ThemeName
        newAnnoationSet.Active = Active
        newAnnoationSet.DrawBorder = DrawBorder
        newAnnoationSet.BorderColor = BorderColor
        newAnnoationSet.BorderThickness = BorderThickness
        newAnnoationSet.DrawBackground = DrawBackground
        newAnnoationSet.Background = Background
        ' The clone takes this set's saturation, not the host setting of a first assignment.
        newAnnoationSet.isFirstOpen = False
        newAnnoationSet.Alpha = Alpha
        ' The container is assigned as it is, so the copy and the original use the same
        ' InitialContainer object.
        newAnnoationSet.InitialContainer = InitialContainer
        newAnnoationSet.Rotate = Rotate
        Return newAnnoationSet
    End Function

#Region "IDisposable Support"
    ''' <summary>
    ''' Set by the first Dispose call so that later calls do nothing.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Only the recorded metafile stream is released; it is disposed once, on an
                ' explicit Dispose.
                If m_Stream IsNot Nothing Then
                    m_Stream.Dispose()
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
