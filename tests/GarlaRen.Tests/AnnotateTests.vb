Imports ISH.ISHGeometrics
Imports ISH.ISH2DEngine.ISHGraphObjects

Public Class AnnotateTests
    Inherits HostTest

    <Fact>
    Public Sub AnnotatingBuildsALabelPerElementThatPassesTheFiltersAndOffDetachesIt()
        Annotate.chkAnnotate.Checked = True
        Assert.True(Plan.HasExternalDrawObjectsDelegate("AnnoHandler"))
        ' A repaint before the first rebuild draws nothing.
        Using image As New Bitmap(10, 10), g As Graphics = Graphics.FromImage(image)
            Annotate.AnnoExtDraw(Plan, New ISH.ISH2DEngine.ISHDocuments.ExternalDrawObjectsEventArgs(g, ISH.ISH2DEngine.ISHDocuments.ISHGDocument.OverlayDrawModeEnum.Screen))
        End Using
        ' The same placeholder twice in one text.
        Dim raumnummer As CAnnotationSet = CType(Template("Raumnummer").Tag, CAnnotationSet)
        raumnummer.HTMLCode = raumnummer.HTMLCode.Replace(" m²", " m² &lt;NUTZUNG&gt;")

        Dim labels As Dictionary(Of String, List(Of CAnnotationSet)) = BuildLabels()

        ' "Raumnummer" takes the layers R_*, but not the frozen R_ARCHIV (F4); the symbols lie on A_ARBEITSPLATZ.
        Assert.Equal({"F1", "F2", "F3"}, labels.Keys.OrderBy(Function(k) k))
        Assert.Equal(100, Annotate.pbBuildAnnos.Value)
        ' The labels share the template's box tree, which holds the text of the last element built (F3).
        Dim words = labels("F3")(0).InitialContainer.Descendants.SelectMany(Function(b) b.Words).Select(Function(w) w.Text)
        Assert.Equal({"1.03", "Flur", "24", "m²", "Flur"}, words)

        Annotate.chkAnnotate.Checked = False
        Assert.False(Plan.HasExternalDrawObjectsDelegate("AnnoHandler"))
    End Sub
End Class

Public Class LabelDrawingTests
    Inherits HostTest

    Private Shared Function IsRed(ByVal c As Color) As Boolean
        Return c.R > 200 AndAlso c.G < 80 AndAlso c.B < 80
    End Function

    Private Shared Function RedWidth(ByVal image As Bitmap, ByVal center As PointF) As Integer
        Return Enumerable.Range(CInt(center.X) - 100, 200).Count(Function(x) IsRed(image.GetPixel(x, CInt(center.Y))))
    End Function

    <Fact>
    Public Sub StoredPositionsMoveScaleAndHideTheDrawnLabels()
        ' Areas up to 30 m² are drawn at twice the size.
        Dim raumnummer As CAnnotationSet = CType(Template("Raumnummer").Tag, CAnnotationSet)
        raumnummer.CadScaleStepLowArea = 30
        raumnummer.CadScaleStepLow = 2
        Annotate.chkAnnotate.Checked = True
        Dim labels As Dictionary(Of String, List(Of CAnnotationSet)) = BuildLabels()
        ' Mono records no metafile, so each label gets a red picture in place of its rendered HTML.
        For Each label As CAnnotationSet In labels.Values.SelectMany(Function(l) l)
            Dim picture As New IO.MemoryStream
            Using red As New Bitmap(40, 20), g As Graphics = Graphics.FromImage(red)
                g.Clear(Color.Red)
                red.Save(picture, Imaging.ImageFormat.Png)
            End Using
            label.GetType.GetField("m_Stream", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(label, picture)
        Next

        Dim image As New Bitmap(800, 600)
        Using g As Graphics = Graphics.FromImage(image)
            g.Clear(Color.White)
            Plan.FitView(image.Size)
            Plan.DrawExternalObjects(g)
        End Using

        ' F1 at its annotation point; F2 stored 10/-5 (tenths), turned 15° and scaled 1.5; F3 stored hidden.
        Dim f1 As PointF = Plan.TransformPoint(New ISHPoint(3, 2.5))
        Dim f2 As PointF = Plan.TransformPoint(New ISHPoint(9 + 1, 2.5 - 0.5))
        Assert.True(IsRed(image.GetPixel(CInt(f1.X), CInt(f1.Y))))
        Assert.True(IsRed(image.GetPixel(CInt(f2.X), CInt(f2.Y))))
        ' 1.3 m to the right of the moved label's centre is red, 1.3 m to the left of the unmoved one's is not.
        Dim f2Right As PointF = Plan.TransformPoint(New ISHPoint(11.3, 2))
        Assert.True(IsRed(image.GetPixel(CInt(f2Right.X), CInt(f2Right.Y))))
        Dim f2UnmovedLeft As PointF = Plan.TransformPoint(New ISHPoint(7.7, 2.5))
        Assert.False(IsRed(image.GetPixel(CInt(f2UnmovedLeft.X), CInt(f2UnmovedLeft.Y))))
        ' 40 pixels at the template's 12 points, drawn at 14 points (0.3 m), twice, plus 5.
        Assert.InRange(RedWidth(image, f1), 90, 105)
        Assert.InRange(RedWidth(image, f2) / RedWidth(image, f1), 1.3, 1.8)
        Dim f3 As PointF = Plan.TransformPoint(New ISHPoint(6, 6))
        Assert.False(IsRed(image.GetPixel(CInt(f3.X), CInt(f3.Y))))
        ' The white background of the template frames the picture.
        Assert.Equal(Color.White.ToArgb, image.GetPixel(CInt(f1.X), CInt(f1.Y) - 200).ToArgb)
    End Sub

    <Fact>
    Public Sub BasePointFollowsTheAlignment()
        Annotate.chkAnnotate.Checked = True
        Dim model As New CAnnotation With {.OffsetX = 1, .OffsetY = 2}
        Dim basePoint = Function(element As ISHGBase, alignment As CAnnotation.AnnotationAligmentEnum) As PointF
                            model.AligmentPoint = alignment
                            Return CType(Priv(Annotate, "GetBasePoint", element, Plan, model), ISHPoint).ToPointF
                        End Function
        Dim rectangle As New ISHGPolyLine With {.Points = {New ISHPoint(0, 0), New ISHPoint(10, 0), New ISHPoint(10, 8), New ISHPoint(0, 8), New ISHPoint(0, 0)}}

        Assert.Equal(New PointF(6, 6), basePoint(rectangle, CAnnotation.AnnotationAligmentEnum.FlaechengrenzenMitte))
        Assert.Equal(New PointF(4, 4.5), basePoint(Element("F1"), CAnnotation.AnnotationAligmentEnum.Flaechenbeschriftungspunkt))
        Assert.Equal(New PointF(2, 3), basePoint(Element("S1"), CAnnotation.AnnotationAligmentEnum.Flaechenbeschriftungspunkt))
        Assert.Equal(New PointF(7, 2), basePoint(Element("F2"), CAnnotation.AnnotationAligmentEnum.ErsterPunkt))
        ' From the database's block point of the room (t_items_point), without the offset; an ended block counts not.
        Assert.Equal(New PointF(1.5, 4), basePoint(Element("F1"), CAnnotation.AnnotationAligmentEnum.RKVDatenbank))
        Assert.Equal(New PointF(0, 0), basePoint(Element("F3"), CAnnotation.AnnotationAligmentEnum.RKVDatenbank))
    End Sub

    <Fact>
    Public Sub ARebuildCancelsTheRunningBuildAndResetsTheProgressBar()
        Dim data As Object = ISH.PlugInLib.PlugInManager.Instance.QueryInformation("CollectedData", "GarlaRen.DRARALIODataCollector", "Test")
        Annotate.pbBuildAnnos.Value = 40
        Dim first As AnnotateTask
        SyncLock data
            ' The build waits for the collected data that the test holds.
            Priv(Annotate, "cmdBuildAnnotations_Click", Nothing, EventArgs.Empty)
            first = CType(Priv(Annotate, "m_WorkerBuildAnnos"), AnnotateTask)
            Pump(200)
            Assert.True(first.IsBusy)
            Priv(Annotate, "cmdBuildAnnotations_Click", Nothing, EventArgs.Empty)
            Assert.False(first.IsBusy)
            Assert.Equal(0, Annotate.pbBuildAnnos.Value)
        End SyncLock
        Assert.Equal({"F1", "F2", "F3"}, BuildLabels().Keys.OrderBy(Function(k) k))
    End Sub
End Class
