' Stand-in for the host's 2D engine: plan elements, layers, the document with its view
' transform and overlay delegates. Not the real CAD engine.
Imports ISH.ISHGeometrics
Imports ISH.ISH2DEngine.ISHGraphObjects
Imports ISH.ISH2DEngine.ISHLayers

Namespace ISHGeometrics
    Public Class ISHPoint
        Public Property X As Double
        Public Property Y As Double
        Public Property Z As Double
        Public Property Rotation As Double

        Public Sub New()
        End Sub

        Public Sub New(ByVal x As Double, ByVal y As Double, Optional ByVal z As Double = 0, Optional ByVal rotation As Double = 0)
            Me.X = x
            Me.Y = y
            Me.Z = z
            Me.Rotation = rotation
        End Sub

        Public Function ToPointF() As PointF
            Return New PointF(CSng(X), CSng(Y))
        End Function

        Public Shared Function FromPointF(ByVal p As PointF) As ISHPoint
            Return New ISHPoint(p.X, p.Y)
        End Function
    End Class
End Namespace

Namespace ISHCollections
    Public Class ISHHashArrayList
        Inherits ArrayList
    End Class
End Namespace

Namespace ISH2DEngine.ISHLayers
    Public Class ISHLayer
        Public Property Name As String
        Public Property Frozen As Boolean
    End Class

    Public Class ISHLayerManager
        Public ReadOnly Property AllLayers As New List(Of ISHLayer)
    End Class
End Namespace

Namespace ISH2DEngine.ISHGraphObjects
    Public Enum GraphObjectType
        PolyLine
        Icon
        GroupInstance
    End Enum

    ''' <summary>A plan element; its own point is its insertion point.</summary>
    Public MustInherit Class ISHGBase
        Inherits ISHPoint

        Public Property Name As String
        Public Property RKVId As String = ""
        Public Property Layer As ISHLayer
        Public Property AttachedObjects As XMLStructure.ISHGraphNode
        Public MustOverride ReadOnly Property GraphObjectType As GraphObjectType
    End Class

    Public Class ISHGPolyLine
        Inherits ISHGBase

        Public Property Points As ISHPoint()
        ''' <summary>The annotation point stored with the area, or Nothing.</summary>
        Public Property AnnotationPoint As ISHPoint

        Public Overrides ReadOnly Property GraphObjectType As GraphObjectType
            Get
                Return GraphObjectType.PolyLine
            End Get
        End Property

        Public Function GetAnnPnt() As ISHPoint
            Return AnnotationPoint
        End Function

        ''' <summary>The enclosed area (shoelace formula).</summary>
        Public ReadOnly Property Area As Double
            Get
                Dim sum As Double = 0
                For i As Integer = 0 To Points.Length - 2
                    sum += Points(i).X * Points(i + 1).Y - Points(i + 1).X * Points(i).Y
                Next
                Return Global.System.Math.Abs(sum) / 2
            End Get
        End Property
    End Class

    Public Class ISHGIcon
        Inherits ISHGBase

        Public Overrides ReadOnly Property GraphObjectType As GraphObjectType
            Get
                Return GraphObjectType.Icon
            End Get
        End Property
    End Class

    Public Class ISHGGroupInstance
        Inherits ISHGBase

        Public Overrides ReadOnly Property GraphObjectType As GraphObjectType
            Get
                Return GraphObjectType.GroupInstance
            End Get
        End Property
    End Class
End Namespace

Namespace ISH2DEngine.Math
    Public Class Math
        ''' <summary>Turns the point about the centre by the angle in radians.</summary>
        Public Shared Function RotateVector(ByVal center As PointF, ByVal point As PointF, ByVal angle As Double) As PointF
            Dim dx As Double = point.X - center.X, dy As Double = point.Y - center.Y
            Dim c As Double = Global.System.Math.Cos(angle), s As Double = Global.System.Math.Sin(angle)
            Return New PointF(CSng(center.X + dx * c - dy * s), CSng(center.Y + dx * s + dy * c))
        End Function

        ''' <summary>1 when the point lies inside the closed polygon, else 0.</summary>
        Public Shared Function PointInArea(ByVal point As ISHPoint, ByVal area As ISHPoint()) As Integer
            Dim inside As Boolean = False
            Dim j As Integer = area.Length - 1
            For i As Integer = 0 To area.Length - 1
                If (area(i).Y > point.Y) <> (area(j).Y > point.Y) AndAlso
                   point.X < (area(j).X - area(i).X) * (point.Y - area(i).Y) / (area(j).Y - area(i).Y) + area(i).X Then
                    inside = Not inside
                End If
                j = i
            Next
            Return If(inside, 1, 0)
        End Function
    End Class
End Namespace

Namespace ISH2DEngine.ISHDocuments
    Public Delegate Sub ExternalDrawObjectsDelegate(ByVal sender As Object, ByVal e As ExternalDrawObjectsEventArgs)

    Public Class ExternalDrawObjectsEventArgs
        Inherits EventArgs

        Public ReadOnly Property Graphics As Graphics
        Public ReadOnly Property OverlayDrawMode As ISHGDocument.OverlayDrawModeEnum

        Public Sub New(ByVal g As Graphics, ByVal mode As ISHGDocument.OverlayDrawModeEnum)
            Graphics = g
            OverlayDrawMode = mode
        End Sub
    End Class

    ''' <summary>The graphic document: elements, selection, layers, and the view that maps plan
    ''' units to screen pixels (y upwards on the plan, downwards on the screen).</summary>
    Public Class ISHGDocument
        Public Enum OverlayDrawModeEnum
            Screen
            UpToEmf
        End Enum

        Public ReadOnly Property GraphObjects As New List(Of ISHGBase)
        Public ReadOnly Property SelectedObjects As New ISHCollections.ISHHashArrayList
        Public ReadOnly Property LayerManager As New ISHLayerManager
        ''' <summary>View rotation in radians.</summary>
        Public Property Rotation As Double
        Public Property IsPrinting As Boolean

        Private m_Scale As Double = 1
        Private m_Origin As New PointF
        Private m_ScreenSize As New Size(1, 1)
        Private ReadOnly m_Overlays As New Dictionary(Of String, KeyValuePair(Of Integer, ExternalDrawObjectsDelegate))

        ''' <summary>Registers an overlay under the name; Nothing removes it.</summary>
        Public Sub SetExternalDrawObjectsDelegate(ByVal name As String, ByVal handler As ExternalDrawObjectsDelegate, ByVal order As Integer)
            SyncLock m_Overlays
                m_Overlays.Remove(name)
                If handler IsNot Nothing Then m_Overlays.Add(name, New KeyValuePair(Of Integer, ExternalDrawObjectsDelegate)(order, handler))
            End SyncLock
        End Sub

        Public Function HasExternalDrawObjectsDelegate(ByVal name As String) As Boolean
            Return m_Overlays.ContainsKey(name)
        End Function

        ''' <summary>Calls the overlays in their order; one that fails does not stop the painting.</summary>
        Public Sub DrawExternalObjects(ByVal g As Graphics)
            Dim overlays As KeyValuePair(Of Integer, ExternalDrawObjectsDelegate)()
            SyncLock m_Overlays
                overlays = m_Overlays.Values.OrderBy(Function(o) o.Key).ToArray
            End SyncLock
            For Each overlay In overlays
                Try
                    overlay.Value.Invoke(Me, New ExternalDrawObjectsEventArgs(g, OverlayDrawModeEnum.Screen))
                Catch ex As Exception
                    LogHandler.LogError(GetType(ISHGDocument), ex.ToString, ex)
                End Try
            Next
        End Sub

        ''' <summary>Fits all elements into a screen of the given size, with a margin.</summary>
        Public Sub FitView(ByVal screen As Size)
            Dim pts As ISHPoint() = GraphObjects.SelectMany(Function(o) If(TypeOf o Is ISHGPolyLine, CType(o, ISHGPolyLine).Points, {CType(o, ISHPoint)})).ToArray
            m_ScreenSize = screen
            If pts.Length = 0 OrElse screen.Width < 40 OrElse screen.Height < 40 Then Return
            Dim minX As Double = pts.Min(Function(p) p.X), maxX As Double = pts.Max(Function(p) p.X)
            Dim minY As Double = pts.Min(Function(p) p.Y), maxY As Double = pts.Max(Function(p) p.Y)
            m_Scale = Global.System.Math.Min((screen.Width - 40) / Global.System.Math.Max(maxX - minX, 1), (screen.Height - 40) / Global.System.Math.Max(maxY - minY, 1))
            m_Origin = New PointF(CSng(minX - 20 / m_Scale), CSng(maxY + 20 / m_Scale))
        End Sub

        Public Function TransformPoint(ByVal p As ISHPoint) As PointF
            If p Is Nothing Then Return PointF.Empty
            Return New PointF(CSng((p.X - m_Origin.X) * m_Scale), CSng((m_Origin.Y - p.Y) * m_Scale))
        End Function

        Public Function InverseTransformPoint(ByVal p As PointF) As ISHPoint
            Return New ISHPoint(p.X / m_Scale + m_Origin.X, m_Origin.Y - p.Y / m_Scale)
        End Function

        Public Function TransformDist2d(ByVal distance As Double) As Single
            Return CSng(distance * m_Scale)
        End Function

        Public Function GetViewPortScreen() As PointF()
            Return {New PointF(0, 0), New PointF(m_ScreenSize.Width, m_ScreenSize.Height)}
        End Function

        Public Function GetViewPortCad() As ISHPoint()
            Return {InverseTransformPoint(New PointF(0, m_ScreenSize.Height)), InverseTransformPoint(New PointF(m_ScreenSize.Width, 0))}
        End Function

        ''' <summary>The element under a screen point: an area that holds it, or an element point within 8 pixels.</summary>
        Public Function HitTest(ByVal screenPoint As PointF) As ISHGBase
            Dim cad As ISHPoint = InverseTransformPoint(screenPoint)
            For Each o As ISHGBase In GraphObjects.AsEnumerable.Reverse
                If TypeOf o Is ISHGPolyLine Then
                    If ISH2DEngine.Math.Math.PointInArea(cad, CType(o, ISHGPolyLine).Points) = 1 Then Return o
                ElseIf Global.System.Math.Abs(o.X - cad.X) * m_Scale <= 8 AndAlso Global.System.Math.Abs(o.Y - cad.Y) * m_Scale <= 8 Then
                    Return o
                End If
            Next
            Return Nothing
        End Function
    End Class
End Namespace
