' Stand-in for the host's document structure: the open drawing with its themes, the active
' project with its data sources, and the reader of the plan files in stubs/sample. Not the real
' host program.
Imports ISH.ISHGeometrics
Imports ISH.ISH2DEngine.ISHGraphObjects
Imports ISH.ISH2DEngine.ISHLayers

Namespace XMLStructure
    Public Class ISHTheme
        Public Property ThemeName As String
    End Class

    ''' <summary>The structure node an element is attached to; it carries the element's theme.</summary>
    Public Class ISHGraphNode
        Public Property ThemeStr As String
    End Class

    Public Class XMLDocument
        Public Class XMLDoc
            Public Shared Property CurrentXMLDoc As XMLDoc
            Public Shared Property MainXMLDoc As XMLDoc

            Public ReadOnly Property GraphDoc As New ISH2DEngine.ISHDocuments.ISHGDocument
            Public ReadOnly Property Themes As New List(Of ISHTheme)
        End Class
    End Class

    ''' <summary>The active project; a data source's connection is the host setting "DataSource.&lt;name&gt;".</summary>
    Public Class XMLProject
        Public Shared Property ActiveProject As XMLProject
        Private ReadOnly m_Sources As New Dictionary(Of String, ISHDataSource)

        Public Function GetDataSource(ByVal name As String) As ISHDataSource
            Dim connection As String = PropertyService.Get("DataSource." & name)
            If connection = "" Then Return Nothing
            If Not m_Sources.ContainsKey(name) Then m_Sources(name) = New ISHDataSource(connection)
            Return m_Sources(name)
        End Function
    End Class

    Public Module XMLStructureModule
        ''' <summary>Reads a plan file: layers, themes, areas (polyline) and symbols (icon).</summary>
        Public Function LoadPlanFile(ByVal path As String) As XMLDocument.XMLDoc
            Dim doc As New XMLDocument.XMLDoc
            Dim plan As XElement = XDocument.Load(path).Root
            For Each l In plan.<layer>
                doc.GraphDoc.LayerManager.AllLayers.Add(New ISHLayer With {.Name = l.@name, .Frozen = (l.@frozen = "true")})
            Next
            For Each t In plan.<theme>
                doc.Themes.Add(New ISHTheme With {.ThemeName = t.@name})
            Next
            For Each e In plan.Elements.Where(Function(x) x.Name = "polyline" OrElse x.Name = "icon")
                Dim element As ISHGBase
                If e.Name = "polyline" Then
                    Dim poly As New ISHGPolyLine
                    poly.Points = e.@points.Split(" "c).Select(AddressOf ParsePoint).ToArray
                    If e.@annpoint IsNot Nothing Then poly.AnnotationPoint = ParsePoint(e.@annpoint)
                    poly.X = poly.Points(0).X
                    poly.Y = poly.Points(0).Y
                    element = poly
                Else
                    element = New ISHGIcon With {.X = Val(e.@x), .Y = Val(e.@y), .Rotation = Val(e.@rotation)}
                End If
                element.Name = e.@name
                element.RKVId = If(e.@rkvid, "")
                element.Layer = doc.GraphDoc.LayerManager.AllLayers.First(Function(l) l.Name = e.@layer)
                If e.@theme IsNot Nothing Then element.AttachedObjects = New ISHGraphNode With {.ThemeStr = e.@theme}
                doc.GraphDoc.GraphObjects.Add(element)
            Next
            Return doc
        End Function

        ''' <summary>A point written as "x,y".</summary>
        Private Function ParsePoint(ByVal text As String) As ISHPoint
            Dim xy As String() = text.Split(","c)
            Return New ISHPoint(Val(xy(0)), Val(xy(1)))
        End Function
    End Module
End Namespace
