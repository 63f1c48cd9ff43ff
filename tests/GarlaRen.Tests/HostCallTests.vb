Imports ISH
Imports ISH.PlugInLib

Public Class HostCallTests
    Inherits HostTest

    <Fact>
    Public Sub DocumentSelectionPublishedAndCollectedDataReachThePanel()
        ' The layer list is emptied, AnnoHandler is set to Nothing and the timer is stopped, so
        ' every later assert can pass only because opening the drawing restores it.
        Annotate.chkAnnotate.Checked = True
        LayerListTypeConverter.Values = ""
        Plan.SetExternalDrawObjectsDelegate("AnnoHandler", Nothing, 999)
        RebuildTimer.Stop()
        ' Opening the plan refills the layer list as the layer names joined by semicolons and
        ' loads the rooms' database block points. R003 is missing from them, just as its
        ' RKVDatenbank base point is 0,0 elsewhere. The panel keeps the collector's very object
        ' (Assert.Same) and starts the rebuild timer.
        PlugInManager.Instance.OpenDrawing(RepoPath("stubs/sample/plan.xml"))
        Assert.Equal("A_ARBEITSPLATZ;R_ARCHIV;R_RAUM", LayerListTypeConverter.Values)
        Assert.True(Plan.HasExternalDrawObjectsDelegate("AnnoHandler"))
        Assert.Equal({"LG0001GB01EG01R001", "LG0001GB01EG01R002"}, CType(Priv(Annotate, "m_RKVBlockPoints"), Dictionary(Of String, ISHGeometrics.ISHPoint)).Keys)
        Assert.Same(PlugInManager.Instance.QueryInformation("CollectedData", "GarlaRen.DRARALIODataCollector", "Test"), Priv(Annotate, "m_CollectedData"))
        Assert.True(RebuildTimer.Enabled)

        ' The fast-edit buttons follow the selection. They are disabled with nothing selected and
        ' enabled once an element is.
        Assert.False(Annotate.cmdEditPosXPos.Enabled)
        PlugInManager.Instance.SelectObjects({Element("F1")})
        Assert.True(Annotate.cmdEditPosXPos.Enabled)

        RebuildTimer.Stop()
        ' A Raumbuch publication of "Raum", even with no value, restarts the rebuild timer.
        PlugInManager.Instance.PublishInformation("*", "Raumbuch", "Raum", Nothing)
        Assert.True(RebuildTimer.Enabled)
    End Sub

    <Fact>
    Public Sub SessionValuesOfOtherPlugInsSwitchAndCheckTemplatesAndTheActiveListIsPublished()
        ' A value set by "Raumbuch" checks the box, and the panel stores back a Boolean True. The
        ' same key set to "False" by "Annotate" leaves the box checked.
        SessionService.Set("Raumbuch", "Annotate_SetAnnotateOnOff", "True")
        Assert.True(Annotate.chkAnnotate.Checked)
        Assert.Equal(True, SessionService.Get("Annotate_SetAnnotateOnOff"))
        SessionService.Set("Annotate", "Annotate_SetAnnotateOnOff", "False")
        Assert.True(Annotate.chkAnnotate.Checked)

        ' The schema "ARBEITSPLATZ" checks "Arbeitsplatz" despite the different case and unchecks
        ' the others. The checked names are then published as Annotate_SetActiveAnnotate.
        SessionService.Set("Raumbuch", "Annotate_SetSelectedSchema", "ARBEITSPLATZ")
        Assert.True(Template("Arbeitsplatz").Checked)
        Assert.False(Template("Raumnummer").Checked)
        Assert.Equal({"Arbeitsplatz"}, CType(SessionService.Get("Annotate_SetActiveAnnotate"), List(Of String)))

        ' Unlike the schema, the active list compares names case-sensitively.
        SessionService.Set("Raumbuch", "Annotate_SetActiveAnnotate", New List(Of String) From {"Raumnummer", "arbeitsplatz"})
        Assert.True(Template("Raumnummer").Checked)
        Assert.False(Template("Arbeitsplatz").Checked)
    End Sub
End Class

Public Class SpecialCharsTests
    <Fact>
    Public Sub EntitiesBecomeText()
        ' In the expected text "&amp;" leaves nothing between its two spaces, and the capitalised
        ' "&COPY;" is still recognised.
        Dim panel As New ucAnnotate
        Assert.Equal("<Raum>  Flur", panel.ReplaceSpecialChars("&lt;Raum&gt; &amp; Flur"))
        Assert.Equal("Ärger über  * (c)", panel.ReplaceSpecialChars("&Auml;rger &uuml;ber&nbsp;&bull;&COPY;&hellip;"))
    End Sub
End Class

Public Class DataCollectorTests
    Inherits HostTest

    <Fact>
    Public Sub CollectedDataHoldsEachElementsValuesAndItsDatabaseRow()
        ' Entries are keyed by element name ("F1") and also by database id (the workplace
        ' "…AP01"). Each value carries its category name and visibility.
        Dim data As Dictionary(Of String, Dictionary(Of String, PropertyValue)) = CType(PlugInManager.Instance.QueryInformation("CollectedData", "GarlaRen.DRARALIODataCollector", "Test"), Dictionary(Of String, Dictionary(Of String, PropertyValue)))
        Assert.Equal("R_RAUM", data("F1")("EBENE").Value)
        Assert.Equal(30.0, data("F1")("FLAECHE").Value)
        Assert.Equal("Kante oder Raum", data("F1")("NAME").CategoryDisplayName)
        Assert.True(data("F1")("NAME").Visible)
        Assert.Equal("Meier", data("LG0001GB01EG01R001AP01")("NUTZER").Value)
        Assert.Equal("1.01", ucAnnotate.GetPropValue(Element("F1"), "&lt;TUERSNR&gt;", data))
        ' For the symbol S1, the placeholder with two names separated by ";" resolves to "AP-01".
        Assert.Equal("AP-01", ucAnnotate.GetPropValue(Element("S1"), "&lt;TUERSNR;AP_NR&gt;", data))

        ' Without a current document the collector returns an empty dictionary rather than the
        ' previous drawing's data.
        XMLStructure.XMLDocument.XMLDoc.CurrentXMLDoc = Nothing
        Assert.Empty(CType(PlugInManager.Instance.QueryInformation("CollectedData", "GarlaRen.DRARALIODataCollector", "Test"), IDictionary))
    End Sub
End Class
