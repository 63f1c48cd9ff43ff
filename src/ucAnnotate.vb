' Plug-in control that draws text labels, built from HTML templates called annotation sets, as an
' overlay on the elements of the current drawing. Sets are loaded from and saved to one XML file
' each, shown in a checkable list view and edited in a property grid. Any change restarts a 750 ms
' one-shot timer, and when it expires a background build starts on the control's own thread. The
' build fills each set's placeholders with per-element values from the collected data, renders one
' clone per matching element and stores the clones in m_Annotations, which AnnoExtDraw paints on
' every redraw. Per-element offsets, rotation, scaling and hiding come from an element-position
' table that the nudge buttons edit, and session values keep the on/off switch and the active sets
' in step with other components.
Imports ISH
Imports ISH.ISH2DEngine
Imports ISH.ISH2DEngine.ISHGraphObjects
Imports ISH.ISH2DEngine.Math
Imports ISH.ISHGeometrics
Imports ISH.XMLStructure
Imports ISH.ISH2DEngine.ISHDocuments
Imports System.ComponentModel
Imports System.Security.Policy
Imports System.Text
Imports ISH.HTML
Imports System.Text.RegularExpressions

<ISH.PlugInLib.PlugInInfo("Beschriften", False, "", False)>
Partial Public Class ucAnnotate
    Inherits ISH.PlugInLib.AbstractPlugInUC

    ''' <summary>
    ''' Line-based annotations (CAnnotation) per element, separate from the label sets in
    ''' m_Annotations below. cmdUpdate_Click reads this one.
    ''' </summary>
    Private m_LineAnnotations As New Dictionary(Of String, List(Of CAnnotation))
    ''' <summary>
    ''' Built labels: the key is the graph element's Name and the value is the list of set clones
    ''' rendered for that element. The build worker clears and refills it, and AnnoExtDraw reads it
    ''' while painting.
    ''' </summary>
    Private m_Annotations As New Dictionary(Of String, List(Of CAnnotationSet))

    ''' <summary>
    ''' Collected property values: the outer key is an element Name or RKV id, and the inner key is
    ''' a property name. Each build replaces it, and so does InternalDataChanged.
    ''' </summary>
    Private m_CollectedData As Dictionary(Of String, Dictionary(Of String, PropertyValue))
    ''' <summary>
    ''' Database source for block points, element positions and the nudge buttons; CheckDataSource
    ''' sets it.
    ''' </summary>
    Private m_datasource As ISHDataSource = Nothing

    ''' <summary>
    ''' Block insertion points keyed by RAUM_ID. It stays Nothing until FillRKVBlockPointList has
    ''' run with all of its conditions met.
    ''' </summary>
    Private m_RKVBlockPoints As Dictionary(Of String, ISHPoint)


    Public Enum BitBltModes
        SRCCOPY = &HCC0020
        SRCPAINT = &HEE0086
        SRCAND = &H8800C6
        SRCINVERT = &H660046
        SRCERASE = &H440328
        NOTSRCCOPY = &H330008
        NOTSRCERASE = &H1100A6
        MERGECOPY = &HC000CA
        MERGEPAINT = &HBB0226
        PATCOPY = &HF00021
        PATPAINT = &HFB0A09
        PATINVERT = &H5A0049
        DSTINVERT = &H550009
        BLACKNESS = &H42
        WHITENESS = &HFF0062
    End Enum

    Public Declare Auto Function BitBlt Lib "GDI32.DLL" (ByVal hdcDest As IntPtr, _
        ByVal nXDest As Integer, _
        ByVal nYDest As Integer, _
        ByVal nWidth As Integer, _
        ByVal nHeight As Integer, _
        ByVal hdcSrc As IntPtr, _
        ByVal nXSrc As Integer, _
        ByVal nYSrc As Integer, _
        ByVal dwRop As Integer) _
    As Boolean

    ''' <summary>
    ''' Loads the sets from disk, gates the editing commands on the user's group level, subscribes
    ''' to the annotation editors and to session changes, and resolves the data source.
    ''' </summary>
    Private Sub ucAnnotate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Call LoadAnnoSets()
        ' Saving, deleting, renaming and position editing are offered only when the inherited
        ' policy for this plug-in has a group level of 100 or less; with a higher level the sets
        ' cannot be changed here.
        cmdSaveAnnoSets.Visible = (PlugInLib.PlugInManager.Instance.SecurityProvider.GetInheritedSecPolicy("Beschriften").GroupLevel <= 100)
        cmdClearAnnos.Visible = (PlugInLib.PlugInManager.Instance.SecurityProvider.GetInheritedSecPolicy("Beschriften").GroupLevel <= 100)
        lvAnnoSets.LabelEdit = (PlugInLib.PlugInManager.Instance.SecurityProvider.GetInheritedSecPolicy("Beschriften").GroupLevel <= 100)

        cmnuPositionEdit.Enabled = (PlugInLib.PlugInManager.Instance.SecurityProvider.GetInheritedSecPolicy("Beschriften").GroupLevel <= 100)
        cmdEditPosUnHide.Enabled = (PlugInLib.PlugInManager.Instance.SecurityProvider.GetInheritedSecPolicy("Beschriften").GroupLevel <= 100)
        cmdEditPosReset.Enabled = (PlugInLib.PlugInManager.Instance.SecurityProvider.GetInheritedSecPolicy("Beschriften").GroupLevel <= 100)

        ' Edits from either annotation editor restart the build timer through AnnoEditFormClosed.
        AddHandler FAnnotationEditor.AnnotationChanged, New FAnnotationEditor.AnnotationChangedEventHandler(AddressOf AnnoEditFormClosed)
        AddHandler UIAnnotationEditor.AnnotationChanged, New UIAnnotationEditor.AnnotationChangedEventHandler(AddressOf AnnoEditFormClosed)

        Me.ParentForm.Icon = Icon.FromHandle(My.Resources.PlugInIcon.GetHicon)
        Call CheckDataSource()
        ' Session changes posted by other components switch the overlay on or off and choose the
        ' active sets; see OnSessionValueChanged.
        AddHandler SessionService.SessionValueChanged, AddressOf OnSessionValueChanged
        Me.hlp.InitializeHelpNamespaceFromType(GetType(ucAnnotate))
    End Sub

    ''' <summary>
    ''' m_datasource stays Nothing when the project has no "DRARALIO_SqlServer" source.
    ''' </summary>
    Private Sub CheckDataSource()
        If XMLProject.ActiveProject IsNot Nothing Then
            If XMLProject.ActiveProject.GetDataSource("DRARALIO_SqlServer") IsNot Nothing Then
                m_datasource = XMLProject.ActiveProject.GetDataSource("DRARALIO_SqlServer")
            End If
        End If
    End Sub

    ''' <summary>
    ''' On a new document the nudge buttons are re-evaluated, the layer list is rebuilt and the
    ''' block points are reloaded. The draw delegate is registered on the new graph document only
    ''' while annotating is on, and a build is scheduled either way because m_Annotations still
    ''' holds the previous document's labels.
    ''' </summary>
    Public Overrides Sub XMLDocChanged(ByVal CurrXMLDoc As ISH.XMLStructure.XMLDocument.XMLDoc)
        Call EnableDisableFastPosEdit()
        Call LayerListTypeConverter.BuildList()

        Call FillRKVBlockPointList()

        If chkAnnotate.Checked Then
            Call ISH.XMLStructure.XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.SetExternalDrawObjectsDelegate("AnnoHandler", AddressOf AnnoExtDraw, 999)
        End If
        Call ResetTimer()
    End Sub

    ''' <summary>
    ''' Runs on every selection change. Besides updating the nudge buttons, it hands the RKV ids of
    ''' the selection to an open positioning form. Any exception is swallowed.
    ''' </summary>
    Public Overrides Sub SelectedGraphElementsChanged(ByVal Elements As ISHCollections.ISHHashArrayList)

        Try
            Call EnableDisableFastPosEdit()

            If m_FormPositionierung IsNot Nothing Then
                Dim elemente As String() = ISH.BLL.Common.ObjectKeyProvider.GetRKVIds_FromCurrentSel_Arr("*")
                m_FormPositionierung.SelectedElemente = elemente
            End If
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Every message published to the plug-in schedules a build while annotating is on; the
    ''' receiver, key and data are not inspected.
    ''' </summary>
    Public Overrides Sub PublishInformation(ByVal Receiver As String, ByVal Sender As String, ByVal Key As String, ByVal Data As Object)

        Try
            LogHandler.LogDebug(GetType(ucAnnotate), "Start PublishInformation")

            If chkAnnotate.Checked Then
                Call ResetTimer()
            End If
            LogHandler.LogDebug(GetType(ucAnnotate), "Finish PublishInformation")
        Catch ex As Exception
            LogHandler.LogError(GetType(ucAnnotate), ex.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies switch and set selections posted by others. Posts whose sender is "Annotate" come
    ''' from this control (chkAnnotate_CheckedChanged, SetSessionValueAnnotions) and are ignored, so
    ''' the control does not react to its own echo.
    ''' </summary>
    Private Sub OnSessionValueChanged(ByVal sender As Object, ByVal e As SessionValueChangedEventArgs)
        If e.Sender Is Nothing OrElse e.Sender <> "Annotate" Then
            Select Case e.Key
                Case "Annotate_SetAnnotateOnOff"
                    ' Only the exact text "True" turns the overlay on, and any other value turns
                    ' it off. Setting Checked raises chkAnnotate_CheckedChanged, which registers
                    ' or removes the draw delegate.
                    chkAnnotate.Checked = If(e.NewValue = "True", True, False)
                    Return
                Case "Annotate_SetSelectedSchema"
                    For Each vListItem As ListViewItem In lvAnnoSets.Items
                        ' Single-name form: only the item whose text equals the value, ignoring
                        ' case, ends up checked. Each change of Checked goes through
                        ' lvAnnoSets_ItemCheck and so updates that set's Active flag.
                        vListItem.Checked = (vListItem.Text.ToLower = e.NewValue.ToString.ToLower)
                    Next
                    Return
                Case "Annotate_SetActiveAnnotate"
                    ' List form: an item is checked when its text is in the list, compared
                    ' case-sensitively. A Nothing list, as SetSessionValueAnnotions posts first,
                    ' leaves the checks as they are.
                    Dim SchemaStrList As List(Of String) = CType(e.NewValue, List(Of String))
                    If SchemaStrList IsNot Nothing Then
                        For Each vListItem As ListViewItem In lvAnnoSets.Items
                            If SchemaStrList.Contains(vListItem.Text) Then
                                vListItem.Checked = True
                            Else
                                vListItem.Checked = False
                            End If
                        Next

                    End If
                    Return
                Case Else
                    Return
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Reads the points of blocks on layer B_HB_RA_EINF_B that have no end date, keeping those
    ''' whose first 14 RAUM_ID characters appear in the id list from ObjectKeyProvider. It runs only
    ''' with a data source, a non-empty id list and annotating on; otherwise m_RKVBlockPoints keeps
    ''' its previous value. Errors are shown to the user.
    ''' </summary>
    Private Sub FillRKVBlockPointList()
        Try


            Dim qryStr As String = ISH.BLL.Common.ObjectKeyProvider.GetFloorIds_FromROOMs_SQLIn

            If m_datasource IsNot Nothing AndAlso qryStr <> String.Empty AndAlso chkAnnotate.Checked Then
                ' A new dictionary replaces the old one, so points from a previous document do not
                ' survive a reload.
                m_RKVBlockPoints = New Dictionary(Of String, ISHPoint)

                Dim qry As String = ""
                qry &= "select * from " & vbCrLf
                qry &= "(" & vbCrLf
                qry &= "select  " & vbCrLf
                qry &= "x,y,rotate," & vbCrLf
                qry &= "rkv.GetAttValue(ATTRIBUTES,'RAUM_ID:') as RAUM_ID" & vbCrLf
                qry &= "from t_items_point " & vbCrLf
                qry &= "where t_items_point.layername='B_HB_RA_EINF_B' and t_items_point.end_date is null" & vbCrLf
                qry &= ") as Blocks" & vbCrLf
                ' @rkvids is replaced by qryStr as plain text before the query runs, so qryStr
                ' must already be valid content for the IN list.
                qry &= "where left(blocks.raum_id,14) in (@rkvids)" & vbCrLf

                Dim ds As DataTable = m_datasource.RunQuery(qry.Replace("@rkvids", qryStr))
                For Each r As DataRow In ds.Rows
                    ' When several blocks share a RAUM_ID, the first row returned is kept and
                    ' later ones are dropped. The point takes its rotation from the rotate column,
                    ' and Z is 0.
                    If Not m_RKVBlockPoints.ContainsKey(r("RAUM_ID")) Then
                        m_RKVBlockPoints.Add(r("RAUM_ID"), New ISHPoint(r("x"), r("y"), 0, r("rotate")))
                    End If
                Next

            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(ucAnnotate), "Fehler in FillRKVBlockPointList " & vbCrLf & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' When switched on, AnnoExtDraw is registered and the box gets a red tint. When switched off,
    ''' Nothing is registered under the same "AnnoHandler" key and the box gets a green tint. In
    ''' both cases the view is refreshed and the new state is posted to the session under sender
    ''' "Annotate". Exceptions are swallowed.
    ''' </summary>
    Private Sub chkAnnotate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAnnotate.CheckedChanged
        Try
            If chkAnnotate.Checked = True Then
                chkAnnotate.BackColor = Color.FromArgb(255, 192, 192)

                Call ISH.XMLStructure.XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.SetExternalDrawObjectsDelegate("AnnoHandler", AddressOf AnnoExtDraw, 999)

                ' A build is scheduled only if nothing has been built yet; labels built earlier
                ' are reused when the overlay is switched back on.
                If m_Annotations Is Nothing OrElse m_Annotations.Count = 0 Then
                    Call ResetTimer()
                End If


            Else
                chkAnnotate.BackColor = Color.FromArgb(192, 255, 192)

                Call ISH.XMLStructure.XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.SetExternalDrawObjectsDelegate("AnnoHandler", Nothing, 999)
            End If
            Call PlugInManager.RefreshDWFView()
            Call SessionService.[Set]("Annotate", "Annotate_SetAnnotateOnOff", chkAnnotate.Checked)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Overlay painter called by the graph document on each redraw. For each graph element that has
    ''' built sets, it paints every active set at the element's base point, adjusted by the
    ''' element-position table, after converting CAD position and size to screen units. The graphics
    ''' transform and smoothing mode are restored afterwards, and any exception during painting is
    ''' swallowed.
    ''' </summary>
    Public Sub AnnoExtDraw(ByVal sender As Object, ByVal e As ExternalDrawObjectsEventArgs)
        ' Building clears and refills m_Annotations on the worker thread, so painting is skipped
        ' until the worker finishes and never reads a half-built dictionary. Before the first
        ' rebuild there is no worker and nothing built to draw.
        If m_WorkerBuildAnnos IsNot Nothing AndAlso m_WorkerBuildAnnos.IsBusy Then Exit Sub

        ' Nothing is painted when the draw mode is UpToEmf.
        If e.OverlayDrawMode <> ISHGDocument.OverlayDrawModeEnum.UpToEmf Then
            ' The transform is cloned rather than referenced, so the Finally block can restore the
            ' exact matrix even if DrawAnnotation changes it.
            Dim tTrans As Drawing2D.Matrix = Nothing
            If e.Graphics.Transform IsNot Nothing Then
                tTrans = e.Graphics.Transform.Clone
            End If

            Dim RenderMode As Drawing2D.SmoothingMode = e.Graphics.SmoothingMode

            Try
                Dim GDoc As ISHGDocument = ISH.XMLStructure.XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc
                e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

                If m_Annotations IsNot Nothing Then
                    ' Per-paint cache from CAD font size to screen font size, so each distinct
                    ' size is converted once per paint. The values are stored as Integer, so a
                    ' size that converts to less than one pixel can round to 0 and is then not
                    ' drawn.
                    Dim NewFonts As New Dictionary(Of Double, Integer)

                    For itemIndex As Integer = 0 To GDoc.GraphObjects.Count - 1
                        Dim vbase As ISHGBase = GDoc.GraphObjects.Item(itemIndex)
                        Dim vArea As Double? = Nothing
                        ' Only polylines pass an area to DrawAnnotation; every other element
                        ' passes Nothing.
                        If vbase.GraphObjectType = GraphObjectType.PolyLine Then
                            vArea = DirectCast(vbase, ISHGPolyLine).Area
                        End If

                        If m_Annotations.ContainsKey(vbase.Name) Then
                            For Each AnnoSet As CAnnotationSet In m_Annotations(vbase.Name)
                                If AnnoSet.Active Then
                                    ' With ErsterPunkt alignment the cached base point is dropped
                                    ' and recomputed on every paint. With other alignments the
                                    ' first point computed stays cached on the set.
                                    If AnnoSet.AligmentPoint = CAnnotationSet.AnnotationAligmentEnum.ErsterPunkt Then
                                        AnnoSet.BasePoint = Nothing
                                    End If

                                    If AnnoSet.BasePoint Is Nothing Then
                                        'Keine Basepoint vorhanden, also holen
                                        AnnoSet.BasePoint = GetBasePoint(vbase, GDoc, AnnoSet.AnnotationModel)
                                    End If

                                    Dim vBasePnt As ISHPoint = AnnoSet.BasePoint
                                    Dim BasePnt As PointF = GDoc.TransformPoint(vBasePnt)
                                    ' IsEmpty is true when both coordinates are 0, so a point that
                                    ' maps exactly to the screen origin is skipped as well.
                                    If Not BasePnt.IsEmpty Then
                                        If Not NewFonts.ContainsKey(AnnoSet.CadFontSize) Then
                                            NewFonts.Add(AnnoSet.CadFontSize, XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.TransformDist2d(AnnoSet.CadFontSize))
                                        End If
                                        Dim sngFontSize As Integer = NewFonts(AnnoSet.CadFontSize)
                                        ' A screen size of 0 or less skips drawing.
                                        If sngFontSize > 0 Then

                                            Dim additionalRot As Double = 0
                                            Dim hidden As Boolean = False
                                            ' Position overrides are keyed by RKV id, a hyphen and
                                            ' the upper-cased set name, as SetElementposition
                                            ' builds them. For example, RKV id "A1" with set
                                            ' "Raumnr" looks up "A1-RAUMNR".
                                            If m_Positionierung.ContainsKey(vbase.RKVId & "-" & AnnoSet.Name.ToUpper) Then
                                                Dim item As Elementposition = m_Positionierung(vbase.RKVId & "-" & AnnoSet.Name.ToUpper)
                                                Dim ElementPoint As ISHPoint = New ISHPoint
                                                ' Stored offsets are divided by 10 and then added in
                                                ' CAD units, so xWert 2.5 moves the point 0.25 units
                                                ' in X. The offset point is used only as the
                                                ' argument to RotateVector below, and vBasePnt
                                                ' itself is not changed.
                                                ElementPoint.X = vBasePnt.X + item.xWert / 10
                                                ElementPoint.Y = vBasePnt.Y + item.yWert / 10

                                                Dim PosPnt = GDoc.TransformPoint(ElementPoint)
                                                ' Scaling applies only to values above 0 and up to
                                                ' 10, so the 0 that SetElementposition reads for a
                                                ' missing value leaves the size unchanged. Example:
                                                ' screen size 12 with Skalierung 1.5 gives 18,
                                                ' stored back as Integer.
                                                If item.Skalierung > 0 AndAlso item.Skalierung <= 10 Then
                                                    sngFontSize = sngFontSize * item.Skalierung
                                                End If

                                                additionalRot = item.Rotation
                                                hidden = item.Hidden

                                                ' The screen base point and the screen position of
                                                ' the offset point are passed to RotateVector with
                                                ' the document rotation, and its result becomes the
                                                ' drawing point.
                                                BasePnt = ISH2DEngine.Math.Math.RotateVector(BasePnt, PosPnt, XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.Rotation)
                                            End If

                                            If Not hidden Then
                                                ' The document rotation is in radians and is
                                                ' converted to degrees, so PI/2 gives 90. A set with
                                                ' Rotate uses the negated element rotation instead.
                                                ' The stored position rotation is added in either
                                                ' case, so 90 plus a stored 15 draws at 105 degrees.
                                                Dim rot As Double = XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.Rotation * (180.0R / System.Math.PI)
                                                If AnnoSet.Rotate Then
                                                    rot = -vbase.Rotation
                                                End If
                                                Call AnnoSet.DrawAnnotation(e.Graphics, sngFontSize, BasePnt, rot + additionalRot, False, vArea)
                                            End If


                                        End If
                                    End If
                                End If
                            Next

                        End If
                    Next
                End If

            Catch
            Finally
                ' Restoring here keeps the transform and smoothing mode used by other painters
                ' intact even when drawing fails part way.
                If tTrans IsNot Nothing Then
                    e.Graphics.Transform = tTrans
                End If
                e.Graphics.SmoothingMode = RenderMode
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Computes the CAD point that a set is anchored to on an element, chosen by the alignment of
    ''' the set's annotation model. The model's offsets are added for every alignment except
    ''' RKVDatenbank. Any exception shows a message box and returns a default ISHPoint.
    ''' </summary>
    Private Function GetBasePoint(ByVal tBase As ISHGBase, ByVal GDoc As ISHGDocument, ByVal Anno As CAnnotation) As ISHPoint
        Try
            Select Case Anno.AligmentPoint
                Case CAnnotation.AnnotationAligmentEnum.FlaechengrenzenMitte
                    If tBase.GetType.Name = GetType(ISHGPolyLine).Name Then
                        Dim ppoly As ISHGPolyLine = DirectCast(tBase, ISHGPolyLine)
                        ' Midpoint between the first vertex and the vertex at index Length / 2.
                        ' That division gives a Double, which is rounded to even when used as an
                        ' index: 5 vertices give 2.5 and index 2, and 7 vertices give 3.5 and
                        ' index 4. Type names are compared, so only an exact ISHGPolyLine takes
                        ' this path; other elements use their own X and Y.
                        Dim c As ISHPoint = New ISHPoint(ppoly.Points(0).X + ((ppoly.Points(ppoly.Points.Length / 2).X - ppoly.Points(0).X) / 2), ppoly.Points(0).Y + ((ppoly.Points(ppoly.Points.Length / 2).Y - ppoly.Points(0).Y) / 2), 0)
                        c.X += Anno.OffsetX
                        c.Y += Anno.OffsetY
                        Return c
                    End If
                    Return New ISHPoint(tBase.X + Anno.OffsetX, tBase.Y + Anno.OffsetY, 0)
                Case CAnnotation.AnnotationAligmentEnum.Flaechenbeschriftungspunkt
                    Dim pnt As ISHPoint = Nothing
                    ' Polylines use their annotation point and icons use their own position, each
                    ' keeping its Z and rotation. For any other element, or for a polyline without
                    ' an annotation point, Nothing is returned and the caller's base point stays
                    ' unset.
                    If TypeOf tBase Is ISHGPolyLine Then
                        Dim vp As ISHPoint = CType(tBase, ISHGPolyLine).GetAnnPnt
                        If vp IsNot Nothing Then
                            pnt = New ISHPoint(vp.X + Anno.OffsetX, vp.Y + Anno.OffsetY, vp.Z, vp.Rotation)
                        End If
                    ElseIf TypeOf tBase Is ISHGIcon Then
                        Dim v As ISHPoint = CType(tBase, ISHGIcon)
                        pnt = New ISHPoint(v.X + Anno.OffsetX, v.Y + Anno.OffsetY, v.Z, v.Rotation)
                    End If
                    Return pnt
                Case CAnnotation.AnnotationAligmentEnum.ErsterPunkt
                    Dim PolyPnt As PointF
                    ' Uses the first vertex of an exact ISHGPolyLine. Any other element must
                    ' itself be an ISHPoint; otherwise the cast throws and the Catch below
                    ' applies.
                    If tBase.GetType.Name = GetType(ISHGPolyLine).Name Then
                        PolyPnt = DirectCast(tBase, ISHGPolyLine).Points(0).ToPointF
                    Else
                        PolyPnt = DirectCast(tBase, ISHPoint).ToPointF
                    End If
                    PolyPnt.X += Anno.OffsetX
                    PolyPnt.Y += Anno.OffsetY
                    Return ISHPoint.FromPointF(PolyPnt)

                Case CAnnotation.AnnotationAligmentEnum.RKVDatenbank

                    ' The block point list is filled on first use. Block points get no offset from
                    ' the model.
                    If m_RKVBlockPoints Is Nothing Then
                        Call FillRKVBlockPointList()
                    End If

                    ' Looks up the element's RKV id among the RAUM_ID keys; an element with no
                    ' block point gets a default ISHPoint.
                    If m_RKVBlockPoints IsNot Nothing AndAlso m_RKVBlockPoints.ContainsKey(tBase.RKVId) Then
                        Return m_RKVBlockPoints.Item(tBase.RKVId)
                    Else
                        Return New ISHPoint()
                    End If


                Case Else
                    Return New ISHPoint()
            End Select
        Catch ex As Exception
            MessageBox.Show("Beim Verarbeiten der Annotation-Ausrichtung ist ein Fehler aufgetreten." & vbNewLine & "Fehlerdetails: " & ex.Message, "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return New ISHPoint()
        End Try
    End Function

    Private Function AnnoInViewport(ByVal GDoc As ISHGDocument, ByVal BasePnt As ISHPoint, ByVal wt As Double, ByVal ht As Double, ByVal tTrans As Drawing2D.Matrix) As Boolean
        Try
            Dim MyViewPort() As PointF = GDoc.GetViewPortScreen

            Dim MyBasePnt() As PointF = New PointF() {GDoc.TransformPoint(BasePnt)}
            tTrans.TransformPoints(MyBasePnt)


            Dim annoWidth As Single = GDoc.TransformDist2d(wt)
            Dim annoHeight As Single = GDoc.TransformDist2d(ht)

            MyBasePnt(0).X -= (MyBasePnt(0).X / 2)
            MyBasePnt(0).Y -= (MyBasePnt(0).Y / 2)

            If GDoc.IsPrinting Then
                Dim viewportCad As ISHPoint() = GDoc.GetViewPortCad

                Dim viewRect As ISHPoint() = New ISHPoint(4) {}
                viewRect(0) = viewportCad(0)
                viewRect(1) = New ISHPoint(viewportCad(1).X, viewportCad(0).Y, 0)
                viewRect(2) = viewportCad(1)
                viewRect(3) = New ISHPoint(viewportCad(0).X, viewportCad(1).Y, 0)
                viewRect(4) = viewportCad(0)

                Dim annoMyRect As ISHPoint() = New ISHPoint() {BasePnt, New ISHPoint(BasePnt.X + wt, BasePnt.Y), New ISHPoint(BasePnt.X + wt, BasePnt.Y + ht), New ISHPoint(BasePnt.X, BasePnt.Y + ht)}

                For i = 0 To 3
                    If ISH2DEngine.Math.Math.PointInArea(annoMyRect(i), viewRect) = 1 Then
                        Return True
                    End If
                Next
                Return True
            End If


            Dim vpRect As RectangleF = New RectangleF(MyViewPort(0).X, MyViewPort(0).Y, MyViewPort(1).X - MyViewPort(0).X, MyViewPort(1).Y - MyViewPort(0).Y)
            Dim annoRect As RectangleF = New RectangleF(MyBasePnt(0).X, MyBasePnt(0).Y, annoWidth, annoHeight)

            If annoRect.IntersectsWith(vpRect) Then
                Return True
            Else
                Return False
            End If
        Catch
            Return True
        End Try
    End Function

    Private Function GetThemeName(ByVal base As ISHGBase) As String
        Dim vThemeName As String = String.Empty
        If base.AttachedObjects IsNot Nothing Then
            Dim vGraphNode As ISHGraphNode = base.AttachedObjects
            vThemeName = vGraphNode.ThemeStr
        End If
        Return vThemeName
    End Function

    ''' <summary>
    ''' Resolves a placeholder to text for one element. The inner text is split on ";" into
    ''' alternatives that are tried left to right, and the first one with a non-empty value wins;
    ''' for "&amp;lt;NR;NAME&amp;gt;", NAME is looked up only when NR gives nothing. If no
    ''' alternative has a value, an empty string is returned.
    ''' </summary>
    Friend Shared Function GetPropValue(ByVal base As ISHGBase, ByVal tag As String, ByVal data As Dictionary(Of String, Dictionary(Of String, PropertyValue))) As String
        Dim propvalue As String = ""
        ' Tags arrive as "&lt;...&gt;", and both entities are 4 characters long, so only the
        ' inside is kept. Example: "&lt;NR;NAME&gt;" has 15 characters, and Substring(4, 7) gives
        ' "NR;NAME".
        tag = tag.Substring(4, tag.Length - 8)
        Dim taglist As String() = tag.Split(";")

        For Each onetag As String In taglist
            Dim taglistKey As String = onetag
            If taglistKey <> String.Empty Then
                ' Plain keys are looked up under the element's Name first and then under its RKV
                ' id. A Nothing value counts as empty, so the next source or alternative is still
                ' tried.
                If Not onetag.Contains("*") Then
                    'Erst bei Kante oder Raum versuchen
                    If data.ContainsKey(base.Name) AndAlso data(base.Name).ContainsKey(taglistKey) Then
                        propvalue = data(base.Name)(taglistKey).Value
                        If propvalue Is Nothing Then
                            propvalue = ""
                        End If
                    End If

                    'Wenn noch nichts enthalten ist, mal bei zugeordneten Elementen schauen
                    If propvalue = "" AndAlso data.ContainsKey(base.RKVId) AndAlso data(base.RKVId).ContainsKey(taglistKey) Then
                        If data(base.RKVId)(taglistKey).Value Is Nothing Then
                            propvalue = ""
                        Else
                            propvalue = data(base.RKVId)(taglistKey).Value.ToString
                        End If
                    End If
                Else
                    ' Keys containing * are matched with the VB Like operator against the property
                    ' names under both the Name and the RKV id. All matching values are sorted as
                    ' text and the first is taken, so for "B2" and "A7" the result is "A7".
                    Dim resultList = From datakey In data.Keys Where base.Name = datakey OrElse base.RKVId = datakey From propkey In data(datakey).Keys Where propkey Like taglistKey Select Value = data(datakey)(propkey).Value.ToString() Order By Value
                    Dim values() = resultList.ToArray

                    If values.Length > 0 Then
                        propvalue = values(0)
                    Else
                        propvalue = ""
                    End If
                End If
            End If

            If propvalue <> String.Empty Then
                'Wenn was gefunden wurde, nix mehr suchen
                Exit For
            End If
        Next

        Return propvalue
    End Function

    ''' <summary>
    ''' Adds each distinct placeholder that RegularEx finds in HTML to Tags, keyed by the matched
    ''' text. Keys already present are skipped, so calling it once per set gathers one entry per
    ''' placeholder across all sets.
    ''' </summary>
    Friend Shared Sub GetTags(ByVal HTML As String, ByVal RegularEx As Regex, ByVal Tags As Dictionary(Of String, Regex))
        Dim m As Text.RegularExpressions.Match = RegularEx.Match(HTML)

        Do While m.Success
            Dim key As String = m.Value
            If Not Tags.ContainsKey(key) Then
                ' The pattern escapes the leading & and turns * into a character class. For
                ' example, "&lt;R*&gt;" becomes "\&lt;R[*]&gt;", which matches a literal asterisk
                ' instead of treating it as a quantifier.
                Tags.Add(key, New Regex("\" & m.Value.Replace("*", "[*]")))
            End If
            m = m.NextMatch
        Loop
    End Sub

    ''' <summary>
    ''' DoWork handler of the build worker, which runs BuildAnnotations. An abort becomes a
    ''' cancelled run; other errors are logged but not shown.
    ''' </summary>
    Private Sub BuildAnnos_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles m_WorkerBuildAnnos.DoWork
        Try
            Call BuildAnnotations(CType(sender, AnnotateTask))
        Catch ex As Threading.ThreadAbortException
            System.Threading.Thread.ResetAbort() 'Only for Dev-Purposes ;)
            e.Cancel = True
        Catch ex As Exception
            LogHandler.LogError(GetType(ucAnnotate), ex.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when a build finishes. On success it fills the progress bar, re-enables the commands
    ''' and refreshes the view, which lets AnnoExtDraw paint the new labels after skipping while the
    ''' worker was busy. A cancelled run only resets the bar.
    ''' </summary>
    Private Sub BuildAnnos_Completed(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles m_WorkerBuildAnnos.RunWorkerCompleted
        If Not e.Cancelled Then
            pbBuildAnnos.Value = pbBuildAnnos.Maximum
            cmdUpdate.Enabled = True
            chkAnnotate.Enabled = True
            Call PlugInManager.RefreshDWFView()
        Else
            pbBuildAnnos.Value = 0
        End If
    End Sub

    ''' <summary>
    ''' Progress outside the bar's range is ignored, because assigning it to Value would throw.
    ''' </summary>
    Private Sub BuildAnnos_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles m_WorkerBuildAnnos.ProgressChanged
        If e.ProgressPercentage >= pbBuildAnnos.Minimum AndAlso e.ProgressPercentage <= pbBuildAnnos.Maximum Then
            pbBuildAnnos.Value = e.ProgressPercentage
        End If
    End Sub

    ''' <summary>
    ''' Walks the CSS box tree of a laid-out set and maps each placeholder, with its spaces removed,
    ''' to a word whose text contains it. A box's own words are checked before its children's, and
    ''' the first match found for a tag is kept.
    ''' </summary>
    Private Function GetReplaceableWords(ByVal ParentBox As CssBox, ByVal Tags As Dictionary(Of String, Regex)) As Dictionary(Of String, CssBoxWord)
        Dim WordList As New Dictionary(Of String, CssBoxWord)

        If ParentBox.Words.Count > 0 Then
            Dim MyResult = (From Word In ParentBox.Words From TagKey In Tags.Keys Where Word.Text.Contains(TagKey.Replace(" ", "")) Select TagKey, Word)

            If MyResult.Count > 0 Then
                For Each wordres In MyResult
                    If Not WordList.ContainsKey(wordres.TagKey) Then
                        WordList.Add(wordres.TagKey, wordres.Word)
                    End If
                Next
            End If
        End If

        'Add Child Words
        For Each box As CssBox In ParentBox.Boxes
            ' Recursion covers nested boxes; a tag already found at an outer level is not replaced
            ' by a deeper match.
            For Each Word In GetReplaceableWords(box, Tags)
                If Not WordList.ContainsKey(Word.Key) Then
                    WordList.Add(Word.Key, Word.Value)
                End If
            Next
        Next
        Return WordList
    End Function

    ''' <summary>
    ''' The positioning form opened most recently, kept so that selection changes can be forwarded
    ''' to it.
    ''' </summary>
    Private m_FormPositionierung As FPositionierung
    ''' <summary>
    ''' Per-element label overrides (offset, rotation, scaling, hidden), keyed by RKV id, "-" and
    ''' the upper-cased set name.
    ''' </summary>
    Private m_Positionierung As New Dictionary(Of String, Elementposition)

    ''' <summary>
    ''' Build pass run by the worker. It collects every placeholder of the active sets and resolves
    ''' each one for each graph element. Then, for each set and element, it fills the set's HTML
    ''' with that element's values, renders a clone and stores it in m_Annotations. Elements are
    ''' filtered per set by theme, layer and frozen state, and a clone is kept only if at least one
    ''' of its values is non-empty.
    ''' </summary>
    Private Sub BuildAnnotations(ByVal Worker As AnnotateTask)
        Dim TestBitmap As Bitmap = Nothing
        Dim TestGraphic As Graphics = Nothing
        Try
            LogHandler.LogDebug(GetType(ucAnnotate), "Start BuildAnnotations")
            ' The previous clones are disposed first. AnnoExtDraw waits while the worker is busy,
            ' so it never paints a mix of old and new labels.
            Call ClearBuildedAnnotations()

            Dim AnnoList As New List(Of AnnoBaseGroupHolder)

            ' Placeholders appear HTML-escaped in HTMLCode, for example "&lt;RAUM_ID&gt;". Only
            ' letters, digits, umlauts, ß, ; * space ( ) _ and - are allowed between the brackets.
            Dim ThemeWordRegEx As New Regex("\&lt;[a-zA-Z0-9;* ()äöüÄÖÜß_-]+&gt;")

            Dim AnnoTags As New Dictionary(Of String, Regex)
            Dim GDoc As ISHGDocument = ISH.XMLStructure.XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc

            ' Fresh collected data is fetched for each build, replacing whatever
            ' InternalDataChanged stored.
            m_CollectedData = PlugInManager.QueryInformation("CollectedData", "GarlaRen.DRARALIODataCollector", "Anno")

            Dim AnnoSets As IEnumerable(Of CAnnotationSet)
            ' The tag values are read under a lock on the collected-data dictionary. The active
            ' sets are copied into an array first, so list changes made on the UI thread during
            ' the build do not affect this pass.
            SyncLock (m_CollectedData)
                AnnoSets = m_AnnoSets.Where(Function(AnnoSet) AnnoSet.Active).ToArray

                For Each AnnoSet As CAnnotationSet In AnnoSets
                    GetTags(AnnoSet.HTMLCode, ThemeWordRegEx, AnnoTags)
                Next

                ' Pairs every graph element with every placeholder, resolves each pair through
                ' GetPropValue and groups the results by element; 200 elements and 3 placeholders
                ' give 600 lookups in 200 groups. ToArray runs the query inside the lock; a
                ' deferred query would do its lookups after End SyncLock.
                Dim AnnoGroups = (From base As ISHGBase In GDoc.GraphObjects
                                  From Tag In AnnoTags.Keys
                                  Select annoGroup = New AnnoBaseGroup(base, Tag, GetPropValue(base, Tag, m_CollectedData))
                                  Group By Base = annoGroup.Base Into Group).ToArray

                For Each AnnoGroup In AnnoGroups
                    AnnoList.Add(New AnnoBaseGroupHolder(AnnoGroup.Base, AnnoGroup.Group))
                Next
            End SyncLock


            Dim GraphicsUsage As Int64 = 0
            Dim BuildStartTime As Date = Now

            ' There is one progress step per set and element pair: 2 sets and 50 groups give j =
            ' 100, so each step adds 1 percent. With no active sets or no groups, j is 0 and the
            ' Double division gives infinity, but no step is ever reported.
            Dim j As Integer = AnnoSets.Count * AnnoList.Count
            Dim MaxProgress As Double = 100 / j
            Dim counter As Integer = 0

            ' A 1-by-1 bitmap provides a Graphics object for laying out and rendering the HTML;
            ' both are disposed in Finally.
            TestBitmap = New Bitmap(1, 1)
            TestGraphic = Graphics.FromImage(TestBitmap)

            For Each AnnoSet As CAnnotationSet In AnnoSets
                ' Each set's template is laid out once. Its placeholder words, and the original
                ' texts of the boxes that own them, are captured before any element's values are
                ' filled in.
                AnnoSet.InitialContainer = ISH.HTML.HtmlRenderer.GetInitialContainer(TestGraphic, AnnoSet.CleanHTMLCode, New PointF, 0)

                Dim ReplaceableWords As Dictionary(Of String, CssBoxWord) = GetReplaceableWords(AnnoSet.InitialContainer, AnnoTags)
                ' The original box texts let each element start again from the template, so values
                ' filled in for one element never carry over to the next.
                Dim OrgText As Dictionary(Of CssBox, String) = New Dictionary(Of CssBox, String)

                For Each Word In ReplaceableWords.Values
                    If Not OrgText.ContainsKey(Word.OwnerBox) Then
                        OrgText.Add(Word.OwnerBox, Word.OwnerBox.Text)
                    End If
                Next

                ' Element positions are reloaded from the database once for every active set.
                Call SetElementposition()

                For Each AnnoGroups In AnnoList
                    Dim vThemeName As String = String.Empty
                    If AnnoGroups.Base.AttachedObjects IsNot Nothing Then
                        Dim vGraphNode As ISHGraphNode = AnnoGroups.Base.AttachedObjects
                        vThemeName = vGraphNode.ThemeStr
                    End If

                    ' Theme and layer names are matched with Like, so patterns such as "Raum*"
                    ' work, and an empty pattern matches every element. Elements on frozen layers
                    ' are skipped unless the set allows drawing on them.
                    If vThemeName Like AnnoSet.ThemeName OrElse AnnoSet.ThemeName = String.Empty Then
                        If AnnoGroups.Base.Layer.Name Like AnnoSet.LayerName Or AnnoSet.LayerName = String.Empty Then
                            If Not AnnoGroups.Base.Layer.Frozen OrElse AnnoSet.DrawOnFrozenLayer Then
                                ' Each element gets its own clone of the set, and the layout sizes
                                ' are reset so the clone is measured again with the new text.
                                Dim NewAnnoSet As CAnnotationSet = AnnoSet.Clone
                                NewAnnoSet.InitialContainer.MaximumSize = SizeF.Empty

                                NewAnnoSet.InitialContainer.WordsSizeMeasured = False
                                NewAnnoSet.InitialContainer.ActualRight = 0
                                NewAnnoSet.InitialContainer.ActualBottom = 0

                                ' NewTexte holds the working text of each box for this element,
                                ' starting from the template text in OrgText. The word geometry is
                                ' zeroed below so that the renderer measures the replaced words
                                ' again.
                                Dim NewTexte As New Dictionary(Of CssBox, String)
                                Dim IsEmpty As Boolean = False

                                For Each GroupBase As AnnoBaseGroup In AnnoGroups.Group
                                    ' IsEmpty becomes True as soon as any placeholder has a value;
                                    ' it decides below whether the clone is rendered and stored.
                                    If GroupBase.Value <> String.Empty Then
                                        IsEmpty = True
                                    End If
                                    If ReplaceableWords.ContainsKey(GroupBase.Tag) Then
                                        If Not NewTexte.ContainsKey(ReplaceableWords(GroupBase.Tag).OwnerBox) Then
                                            NewTexte.Add(ReplaceableWords(GroupBase.Tag).OwnerBox, OrgText(ReplaceableWords(GroupBase.Tag).OwnerBox))
                                        End If
                                        ReplaceableWords(GroupBase.Tag).OwnerBox.WordsSizeMeasured = False
                                        ReplaceableWords(GroupBase.Tag).Bottom = 0
                                        ReplaceableWords(GroupBase.Tag).Left = 0
                                        ReplaceableWords(GroupBase.Tag).Right = 0
                                        ReplaceableWords(GroupBase.Tag).Height = 0
                                        ReplaceableWords(GroupBase.Tag).Width = 0
                                        ReplaceableWords(GroupBase.Tag).Top = 0
                                        ReplaceableWords(GroupBase.Tag).Size = SizeF.Empty
                                        ReplaceableWords(GroupBase.Tag).Bounds = RectangleF.Empty

                                        ' Tags are replaced with their spaces removed, the same
                                        ' form GetReplaceableWords searched for. Several tags in
                                        ' one box build up in the same NewTexte entry, so a box
                                        ' text "&lt;NR&gt; &lt;NAME&gt;" becomes "101 Büro" after
                                        ' both passes.
                                        NewTexte(ReplaceableWords(GroupBase.Tag).OwnerBox) = NewTexte(ReplaceableWords(GroupBase.Tag).OwnerBox).Replace(GroupBase.Tag.Replace(" ", ""), GroupBase.Value)
                                        ReplaceableWords(GroupBase.Tag).OwnerBox.Text = NewTexte(ReplaceableWords(GroupBase.Tag).OwnerBox)
                                    End If
                                Next

                                ' An element whose placeholders all resolved to empty gets no
                                ' label from this set.
                                If IsEmpty Then

                                    If Not NewAnnoSet.IsRendered Then
                                        BuildStartTime = Now
                                        Dim StartTime As Long = BuildStartTime.Ticks
                                        NewAnnoSet.RenderBitmap(TestGraphic)
                                        GraphicsUsage = GraphicsUsage + Now.Ticks - StartTime
                                    End If

                                    ' Clones are stored under the element's Name, which AnoExtDraw
                                    ' looks up for each graph element.
                                    If Not m_Annotations.ContainsKey(AnnoGroups.Base.Name) Then
                                        m_Annotations.Add(AnnoGroups.Base.Name, New List(Of CAnnotationSet))
                                    End If

                                    If Not m_Annotations(AnnoGroups.Base.Name).Contains(NewAnnoSet) Then
                                        m_Annotations(AnnoGroups.Base.Name).Add(NewAnnoSet)
                                    End If

                                    j = j + 1
                                End If
                            End If
                        End If
                    End If

                    ' The counter advances for every element, filtered or not, so the bar reaches
                    ' 100 after the last pair.
                    counter = counter + 1
                    Worker.ReportProgress(counter * MaxProgress)
                Next
            Next
            LogHandler.LogDebug(GetType(ucAnnotate), "Finish BuildAnnotations")

        Catch ex As InvalidOperationException
            'Nicht angeschlossen
        Catch ex As Threading.ThreadAbortException
            ' The abort is rethrown so BuildAnnos_DoWork can turn it into a cancelled run. An
            ' InvalidOperationException above ends the build without a message.
            Throw ex
        Catch ex As Exception
            LogHandler.ShowError(GetType(ucAnnotate), "Fehler beim Erstellen der Beschriftung!", ex)
        Finally
            If TestGraphic IsNot Nothing Then
                TestGraphic.Dispose()
            End If
            If TestBitmap IsNot Nothing Then
                TestBitmap.Dispose()
            End If
            TestGraphic = Nothing
            TestBitmap = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the whole position table into m_Positionierung. Missing values are read as 0, so a
    ''' missing Skalierung becomes 0, which AnnoExtDraw treats as unscaled. It is called from the
    ''' build worker and, through RefreshBeschriftung, on the UI thread.
    ''' </summary>
    Private Sub SetElementposition()
        Try
            Dim qry As String = "select isnull(xwert,0) as xwert,isnull(ywert,0) as ywert,isnull(rotation,0) as rotation,isnull(skalierung,0) as skalierung,rkv_id,beschriftung,isnull(hidden,0) as hidden"

            qry &= " from t_fm_elementposition "
            Dim dt As DataTable = m_datasource.RunQuery(qry)

            m_Positionierung.Clear()
            For Each r As DataRow In dt.Rows
                Dim e As Elementposition = New Elementposition
                e.xWert = CDbl(r("xwert"))
                e.yWert = CDbl(r("ywert"))
                e.Rotation = CDbl(r("Rotation"))
                e.Skalierung = CDbl(r("skalierung"))
                e.Hidden = CBool(r("hidden"))
                ' A second row with the same RKV id and label makes Add throw: loading stops
                ' there, the rows already read are kept and the error is shown.
                m_Positionierung.Add(r("rkv_id") & "-" & r("beschriftung").ToString.ToUpper, e)
            Next
        Catch ex As Threading.ThreadAbortException
            'Wird bei der Beschriftungsneuerstellung per Reset abgebrochen. 
        Catch ex As Exception
            LogHandler.ShowError(GetType(ucAnnotate), "Fehler beim Setzen der Positionen " & vbCrLf & ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' The current build worker. WithEvents attaches the DoWork, progress and completion handlers
    ''' to each new instance assigned here.
    ''' </summary>
    Private WithEvents m_WorkerBuildAnnos As AnnotateTask
    ''' <summary>
    ''' Set templates as loaded or created; each list view item's Tag refers to the same object.
    ''' </summary>
    Private m_AnnoSets As New List(Of CAnnotationSet)
    ''' <summary>
    ''' One-shot delay timer. The constructor turns AutoReset off and ResetTimer restarts it, so a
    ''' burst of changes leads to a single build 750 ms after the last one.
    ''' </summary>
    Private WithEvents m_TimerBuildAnnos As New Timers.Timer(750)

    ''' <summary>
    ''' The thread that constructed the control. The timer's Elapsed handler runs on another thread
    ''' and starts the build back on this one.
    ''' </summary>
    Private m_MainThread As System.Threading.Thread

    ''' <summary>
    ''' Starts a build. A running worker is cancelled and disposed first, so only the newest worker
    ''' stays referenced and raises the handlers.
    ''' </summary>
    Private Sub cmdBuildAnnotations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuildAnnotations.Click
        Try
            If m_WorkerBuildAnnos IsNot Nothing Then
                m_WorkerBuildAnnos.Cancel()
                m_WorkerBuildAnnos.Dispose()
                m_WorkerBuildAnnos = Nothing
            End If
            m_WorkerBuildAnnos = New AnnotateTask
            m_WorkerBuildAnnos.RunWorkerAsync()
        Catch ex As Exception
            LogHandler.LogError(GetType(ucAnnotate), ex.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Decodes a fixed set of HTML entities into characters or short text such as (c), then strips
    ''' any other short entity. The umlaut and ß entities are matched case-sensitively because
    ''' &amp;Auml; and &amp;auml; differ only in case; the rest ignore case. Any exception returns
    ''' the input unchanged.
    ''' </summary>
    Public Function ReplaceSpecialChars(ByVal OrgStr As String) As String
        Dim NewStr As String
        Try
            NewStr = Regex.Replace(OrgStr, "&auml;", "ä")
            NewStr = Regex.Replace(NewStr, "&Auml;", "Ä")
            NewStr = Regex.Replace(NewStr, "&ouml;", "ö")
            NewStr = Regex.Replace(NewStr, "&Ouml;", "Ö")
            NewStr = Regex.Replace(NewStr, "&uuml;", "ü")
            NewStr = Regex.Replace(NewStr, "&Uuml;", "Ü")
            NewStr = Regex.Replace(NewStr, "&szlig;", "ß")
            NewStr = Regex.Replace(NewStr, "&nbsp;", " ", RegexOptions.IgnoreCase)
            NewStr = Regex.Replace(NewStr, "&bull;", " * ", RegexOptions.IgnoreCase)
            NewStr = Regex.Replace(NewStr, "&lsaquo;", "<", RegexOptions.IgnoreCase)
            NewStr = Regex.Replace(NewStr, "&rsaquo;", ">", RegexOptions.IgnoreCase)
            NewStr = Regex.Replace(NewStr, "&trade;", "(tm)", RegexOptions.IgnoreCase)
            NewStr = Regex.Replace(NewStr, "&frasl;", "/", RegexOptions.IgnoreCase)
            ' &lt; and &gt; are decoded here, so "&lt;b&gt;" comes out as "<b>" and is not removed
            ' by the final pattern.
            NewStr = Regex.Replace(NewStr, "&lt;", "<", RegexOptions.IgnoreCase)
            NewStr = Regex.Replace(NewStr, "&gt;", ">", RegexOptions.IgnoreCase)
            NewStr = Regex.Replace(NewStr, "&copy;", "(c)", RegexOptions.IgnoreCase)
            NewStr = Regex.Replace(NewStr, "&reg;", "(r)", RegexOptions.IgnoreCase)
            ' This runs last and removes any other entity of 2 to 6 characters. Example:
            ' "&Auml;rger&hellip;" becomes "Ärger". Running it earlier would also remove the
            ' entities handled above.
            NewStr = Regex.Replace(NewStr, "&(.{2,6});", String.Empty, RegexOptions.IgnoreCase)
        Catch
            NewStr = OrgStr
        End Try
        Return NewStr
    End Function

    ''' <summary>
    ''' Edits from either annotation editor restart the build timer.
    ''' </summary>
    Private Sub AnnoEditFormClosed(ByVal sender As Object, ByVal e As System.EventArgs)
        Call ResetTimer()
    End Sub

    ''' <summary>
    ''' Creates an area set with an empty HTML template and an annotation model tied to its name.
    ''' Duplicates are checked against the lower-cased list key, so "Raum" and "raum" clash. The set
    ''' stays in memory only until SaveAnnoSets writes it.
    ''' </summary>
    Private Sub cmdNewAnnoSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNewAnnoSet.Click
        If txtAnnoSetName.Text <> String.Empty Then
            If lvAnnoSets.Items.ContainsKey(txtAnnoSetName.Text.ToLower) Then
                MsgBox("Eine Beschriftung mit dem selben Namen existiert bereits!", MsgBoxStyle.Information, "")
            Else
                Dim Item As ListViewItem = lvAnnoSets.Items.Add(txtAnnoSetName.Text.ToLower, txtAnnoSetName.Text, "")
                Dim AnnoSet As CAnnotationSet = New CAnnotationSet(txtAnnoSetName.Text, CAnnotationSet.ObjectTypeEnum.Area)
                AnnoSet.AnnotationModel = New CAnnotation
                AnnoSet.AnnotationModel.AnnoSetId = txtAnnoSetName.Text
                AnnoSet.HTMLCode = ""
                Item.Tag = AnnoSet
                ' Tag is set before Checked, so the ItemCheck handler finds the set and marks it
                ' active.
                Item.Checked = True

                m_AnnoSets.Add(AnnoSet)
            End If
            SetSessionValueAnnotions()
        Else
            MsgBox("Name für die Beschriftung muss eingegeben werden!", MsgBoxStyle.Information, "")
        End If
    End Sub


    Private Sub lvAnnoSets_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvAnnoSets.Resize

    End Sub

    ''' <summary>
    ''' Shows the selected set in the property grid; edits there restart the build timer through
    ''' prgAnno_PropertyValueChanged.
    ''' </summary>
    Private Sub lvAnnoSets_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvAnnoSets.SelectedIndexChanged
        If lvAnnoSets.SelectedItems.Count > 0 Then
            prgAnno.SelectedObject = lvAnnoSets.SelectedItems(0).Tag
        End If
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the check state changes, so Checked still holds the old value and its
    ''' negation is the new one. A Nothing Tag, as during LoadAnnoSets, leaves Active untouched. The
    ''' item is also selected and shown in the grid, and a build is scheduled.
    ''' </summary>
    Private Sub lvAnnoSets_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lvAnnoSets.ItemCheck
        Try
            lvAnnoSets.Items.Item(e.Index).Selected = True
            Dim selAnnoSet As CAnnotationSet = CType(lvAnnoSets.Items.Item(e.Index).Tag, CAnnotationSet)
            If selAnnoSet IsNot Nothing Then
                selAnnoSet.Active = Not lvAnnoSets.Items.Item(e.Index).Checked
                prgAnno.SelectedObject = lvAnnoSets.Items.Item(e.Index).Tag
                Call ResetTimer()
            End If
            Call SetSessionValueAnnotions()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' ItemChecked fires after the change, so CheckedItems is already up to date when the nudge
    ''' buttons are re-evaluated.
    ''' </summary>
    Private Sub lvAnnoSets_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvAnnoSets.ItemChecked
        Call EnableDisableFastPosEdit()
    End Sub

    ''' <summary>
    ''' After confirmation, deletes the selected set: its XML file in the Annotations folder under
    ''' the application data path, its entry in m_AnnoSets and its list item. Labels already built
    ''' remain in m_Annotations until the next build.
    ''' </summary>
    Private Sub cmdClearAnnos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearAnnos.Click
        Try
            If lvAnnoSets.SelectedItems.Count > 0 Then
                If MsgBox("Wollen Sie die Beschriftung wirklich löschen?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Beschrifutng löschen?") = MsgBoxResult.Yes Then
                    Dim DelAnnoSet As CAnnotationSet = CType(lvAnnoSets.SelectedItems.Item(0).Tag, CAnnotationSet)

                    Dim CleanAppPath = PlugInLib.PlugInManager.AppDataPath
                    Dim AnnoPath = System.IO.Path.Combine(CleanAppPath, "Annotations")

                    If (System.IO.File.Exists(System.IO.Path.Combine(AnnoPath, DelAnnoSet.Name & ".xml"))) Then
                        System.IO.File.Delete(System.IO.Path.Combine(AnnoPath, DelAnnoSet.Name & ".xml"))
                    End If

                    m_AnnoSets.Remove(DelAnnoSet)
                    DelAnnoSet = Nothing
                    lvAnnoSets.SelectedItems.Item(0).Remove()
                End If
            End If
            Call SetSessionValueAnnotions()
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Renames a set. e.Label is Nothing when the edit ends without a change. A blank name, or one
    ''' whose lower-case form is already a list key, cancels the edit. The XML file is moved to the
    ''' new name first, then the set, its list key and its model's AnnoSetId are updated and every
    ''' set is saved. Any error also cancels the edit.
    ''' </summary>
    Private Sub lvAnnoSets_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles lvAnnoSets.AfterLabelEdit
        Try
            If Not e.Label Is Nothing Then
                If Trim(e.Label) <> String.Empty AndAlso Not lvAnnoSets.Items.ContainsKey(e.Label.ToLower) Then


                    Dim eAnno As CAnnotationSet = CType(lvAnnoSets.Items(e.Item).Tag, CAnnotationSet)

                    Dim CleanAppPath = PlugInLib.PlugInManager.AppDataPath
                    Dim AnnoPath = System.IO.Path.Combine(CleanAppPath, "Annotations")

                    Dim oldfile = System.IO.Path.Combine(AnnoPath, eAnno.Name & ".xml")
                    Dim newfile = System.IO.Path.Combine(AnnoPath, e.Label & ".xml")
                    If System.IO.File.Exists(oldfile) Then
                        System.IO.File.Move(oldfile, newfile)
                    End If

                    eAnno.Name = e.Label
                    lvAnnoSets.Items(e.Item).Name = e.Label.ToLower
                    eAnno.AnnotationModel.AnnoSetId = eAnno.Name

                    Call SaveAnnoSets()
                Else
                    MsgBox("Name darf nicht leer sein, oder ist bereits vorhanden!", MsgBoxStyle.Critical, "")
                    e.CancelEdit = True
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler beim umbenennen der Beschriftung!", MsgBoxStyle.Critical, "Beschriftung umbenennen...")
            e.CancelEdit = True
        End Try
    End Sub

    ''' <summary>
    ''' Any property edit restarts the build timer, so the change appears after the delay.
    ''' </summary>
    Private Sub prgAnno_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles prgAnno.PropertyValueChanged
        Call ResetTimer()
    End Sub

    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdate.Click
        Dim annoEditor As UIEditors.MultiSelectEditorClass
        Try
            For Each annolist As List(Of CAnnotation) In m_LineAnnotations.Values
                For Each Annotation As CAnnotation In annolist
                    Dim hlpAnno As CAnnotationSet = CType(lvAnnoSets.Items(Annotation.AnnoSetId).Tag, CAnnotationSet)

                    Annotation.CadScale = hlpAnno.AnnotationModel.CadScale
                    Annotation.OffsetX = hlpAnno.AnnotationModel.OffsetX
                    Annotation.OffsetY = hlpAnno.AnnotationModel.OffsetY
                    Annotation.CadFontSize = hlpAnno.AnnotationModel.CadFontSize

                Next
            Next
        Catch ex As Exception
            annoEditor = New UIEditors.MultiSelectEditorClass
        End Try
    End Sub

    Private Sub cmdSaveAnnoSets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveAnnoSets.Click
        Call SaveAnnoSets()
    End Sub

    ''' <summary>
    ''' Writes every set in the list to "&lt;Name&gt;.xml" in the Annotations folder, creating the
    ''' folder if needed, and then republishes the active sets. An error stops at the failing set
    ''' and is shown; the sets before it have already been written.
    ''' </summary>
    Private Sub SaveAnnoSets()
        Try
            Dim CleanAppPath = PlugInLib.PlugInManager.AppDataPath
            Dim AnnoPath = System.IO.Path.Combine(CleanAppPath, "Annotations")

            If Not System.IO.Directory.Exists(AnnoPath) Then
                System.IO.Directory.CreateDirectory(AnnoPath)
            End If


            For Each AnnoItem As ListViewItem In lvAnnoSets.Items
                Dim Anno As CAnnotationSet = CType(AnnoItem.Tag, CAnnotationSet)

                Dim AnnoFileName As String = System.IO.Path.Combine(AnnoPath, Anno.Name) & ".xml"

                Dim mySerializer As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(CAnnotationSet))
                ' The set is serialized before its old file is deleted, so a set that cannot be
                ' serialized keeps its old file.
                Dim mySerialized As New System.IO.MemoryStream
                mySerializer.Serialize(mySerialized, Anno)

                If System.IO.File.Exists(AnnoFileName) Then
                    System.IO.File.Delete(AnnoFileName)
                End If

                ' The path was just cleared, so OpenOrCreate makes a new file and no bytes from a
                ' longer old version can remain.
                Dim myFileStream As System.IO.FileStream = New System.IO.FileStream(AnnoFileName, IO.FileMode.OpenOrCreate)
                mySerialized.WriteTo(myFileStream)
                myFileStream.Close()
                myFileStream.Dispose()
            Next
            SetSessionValueAnnotions()
        Catch ex As Exception
            MsgBox("Fehler beim speichern der Beschriftungssätze!" & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Loads every *.xml file in the Annotations folder as a set, adds it to the list view and to
    ''' m_AnnoSets, and publishes the active set names. A file that fails to deserialize ends
    ''' loading at that file with a message; the inner Finally still closes its stream.
    ''' </summary>
    Private Sub LoadAnnoSets()
        Try
            Dim CleanAppPath = PlugInLib.PlugInManager.AppDataPath
            Dim AnnoPath = System.IO.Path.Combine(CleanAppPath, "Annotations")

            If Not System.IO.Directory.Exists(AnnoPath) Then
                System.IO.Directory.CreateDirectory(AnnoPath)
            End If

            Dim filepath As String, filelist() As String
            filelist = System.IO.Directory.GetFiles(AnnoPath, "*.xml")
            For Each filepath In filelist
                Dim myFileStream As System.IO.FileStream = New System.IO.FileStream(filepath, IO.FileMode.Open)
                Dim mySerializer As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(CAnnotationSet))
                ' Call the Deserialize method and cast to the object type.
                Dim Anno As CAnnotationSet
                Try
                    Anno = CType(mySerializer.Deserialize(myFileStream), CAnnotationSet)
                Finally
                    myFileStream.Close()
                    myFileStream.Dispose()
                End Try

                'Alte Annotations-Files compatible machen
                If Anno.HTMLCode = String.Empty Then
                    Anno.GetHTMLFromOld()
                End If

                ' Loaded items are keyed by the name as stored, not lower-cased as in
                ' cmdNewAnnoSet.
                Dim Item As ListViewItem = lvAnnoSets.Items.Add(Anno.Name, Anno.Name, "")
                ' Checked is set before Tag, so the ItemCheck handler finds no set and keeps the
                ' Active value read from the file.
                Item.Checked = Anno.Active
                Item.Tag = Anno


                m_AnnoSets.Add(Anno)

            Next
            SetSessionValueAnnotions()
        Catch ex As Exception
            MsgBox("Fehler beim laden der Beschriftungssätze!" & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Publishes the names of the active sets under sender "Annotate". The key is first set to
    ''' Nothing; it stays Nothing when there are no sets and otherwise receives the list.
    ''' OnSessionValueChanged ignores these posts because of their sender.
    ''' </summary>
    Private Sub SetSessionValueAnnotions()
        SessionService.Set("Annotate", "Annotate_SetActiveAnnotate", Nothing)
        If m_AnnoSets IsNot Nothing AndAlso m_AnnoSets.Count > 0 Then
            Dim SchemaStrList As New List(Of String)
            For Each AnnoSet As CAnnotationSet In m_AnnoSets
                If AnnoSet.Active Then
                    SchemaStrList.Add(AnnoSet.Name)
                End If
            Next
            SessionService.Set("Annotate", "Annotate_SetActiveAnnotate", SchemaStrList)
        End If
    End Sub

    ''' <summary>
    ''' Disposes every built clone and empties m_Annotations, then forces a garbage collection so
    ''' the released resources are reclaimed at once. Errors are swallowed.
    ''' </summary>
    Private Sub ClearBuildedAnnotations()
        Try
            For Each TempLst As List(Of CAnnotationSet) In m_Annotations.Values
                For Each TempObj As CAnnotationSet In TempLst
                    TempObj.Dispose()
                Next
            Next
            m_Annotations.Clear()
            GC.Collect()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Starts in-place editing; lvAnnoSets_AfterLabelEdit receives the result.
    ''' </summary>
    Private Sub mnuRenameAnno_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRenameAnno.Click
        Try
            If lvAnnoSets.SelectedItems.Count > 0 Then
                lvAnnoSets.SelectedItems(0).BeginEdit()
            End If
        Catch
        End Try
    End Sub



    ''' <summary>
    ''' Called when the collected data changes. Invoke runs InternalDataChanged on the control's
    ''' thread and passes the new data as its sender argument.
    ''' </summary>
    Public Overrides Sub CollectedDataChanged(ByVal sender As Object)
        Dim tdata As Object = PlugInManager.QueryInformation("CollectedData", "GarlaRen.DRARALIODataCollector", "Annotate")
        Me.Invoke(New EventHandler(AddressOf InternalDataChanged), New Object() {tdata, Nothing})
    End Sub


    ''' <summary>
    ''' Stores the data passed as sender and schedules a build; BuildAnnotations fetches its own
    ''' copy again when it runs.
    ''' </summary>
    Private Sub InternalDataChanged(ByVal sender As Object, ByVal e As EventArgs)
        m_CollectedData = sender
        Call ResetTimer()
    End Sub

    ''' <summary>
    ''' Opens the Beschriften topic of the compiled help file in the Help folder under the
    ''' application data path.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHelp.Click
        Dim strHelp As String = System.IO.Path.Combine(PlugInLib.PlugInManager.AppDataPath, "Help\Hilfesystem.chm")
        Help.ShowHelp(Me, strHelp, HelpNavigator.Topic, "ms-its:hilfesystem.chm::/Beschriften.chm::/Beschriften.htm#BeschriftenUeberschrift")
    End Sub

    ''' <summary>
    ''' Runs on a timer thread when the delay expires and starts the build through the dispatcher of
    ''' the constructing thread. The two-element array supplies Nothing for sender and e, and Invoke
    ''' waits until the click handler has returned.
    ''' </summary>
    Private Sub m_TimerBuildAnnos_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles m_TimerBuildAnnos.Elapsed
        Dim cbdelegate As New Action(Of Object, EventArgs)(AddressOf cmdBuildAnnotations_Click)
        Dim mainDispatcher As System.Windows.Threading.Dispatcher = System.Windows.Threading.Dispatcher.FromThread(m_MainThread)

        mainDispatcher.Invoke(cbdelegate, New Object(1) {})
    End Sub

    ''' <summary>
    ''' Records the constructing thread for the timer callback and makes the timer one-shot.
    ''' </summary>
    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_TimerBuildAnnos.AutoReset = False

        m_MainThread = System.Threading.Thread.CurrentThread
    End Sub

    ''' <summary>
    ''' Stopping before starting restarts the full 750 ms interval, so changes at 0, 300 and 600 ms
    ''' lead to one build about 1350 ms after the first change.
    ''' </summary>
    Private Sub ResetTimer()
        m_TimerBuildAnnos.[Stop]()
        m_TimerBuildAnnos.Start()

    End Sub

    ''' <summary>
    ''' Keeps the single name column just inside the list's width.
    ''' </summary>
    Private Sub lvAnnoSets_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvAnnoSets.SizeChanged
        colhName.Width = lvAnnoSets.Size.Width - 4
    End Sub

    ''' <summary>
    ''' While the list lacks focus, the selected item is painted in highlight colours so the
    ''' selection stays visible; GotFocus restores the normal colours.
    ''' </summary>
    Private Sub lvAnnoSets_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvAnnoSets.LostFocus
        If lvAnnoSets.SelectedItems.Count > 0 Then
            lvAnnoSets.SelectedItems.Item(0).BackColor = SystemColors.Highlight
            lvAnnoSets.SelectedItems.Item(0).ForeColor = SystemColors.Window
        End If
    End Sub

    Private Sub lvAnnoSets_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvAnnoSets.GotFocus
        If lvAnnoSets.SelectedItems.Count > 0 Then
            lvAnnoSets.SelectedItems.Item(0).BackColor = SystemColors.Window
            lvAnnoSets.SelectedItems.Item(0).ForeColor = SystemColors.WindowText
        End If
    End Sub

    ''' <summary>
    ''' Opens a non-modal positioning form for the focused set, passing the data source and the RKV
    ''' ids of the current selection. The form's RefreshBeschriftung event reloads positions and
    ''' repaints. Each use opens a new form, and m_FormPositionierung then refers to the latest one.
    ''' </summary>
    Private Sub cmnuPositionEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuPositionEdit.Click
        Try
            If lvAnnoSets.SelectedItems.Count = 1 Then

                m_FormPositionierung = New FPositionierung(m_datasource, lvAnnoSets.FocusedItem.Name)
                m_FormPositionierung.Text = "Positionierung"
                m_FormPositionierung.Icon = Icon.FromHandle(My.Resources.PlugInIcon.GetHicon)
                m_FormPositionierung.StartPosition = FormStartPosition.CenterParent

                Dim elemente As String() = ISH.BLL.Common.ObjectKeyProvider.GetRKVIds_FromCurrentSel_Arr("*")
                m_FormPositionierung.SelectedElemente = elemente
                AddHandler m_FormPositionierung.RefreshBeschriftung, AddressOf RefreshBeschriftung
                m_FormPositionierung.Show()
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(ucAnnotate), "Fehler bei der Positionierung " & vbCrLf & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies changed positions without a rebuild: the positions are reloaded, the draw delegate
    ''' is registered and the view is refreshed, so AnnoExtDraw uses the new offsets at once. A
    ''' build is scheduled only when nothing has been built yet.
    ''' </summary>
    Private Sub RefreshBeschriftung()
        Call SetElementposition()
        chkAnnotate.BackColor = Color.FromArgb(255, 192, 192)

        Call ISH.XMLStructure.XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.SetExternalDrawObjectsDelegate("AnnoHandler", AddressOf AnnoExtDraw, 999)

        If m_Annotations Is Nothing OrElse m_Annotations.Count = 0 Then
            Call ResetTimer()
        End If
        Call PlugInManager.RefreshDWFView()
        Call SessionService.[Set]("Annotate", "Annotate_SetAnnotateOnOff", chkAnnotate.Checked)
    End Sub

    ''' <summary>
    ''' The nudge buttons need at least one checked set, at least one selected element and a group
    ''' level of 100 or less.
    ''' </summary>
    Private Sub EnableDisableFastPosEdit()
        'Wenn beschriftung ausgewählt und Active ist dann kann die positionierung auch verwendet werden
        Dim enable As Boolean? = If(Me.lvAnnoSets.CheckedItems.Count > 0 AndAlso PlugInLib.PlugInManager.Instance.SecurityProvider.GetInheritedSecPolicy("Beschriften").GroupLevel <= 100, XMLDocument.XMLDoc.CurrentXMLDoc?.GraphDoc?.SelectedObjects?.Count > 0, False)
        ' The null-conditional chain yields Nothing when there is no current document or selection
        ' list; enable is then Nothing and the buttons keep their current state.
        If enable.HasValue Then
            cmdEditPosXPos.Enabled = enable
            cmdEditPosXNeg.Enabled = enable
            cmdEditPosYPos.Enabled = enable
            cmdEditPosYNeg.Enabled = enable
            cmdEditPosRotCW.Enabled = enable
            cmdEditPosRotCCW.Enabled = enable
            cmdEditPosScalePos.Enabled = enable
            cmdEditPosScaleNeg.Enabled = enable
        End If
    End Sub

    ''' <summary>
    ''' Nudge step sizes. AnnoExtDraw divides positions by 10, so a position step of 0.25 moves the
    ''' label 0.025 CAD units. Rotation steps are in degrees, and scale steps change the multiplier
    ''' applied to the screen font size.
    ''' </summary>
    Private Const FastEditPosCoordInc As Double = 0.25
    Private Const FastEditRotInc As Double = 15
    Private Const FastEditScaleInc As Double = 0.1
    Private Sub cmdEditPosXPos_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEditPosXPos.Click
        ApplyFastEditValueChange(Sub(row) row("xWert") += FastEditPosCoordInc)
    End Sub

    Private Sub cmdEditPosXNeg_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEditPosXNeg.Click
        ApplyFastEditValueChange(Sub(row) row("xWert") -= FastEditPosCoordInc)
    End Sub

    Private Sub cmdEditPosYPos_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEditPosYPos.Click
        ApplyFastEditValueChange(Sub(row) row("yWert") += FastEditPosCoordInc)
    End Sub

    Private Sub cmdEditPosYNeg_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEditPosYNeg.Click
        ApplyFastEditValueChange(Sub(row) row("yWert") -= FastEditPosCoordInc)
    End Sub

    Private Sub cmdEditPosRotCW_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEditPosRotCW.Click
        ApplyFastEditValueChange(Sub(row)
                                     row("Rotation") += FastEditRotInc
                                     ' Mod keeps the angle within one turn: 345 plus 15 gives 360,
                                     ' which wraps to 0.
                                     row("Rotation") = row("Rotation") Mod 360
                                 End Sub)
    End Sub

    Private Sub cmdEditPosRotCCW_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEditPosRotCCW.Click
        ApplyFastEditValueChange(Sub(row)
                                     row("Rotation") -= FastEditRotInc
                                     ' VB Mod keeps the sign of the dividend, so one step back
                                     ' from 0 gives -15 rather than 345.
                                     row("Rotation") = row("Rotation") Mod 360
                                 End Sub)
    End Sub

    Private Sub cmdEditPosScalePos_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEditPosScalePos.Click
        ApplyFastEditValueChange(Sub(row) row("Skalierung") += FastEditScaleInc)
    End Sub

    Private Sub cmdEditPosScaleNeg_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEditPosScaleNeg.Click
        ' Scaling can drop to 0 or below, and AnnoExtDraw then draws the label unscaled; values
        ' above 10 are ignored the same way.
        ApplyFastEditValueChange(Sub(row) row("Skalierung") -= FastEditScaleInc)
    End Sub

    Private Sub cmdEditPosUnHide_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEditPosUnHide.Click
        ' Toggles hiding. AnnoExtDraw skips a hidden label, but its other position values are
        ' kept.
        ApplyFastEditValueChange(Sub(row) row("Hidden") = Not row("Hidden"))
    End Sub

    Private Sub cmdEditPosReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEditPosReset.Click
        If MsgBox("Wollen Sie alle Werte der gewählten Elemente zurücksetzen?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Zurücksetzen...") = MsgBoxResult.Yes Then
            ApplyFastEditValueChange(Sub(row)
                                         row("xWert") = 0
                                         row("yWert") = 0
                                         row("Rotation") = 0
                                         ' A reset stores scaling 1, which draws the same as the 0
                                         ' read for a missing value.
                                         row("Skalierung") = 1
                                         row("Hidden") = False
                                     End Sub)
        End If
    End Sub

    Private Delegate Sub FastEditPosValueCallback(ByVal row As DataRow)

    ''' <summary>
    ''' Applies one change to the position row of each selected element for each checked set, then
    ''' repaints once. A missing row is first inserted with offset 0, rotation 0, scaling 1 and not
    ''' hidden, then read back before the change. Example: 3 selected elements and 2 checked sets
    ''' update 6 rows. Elements without an RKV id are skipped, and each write records the current
    ''' user's id.
    ''' </summary>
    Private Sub ApplyFastEditValueChange(ByVal callback As FastEditPosValueCallback)
        Dim userid As Integer = PlugInLib.PlugInManager.Instance.SecurityProvider.CurrentUser.ID

        For Each selitem As ISHGBase In XMLDocument.XMLDoc.CurrentXMLDoc?.GraphDoc?.SelectedObjects
            For Each annoset As Object In lvAnnoSets.CheckedItems
                Dim setname As String = CType(annoset.Tag, CAnnotationSet).Name
                If selitem.RKVId <> String.Empty Then
                    Dim row As DataRow = ISH.BLL.FMAnnotate.SelectElementPosition(m_datasource, selitem.RKVId, setname)
                    If row Is Nothing Then
                        ISH.BLL.FMAnnotate.InsertElementPosition(m_datasource, selitem.RKVId, setname, 0, 0, 0, 1, False, userid)
                        row = ISH.BLL.FMAnnotate.SelectElementPosition(m_datasource, selitem.RKVId, setname)
                    End If
                    callback(row)
                    ISH.BLL.FMAnnotate.UpdateElementPosition(m_datasource, row, userid)
                End If
            Next
        Next

        ' One refresh after all rows are written reloads m_Positionierung, so the nudge shows
        ' without a rebuild.
        RefreshBeschriftung()
    End Sub

    ''' <summary>
    ''' One placeholder of one element, together with the value GetPropValue resolved for it.
    ''' </summary>
    Private Class AnnoBaseGroup
        Public Property Base As ISHGBase
        Public Property Tag As String
        Public Property Value As String

        Public Sub New(ByVal base As ISHGBase, ByVal tag As String, ByVal value As String)
            Me.Base = base
            Me.Tag = tag
            Me.Value = value
        End Sub
    End Class

    ''' <summary>
    ''' An element with all of its placeholder values, as produced by the grouping in
    ''' BuildAnnotations.
    ''' </summary>
    Private Class AnnoBaseGroupHolder
        Public Property Base As ISHGBase
        Public Property Group As IEnumerable(Of AnnoBaseGroup)
        Public Sub New(ByVal base As ISHGBase, ByVal group As IEnumerable(Of AnnoBaseGroup))
            Me.Base = base
            Me.Group = group
        End Sub
    End Class
End Class
