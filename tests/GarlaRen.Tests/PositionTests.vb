Imports ISH.PlugInLib

Public Class PositionTests
    Inherits HostTest

    ''' <summary>
    ''' SingleOrDefault gives Nothing when no row exists and throws on two rows, so a duplicate
    ''' insert also fails the test.
    ''' </summary>
    Private Function StoredRow(ByVal rkvId As String) As DataRow
        Return DataSource.RunQuery("select * from t_fm_elementposition where beschriftung = 'Raumnummer' and rkv_id = '" & rkvId & "'").Rows.Cast(Of DataRow).SingleOrDefault
    End Function

    ''' <summary>
    ''' Values are rounded to six places so that sums such as 0.9 or 1.4 compare exactly.
    ''' </summary>
    Private Shared Function Values(ByVal row As DataRow) As Double()
        Return {"xwert", "ywert", "rotation", "skalierung"}.Select(Function(c) Math.Round(CDbl(row(c)), 6)).ToArray
    End Function

    <Fact>
    Public Sub FastEditStepsTheStoredRowOfEachSelectedElementAndResetAsksFirst()
        ' Each button applies one step to every selected element: x +0.25, rotation +15, scale
        ' -0.1. F1 starts at 0,0,0,1 and ends at 0.25,0,15,0.9. F2 starts from its stored
        ' 10,-5,15,1.5 and ends at 10.25,-5,30,1.4.
        PlugInManager.Instance.SelectObjects({Element("F1"), Element("F2")})
        Annotate.cmdEditPosXPos.PerformClick()
        Annotate.cmdEditPosRotCW.PerformClick()
        Annotate.cmdEditPosScaleNeg.PerformClick()
        Annotate.cmdEditPosUnHide.PerformClick()

        ' F1 had no row: it is inserted with neutral values first.
        Dim f1 As DataRow = StoredRow("LG0001GB01EG01R001")
        Assert.Equal({0.25, 0, 15, 0.9}, Values(f1))
        Assert.True(CBool(f1("hidden")))
        Assert.Equal(1, f1("cruid"))
        Dim f2 As DataRow = StoredRow("LG0001GB01EG01R002")
        Assert.Equal({10.25, -5, 30, 1.4}, Values(f2))
        ' The panel reloads the positions it draws with.
        Assert.Equal(10.25, CType(Priv(Annotate, "m_Positionierung"), Dictionary(Of String, Elementposition))("LG0001GB01EG01R002-RAUMNUMMER").xWert)

        ' With No the row keeps its values. With Yes it returns to 0,0,0,1 and is not hidden. The
        ' two questions are the only messages recorded.
        MessageAnswer = DialogResult.No
        Annotate.cmdEditPosReset.PerformClick()
        Assert.Equal(10.25, StoredRow("LG0001GB01EG01R002")("xwert"))
        MessageAnswer = DialogResult.Yes
        Annotate.cmdEditPosReset.PerformClick()
        f2 = StoredRow("LG0001GB01EG01R002")
        Assert.Equal({0.0, 0, 0, 1}, Values(f2))
        Assert.False(CBool(f2("hidden")))
        Assert.Equal(2, Messages.Count)
    End Sub

    <Fact>
    Public Sub PositioningDialogListsEditsAndSavesThePositions()
        ' The dialog lists only the selected element's row. Its xwert comes back as the string
        ' "10".
        PlugInManager.Instance.SelectObjects({Element("F2")})
        Annotate.lvAnnoSets.FocusedItem = Template("Raumnummer")
        Annotate.cmnuPositionEdit.PerformClick()
        Dim form As FPositionierung = CType(Priv(Annotate, "m_FormPositionierung"), FPositionierung)
        Pump()
        Dim listed = Function() CType(form.dgPosition.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("rkv_id"))).ToArray
        Assert.Equal({"LG0001GB01EG01R002"}, listed())
        Assert.Equal("10", CType(form.dgPosition.DataSource, DataTable).Rows(0)("xwert"))

        ' The list follows a new selection without being reopened. The check boxes widen it to 4
        ' rooms, then 5, and the workplace box shows only the two workplace ids.
        PlugInManager.Instance.SelectObjects({Element("F1"), Element("F3")})
        Assert.Equal({"LG0001GB01EG01R001", "LG0001GB01EG01R003"}, listed())
        form.chkShowAlleRaueme.Checked = True
        Assert.Equal(4, listed().Length)
        form.chkShowAlleRauemeLiegenschaft.Checked = True
        Assert.Equal(5, listed().Length)
        form.chkShowAlleAP.Checked = True
        Assert.Equal({"LG0001GB01EG01R001AP01", "LG0001GB01EG01R002AP02"}, listed())
        form.chkShowAlleAP.Checked = False
        form.chkShowAlleRauemeLiegenschaft.Checked = False

        Dim table As DataTable = CType(form.dgPosition.DataSource, DataTable)
        ' A scale of 20 lies outside 0.1 to 10, so the save shows the range message and writes
        ' nothing. 2.5 is then stored and reported.
        table.Rows(0)("scale") = "20"
        form.cmdSave.PerformClick()
        Assert.Null(StoredRow("LG0001GB01EG01R001"))
        table.Rows(0)("scale") = "2.5"
        form.cmdSave.PerformClick()
        Assert.Equal({"Die Skalierung darf nur im Bereich 0,1-10 sein!", "Speichern erfolgreich"}, Messages)
        Assert.Equal(2.5, StoredRow("LG0001GB01EG01R001")("skalierung"))

        ' The input fields are written to every Raumnummer row, and the row count stays at four.
        form.NRUPDxwert.Value = 3
        form.NRUPDskalierung.Value = 2
        form.cmdSaveEingabe.PerformClick()
        Assert.All(DataSource.RunQuery("select xwert, skalierung from t_fm_elementposition where beschriftung = 'Raumnummer'").Rows.Cast(Of DataRow),
                   Sub(r) Assert.Equal({3.0, 2.0}, {r("xwert"), r("skalierung")}))
        Assert.Equal(4, DataSource.RunQuery("select * from t_fm_elementposition where beschriftung = 'Raumnummer'").Rows.Count)

        ' Alle and Keine set the visibility cell of every grid row.
        form.cmnuAlle.PerformClick()
        Assert.All(form.dgPosition.Rows.Cast(Of DataGridViewRow), Sub(r) Assert.Equal(True, CBool(r.Cells("colSichtbar").Value)))
        form.cmnuKeine.PerformClick()
        Assert.All(form.dgPosition.Rows.Cast(Of DataGridViewRow), Sub(r) Assert.Equal(False, CBool(r.Cells("colSichtbar").Value)))

        ' Reload passes the stored positions to the panel, so R004 now draws with the xwert of 3
        ' from the bulk save, and the draw delegate stays registered.
        form.cmdReload.PerformClick()
        Assert.Equal(3.0, CType(Priv(Annotate, "m_Positionierung"), Dictionary(Of String, Elementposition))("LG0001GB01EG01R004-RAUMNUMMER").xWert)
        Assert.True(Plan.HasExternalDrawObjectsDelegate("AnnoHandler"))
        form.cmdClose.PerformClick()
        Assert.True(form.IsDisposed)
    End Sub
End Class
