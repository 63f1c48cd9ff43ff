' Holds a set of named annotation lines together with their layout and CAD settings, saves them to
' XML and draws them onto a Graphics surface; a second class orders objects by one named property.
' CAnnotation keeps its lines in a key/value dictionary that XML stores as one Base64 attribute,
' while the font is stored only through its family and style. DrawAnnotation reads that dictionary
' in its enumeration order, rotates the surface about the anchor point, stacks each entry's lines
' downwards and then puts the caller's transform back. Clone builds a fresh instance with its own
' copy of the lines. ClassComparer reads the chosen property by reflection for each compared pair
' and turns a late-bound comparison into -1, 0 or 1.
Imports System.Drawing.Drawing2D
Imports System.Text
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' XmlSerializer writes instances under the root element HTMLAnnotation; members marked XmlIgnore
''' (ParentObjectId, Font, Annos, AnnotationModelEdit) are left out, and the lines travel through
''' AnnosXMLSerialize instead.
''' </summary>
<XmlRoot("HTMLAnnotation")> _
Public Class CAnnotation
  Implements ICloneable
  ''' <summary>
  ''' XmlSerializer writes values of these enums by their member names, so renaming a member changes
  ''' what saved XML must contain to load.
  ''' </summary>
  Public Enum AnnotationAligmentEnum
    FlaechengrenzenMitte
    Flaechenbeschriftungspunkt
    ErsterPunkt
    RKVDatenbank
  End Enum
  Public Enum VerticalAnnotationAlignment
    Oben
    Zentriert
    Unten
  End Enum

  Public Enum HorizontalAnnotationAlignment
    Links
    Zentriert
    Rechts
  End Enum

  ''' <summary>
  ''' Default CAD text height, written as the CadFontSize attribute; DrawAnnotation takes its size
  ''' from its fsize argument, not from this value.
  ''' </summary>
  Private m_CadFontSize As Double = 0.3

  Private m_AnnoAligmentPoint As AnnotationAligmentEnum = AnnotationAligmentEnum.Flaechenbeschriftungspunkt

  ''' <summary>
  ''' Key is the line's name and value its text, which may hold several lines separated by CR or
  ''' CRLF; the enumeration order of this dictionary decides both drawing order and serialized
  ''' order.
  ''' </summary>
  Private m_Annos As New Dictionary(Of String, String)

  Private m_ParentObjectId As String
  Private m_AnnoSetId As String

  Private m_CadScale As Double = 1
  ''' <summary>
  ''' Default for ReplaceText, written as the ReplaceText element.
  ''' </summary>
  Private m_RepalceText As String = "**ND**"

  ''' <summary>
  ''' The six step values default to 0; they are written as XML attributes and copied by Clone.
  ''' </summary>
  Private m_CadScaleStepLow As Double
  Private m_CadScaleStepLowArea As Double
  Private m_CadScaleStepMid As Double
  Private m_CadScaleStepMidArea As Double
  Private m_CadScaleStepHigh As Double
  Private m_CadScaleStepHighArea As Double

  ''' <summary>
  ''' One PointF backs both OffsetX and OffsetY; because PointF is a structure held in a field, the
  ''' setters change its X or Y in place.
  ''' </summary>
  Private m_Offset As PointF = New PointF(0, 0)
  ''' <summary>
  ''' Default font; XML keeps only its family and style, so after loading, the font is rebuilt at
  ''' size 10.
  ''' </summary>
  Private m_Font As System.Drawing.Font = New System.Drawing.Font("Arial", 10, FontStyle.Regular)

  Private m_ShowNames As Boolean = True
  Private m_VerticalAlignment As VerticalAnnotationAlignment = VerticalAnnotationAlignment.Zentriert
  Private m_HorizontalAlignment As HorizontalAnnotationAlignment = HorizontalAnnotationAlignment.Zentriert

  <DisplayName("Leertext"), Category("Darstellung"), XmlElement("ReplaceText")> _
  Public Property ReplaceText As String
    Get
      Return m_RepalceText
    End Get
    Set(value As String)
      m_RepalceText = value
    End Set
  End Property


  ''' <summary>
  ''' Neither written to XML nor shown in the property grid, so it has to be set again after an
  ''' instance is loaded or cloned.
  ''' </summary>
  <Browsable(False), XmlIgnore()> _
  Public Property ParentObjectId As String
    Get
      Return m_ParentObjectId
    End Get
    Set(value As String)
      m_ParentObjectId = value
    End Set
  End Property

  ''' <summary>
  ''' die ID der Anno im xml
  ''' </summary>
  <Browsable(False), XmlAttribute("AnnoSetId")> _
  Public Property AnnoSetId As String
    Get
      Return m_AnnoSetId
    End Get
    Set(value As String)
      m_AnnoSetId = value
    End Set
  End Property

  <DisplayName("Vertikale Ausrichtung"), Category("CAD Eigenschaften"), XmlElement("VerticalAlignment")> _
  Public Property VerticalAlignment As VerticalAnnotationAlignment
    Get
      Return m_VerticalAlignment
    End Get
    Set(value As VerticalAnnotationAlignment)
      m_VerticalAlignment = value
    End Set
  End Property

  <DisplayName("Horizontale Ausrichtung"), Category("CAD Eigenschaften"), XmlElement("HorizontalAlignment")> _
  Public Property HorizontalAlignment As HorizontalAnnotationAlignment
    Get
      Return m_HorizontalAlignment
    End Get
    Set(value As HorizontalAnnotationAlignment)
      m_HorizontalAlignment = value
    End Set
  End Property

  ''' <summary>
  ''' The offsets are stored and serialized as OffX and OffY; DrawAnnotation does not read them.
  ''' </summary>
  <DisplayName("Verschiebung X"), Category("CAD Eigenschaften"), XmlElement("OffX")> _
  Public Property OffsetX As Single
    Get
      Return m_Offset.X
    End Get
    Set(value As Single)
      m_Offset.X = value
    End Set
  End Property

  <DisplayName("Verschiebung Y"), Category("CAD Eigenschaften"), XmlElement("OffY")> _
  Public Property OffsetY As Single
    Get
      Return m_Offset.Y
    End Get
    Set(value As Single)
      m_Offset.Y = value
    End Set
  End Property

  ''' <summary>
  ''' Cad Scale, default=1
  ''' </summary>
  <DisplayName("Skalierung"), Category("CAD Eigenschaften"), XmlAttribute("Scale")> _
  Public Property CadScale As Double
    Get
      Return m_CadScale
    End Get
    Set(value As Double)
      m_CadScale = value
    End Set
  End Property
  <DisplayName("Cad Texthöhe"), Category("CAD Eigenschaften"), XmlAttribute("CadFontSize")> _
  Public Property CadFontSize As Double
    Get
      Return m_CadFontSize
    End Get
    Set(value As Double)
      m_CadFontSize = value
    End Set
  End Property

  <DisplayName("Skalierung Abstufung klein"), Category("CAD Eigenschaften"), XmlAttribute("CadScaleStepLow")> _
  Public Property CadScaleStepLow As Double
    Get
      Return m_CadScaleStepLow
    End Get
    Set(value As Double)
      m_CadScaleStepLow = value
    End Set
  End Property

  <DisplayName("Skalierung Abstufung klein Fläche"), Category("CAD Eigenschaften"), XmlAttribute("CadScaleStepLowArea")> _
  Public Property CadScaleStepLowArea As Double
    Get
      Return m_CadScaleStepLowArea
    End Get
    Set(value As Double)
      m_CadScaleStepLowArea = value
    End Set
  End Property
  <DisplayName("Skalierung Abstufung mittel"), Category("CAD Eigenschaften"), XmlAttribute("CadScaleStepMid")> _
  Public Property CadScaleStepMid As Double
    Get
      Return m_CadScaleStepMid
    End Get
    Set(value As Double)
      m_CadScaleStepMid = value
    End Set
  End Property

  <DisplayName("Skalierung Abstufung mittel Fläche"), Category("CAD Eigenschaften"), XmlAttribute("CadScaleStepMidArea")> _
  Public Property CadScaleStepMidArea As Double
    Get
      Return m_CadScaleStepMidArea
    End Get
    Set(value As Double)
      m_CadScaleStepMidArea = value
    End Set
  End Property

  <DisplayName("Skalierung Abstufung groß"), Category("CAD Eigenschaften"), XmlAttribute("CadScaleStepHigh")> _
  Public Property CadScaleStepHigh As Double
    Get
      Return m_CadScaleStepHigh
    End Get
    Set(value As Double)
      m_CadScaleStepHigh = value
    End Set
  End Property

  <DisplayName("Skalierung Abstufung groß Fläche"), Category("CAD Eigenschaften"), XmlAttribute("CadScaleStepHighArea")> _
  Public Property CadScaleStepHighArea As Double
    Get
      Return m_CadScaleStepHighArea
    End Get
    Set(value As Double)
      m_CadScaleStepHighArea = value
    End Set
  End Property


  <DisplayName("Ausrichtungpunkt"), Category("CAD Eigenschaften"), XmlElement("AligmentPoint")> _
  Public Property AligmentPoint As AnnotationAligmentEnum
    Get
      Return m_AnnoAligmentPoint
    End Get
    Set(value As AnnotationAligmentEnum)
      m_AnnoAligmentPoint = value
    End Set
  End Property

  ''' <summary>
  ''' Not serialized itself; FontFamily and FontStyle carry it through XML.
  ''' </summary>
  <DisplayName("Schriftart"), Category("Darstellung"), XmlIgnore()> _
  Public Property Font As Font
    Get
      Return m_Font
    End Get
    Set(value As Font)
      m_Font = value
    End Set
  End Property

  ''' <summary>
  ''' Setting the family builds a new Font at size 10 that keeps the current style, so any other
  ''' size held before is lost.
  ''' </summary>
  <Browsable(False)> _
  Public Property FontFamily As String
    Get
      Return m_Font.FontFamily.Name
    End Get
    Set(value As String)
      m_Font = New Font(value, 10, m_Font.Style)
    End Set
  End Property

  ''' <summary>
  ''' Rebuilds the Font at size 10 with the current family. Both this and FontFamily are hidden from
  ''' the property grid but, lacking XmlIgnore, are written to XML.
  ''' </summary>
  <Browsable(False)> _
  Public Property FontStyle As FontStyle
    Get
      Return m_Font.Style
    End Get
    Set(value As FontStyle)
      m_Font = New System.Drawing.Font(m_Font.FontFamily.Name, 10, value)
    End Set
  End Property

  <DisplayName("Namen anzeigen"), Category("Darstellung")> _
  Public Property ShowNames As Boolean
    Get
      Return m_ShowNames
    End Get
    Set(value As Boolean)
      m_ShowNames = value
    End Set
  End Property

  ''' <summary>
  ''' Returns the live dictionary, so a caller that changes it changes this annotation; hidden from
  ''' XML, where AnnosXMLSerialize stands in.
  ''' </summary>
  <Browsable(False), XmlIgnore()> _
  Public Property Annos As Dictionary(Of String, String)
    Get
      Return m_Annos
    End Get
    Set(value As Dictionary(Of String, String))
      m_Annos = value
    End Set
  End Property

  ''' <summary>
  ''' The getter always returns the fixed label and the setter discards its input; the Editor
  ''' attribute attaches GarlaRen.UIAnnoListEditor to this row in the property grid.
  ''' </summary>
  <DisplayName("Zeilen"), Category("Zeilen"), XmlIgnore()> _
  <EditorAttribute(GetType(GarlaRen.UIAnnoListEditor), GetType(System.Drawing.Design.UITypeEditor))> _
  Public Property AnnotationModelEdit() As String
    Get
      Return "Bearbeiten..."
    End Get
    Set(ByVal val As String)
    End Set
  End Property

  ''' <summary>
  ''' XML Serialization der AnnoValues
  ''' </summary>
  <XmlAttribute("AnnosBase64"), Browsable(False)>
  Public Property AnnosXMLSerialize As String
    Get
      ' Each entry is written as key, STX, value, CR, and the whole string is stored as UTF-8
      ' Base64. A key that contains STX or CR, or a value that contains STX, would be split
      ' differently when read back.
      Dim RetVal As String = ""
      ' Example: A→"1" and B→"x, CR, y" give A, STX, 1, CR, B, STX, x, CR, y, CR before encoding;
      ' an empty dictionary gives an empty string and so an empty Base64 result.
      For Each key As String In m_Annos.Keys
        RetVal &= key & vbStx & m_Annos(key) & vbCr
      Next
      Return Convert.ToBase64String(Encoding.UTF8.GetBytes(RetVal))
    End Get
    Set(value As String)
      ' Entries are added to whatever the dictionary already holds rather than replacing it. A
      ' null value makes Convert.FromBase64String throw, and that exception is not caught here.
      Dim AnnoDecodedString As String = Encoding.UTF8.GetString(Convert.FromBase64String(value))
      Dim AnnoLines() As String = AnnoDecodedString.Split(vbCr)
      Dim lastKey As String = Nothing
      ' The piece after the trailing CR belongs to no entry.
      For Each line As String In AnnoLines.Take(AnnoLines.Length - 1)
        Try
          ' Tracing the example above, the pieces are "A STX 1", "B STX x", "y" and an empty tail:
          ' A gets "1", B gets "x", and "y" is then joined back to give "x, CR, y".
          If Not line.Contains(vbStx) Then
            ' A piece without STX is a further line of the value before it, which held a CR.
            If lastKey IsNot Nothing Then m_Annos(lastKey) &= vbCr & line
          ElseIf line.Replace(vbStx, "") <> String.Empty Then
            ' A piece made only of STX is skipped. A duplicate key throws in Add below, and its
            ' further lines are dropped with it.
            lastKey = Nothing
            ' Only the text between the first and second STX becomes the value; anything after a
            ' second STX is dropped.
            Dim key As String = line.Split(vbStx)(0)
            Dim annoValue As String = line.Split(vbStx)(1)
            m_Annos.Add(key, annoValue)
            lastKey = key
          End If
        Catch ex As Exception
        End Try
      Next
    End Set
  End Property

  ''' <summary>
  ''' Draws the lines with the first row's top fsize above y and each later row 1.2 × fsize lower,
  ''' in a frame rotated by Rotation degrees around (x, y). Single-line entries are centred on x; a
  ''' multi-line entry with ShowNames has its "key: " label end at x and its value lines start at x,
  ''' otherwise its lines are centred. Example with fsize 10 and y 100: rows at 90, 102, 114.
  ''' Entries A="1", B="p, CR, q", C="" take rows 0, 1–2 and none, so a following entry lands on row
  ''' 3.
  ''' </summary>
  Public Sub DrawAnnotation(g As Graphics, fsize As Single, x As Single, y As Single, Rotation As Double)
    ' One clone is rotated and installed, the other keeps the caller's transform to be put back at
    ' the end; Matrix.RotateAt takes the angle in degrees.
    Dim rot As Matrix = g.Transform.Clone
    Dim rot_old As Matrix = g.Transform.Clone
    rot.RotateAt(CSng(Rotation), New PointF(x, y))
    g.Transform = rot
    ' Only family and style come from Font; the size is always the fsize argument.
    Dim drawFont As Font = New Drawing.Font(Font.FontFamily.Name, fsize, Font.Style)
    Dim drawFontBold As Font = New Drawing.Font(Font.FontFamily.Name, fsize, FontStyle.Bold)
    Dim drawFontCurrent As Font
    Dim drawBrush As Brush = Brushes.Black
    Dim lineCount As Integer = 0
    For Each key As String In m_Annos.Keys
      ' CRLF is first reduced to CR so one split on CR handles both endings, and empty pieces are
      ' dropped: "x, CR, CR, y" gives two lines, and an empty or all-CR value gives none.
      Dim annoText As String() = m_Annos(key).Replace(vbCrLf, vbCr).Split(New Char() {CChar(vbCr)}, StringSplitOptions.RemoveEmptyEntries)
      drawFontCurrent = drawFont
      drawBrush = Brushes.Black
      If annoText.Length = 1 Then
        'Einzeiliger Text
        Dim displayText As String = CStr(IIf(ShowNames, key & ": ", "") & m_Annos(key))
        If displayText = String.Empty Then
          lineCount -= 1
        Else
          Dim sizeCur As SizeF = g.MeasureString(displayText, drawFontCurrent, 1000, System.Drawing.StringFormat.GenericDefault)
          ' Half the measured width is subtracted so the text is centred on x.
          g.DrawString(displayText, drawFontCurrent, drawBrush, (x - sizeCur.Width / 2), y - fsize + (lineCount * fsize * 1.2))
        End If
      ElseIf annoText.Length > 1 Then
        Dim sizeCur As SizeF = New SizeF(0, 0)
        If ShowNames Then
          sizeCur = g.MeasureString(key & ": ", drawFontCurrent, 1000, System.Drawing.StringFormat.GenericDefault)
          ' Subtracting the full width right-aligns the label so it ends at x, on the row of the
          ' first value line.
          g.DrawString(key & ": ", drawFontCurrent, drawBrush, x - sizeCur.Width, y - fsize + (lineCount * fsize * 1.2))
        End If
        For j As Integer = 0 To annoText.Length - 1
          Dim sizeValue As SizeF = New SizeF(0, 0)
          ' With names shown sizeValue stays zero, so each value line starts at x, right of the
          ' label; without names each line is centred on x.
          If Not ShowNames Then
            sizeValue = g.MeasureString(annoText(j), drawFontCurrent, 1000, System.Drawing.StringFormat.GenericDefault)
          End If
          g.DrawString(annoText(j), drawFontCurrent, drawBrush, (x - sizeValue.Width / 2), y - fsize + (lineCount * fsize * 1.2))
          lineCount += 1
        Next
        ' Takes back the loop's last increment because the shared increment at the end of the
        ' entry adds it again, so a two-line entry advances lineCount by exactly 2.
        lineCount -= 1
      Else
        ' An entry with no lines cancels the shared increment below and so takes no row.
        lineCount -= 1
      End If
      lineCount += 1
    Next

    ' The caller's own transform is put back before the matrices and fonts created here are
    ' disposed, so later drawing on g is not rotated.
    g.Transform = rot_old
    drawFont.Dispose()
    drawFontBold.Dispose()
    rot.Dispose()
    rot_old.Dispose()
  End Sub

  Public Sub DrawAnnotation(g As Graphics, fsize As Single, pt As PointF, Rotation As Double)
    DrawAnnotation(g, fsize, pt.X, pt.Y, Rotation)
  End Sub

  Public Function Clone() As Object Implements System.ICloneable.Clone
    ' Annos is copied into a new dictionary, so edits to the clone's lines do not reach this
    ' instance. ParentObjectId is not copied; the clone keeps its default for it.
    Dim retvalue As CAnnotation = New CAnnotation
    Dim AnnoClone As Dictionary(Of String, String) = New Dictionary(Of String, String)
    For Each key As String In Me.Annos.Keys
      AnnoClone.Add(key.Clone, Me.Annos(key).Clone)
    Next
    retvalue.Annos = AnnoClone
    retvalue.VerticalAlignment = Me.VerticalAlignment
    retvalue.HorizontalAlignment = Me.HorizontalAlignment
    ' Font is assigned by reference, so the clone and this instance share the same Font object.
    retvalue.Font = Me.Font


    retvalue.CadScale = Me.CadScale
    retvalue.CadFontSize = Me.CadFontSize
    retvalue.OffsetX = Me.OffsetX
    retvalue.OffsetY = Me.OffsetY
    retvalue.AnnoSetId = Me.AnnoSetId
    retvalue.AligmentPoint = Me.AligmentPoint
    retvalue.ReplaceText = Me.ReplaceText
    retvalue.ShowNames = Me.ShowNames
    retvalue.CadScaleStepHigh = Me.CadScaleStepHigh
    retvalue.CadScaleStepHighArea = Me.CadScaleStepHighArea
    retvalue.CadScaleStepMid = Me.CadScaleStepMid
    retvalue.CadScaleStepMidArea = Me.CadScaleStepMidArea
    retvalue.CadScaleStepLow = Me.CadScaleStepLow
    retvalue.CadScaleStepLowArea = Me.CadScaleStepLowArea
    Return retvalue
  End Function


End Class

''' <summary>
''' IComparer that orders objects by the value of the property named in PropertyToSort, in the
''' direction given by SortOrder.
''' </summary>
Public Class ClassComparer
  Implements IComparer
  Private _propertyToSort As String
  Private _sortOrder As SortOrder

  ''' <summary>
  ''' The one-argument form sorts ascending.
  ''' </summary>
  Sub New(ByVal propertyToSort As String)
    Me.New(propertyToSort, SortOrder.Ascending)
  End Sub

  Sub New(ByVal propertyToSort As String, ByVal sortOrder As SortOrder)
    Me._propertyToSort = propertyToSort
    Me._sortOrder = sortOrder
  End Sub

  Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
    ' The property is looked up on x's type and then read from y as well, so y must be of a type
    ' that has the same property; a name not found gives Nothing, and the first GetValue then
    ' throws, unless SortOrder is None, where OrElse stops before that call.
    Dim property_Info As System.Reflection.PropertyInfo = x.GetType().GetProperty(Me.PropertyToSort)

    ' SortOrder.None makes every pair equal. Descending only swaps the sign of the result.
    If Me.SortOrder = SortOrder.None OrElse property_Info.GetValue(x, Nothing) = property_Info.GetValue(y, Nothing) Then
      Return 0
    ElseIf property_Info.GetValue(x, Nothing) > property_Info.GetValue(y, Nothing) Then
      If Me.SortOrder = SortOrder.Ascending Then
        Return 1
      Else
        Return -1
      End If
    Else
      If Me.SortOrder = SortOrder.Ascending Then
        Return -1
      Else
        Return 1
      End If
    End If
  End Function

  ''' <summary>
  ''' Compare reads this on every call, so it can be changed between sorts without a new comparer.
  ''' </summary>
  Public Property SortOrder() As SortOrder
    Get
      Return Me._sortOrder
    End Get
    Set(ByVal Value As SortOrder)
      Me._sortOrder = Value
    End Set
  End Property

  Public Property PropertyToSort() As String
    Get
      Return Me._propertyToSort
    End Get
    Set(ByVal Value As String)
      Me._propertyToSort = Value
    End Set
  End Property

End Class
