' Form that lists rooms or workplaces in a grid next to the position values (x, y, rotation,
' scale, hidden) stored in t_fm_elementposition for one label text, and writes edits back. The
' constructor keeps the data source and label. LoadAlleElemente reads the stored positions for
' that label into a dictionary keyed by rkv_id. LoadDaten then rebuilds the bound table and copies
' those values into each row whose rkv_id matches. Both save paths insert or update one record per
' rkv_id and label, then call LoadAlleElemente before LoadDaten, because LoadDaten reads only the
' dictionary and would otherwise show outdated values.
Imports ISH
Imports ISH.ADGV
Imports ISH.BLL
Imports ISH.ISH2DEngine.ISHGraphObjects
Imports ISH.XMLStructure

Public Class FPositionierung
    Private m_ds As ISHDataSource
    ''' <summary>
    ''' Table bound to dgPosition, rebuilt by every LoadDaten call; its columns are untyped, so
    ''' every value is held as a String.
    ''' </summary>
    Private m_dt As DataTable
    ''' <summary>
    ''' Label text that filters the stored positions; the save paths read it back from
    ''' lbBeschriftung.Text instead.
    ''' </summary>
    Private m_Beschriftung As String = ""
    ''' <summary>
    ''' Room ids shown when neither "all" checkbox is on.
    ''' </summary>
    Private m_SelectedElements() As String
    ''' <summary>
    ''' Replaced by LoadDaten in the branch that takes rooms from the graphic objects.
    ''' </summary>
    Private m_SelectedAlleRaueme As ArrayList
    ''' <summary>
    ''' Stored position row per rkv_id for the current label; LoadDaten looks values up here by the
    ''' row's rkv_id.
    ''' </summary>
    Private m_DicPosition As New Dictionary(Of String, DataRow)

    ''' <summary>
    ''' Assigning reloads the dictionary and the grid, so the selection is shown at once; LoadDaten
    ''' runs one query per element.
    ''' </summary>
    Public Property SelectedElemente() As String()
        Get
            Return m_SelectedElements
        End Get
        Set(ByVal value As String())
            m_SelectedElements = value
            LoadAlleElemente()
            LoadDaten()
        End Set
    End Property
    Public Property SelectedAlleRaeume() As ArrayList
        Get
            Return m_SelectedAlleRaueme
        End Get
        Set(ByVal value As ArrayList)
            m_SelectedAlleRaueme = value
        End Set
    End Property

    ''' <summary>
    ''' Exceptions are shown and not rethrown, so the form can open partly initialised; with
    ''' AutoGenerateColumns off, only the columns added in LoadStruktur appear.
    ''' </summary>
    Public Sub New(ds As ISHDataSource, Beschriftung As String)

        ' Dieser Aufruf ist für den Designer erforderlich.
        Try
            InitializeComponent()

            m_ds = ds
            m_Beschriftung = Beschriftung
            lbBeschriftung.Text = m_Beschriftung

            ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

            dgPosition.AutoGenerateColumns = False

        Catch ex As Exception
            LogHandler.ShowError(GetType(FPositionierung), "Fehler im New " & vbCrLf & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only builds the dictionary and the columns; grid rows come from the SelectedElemente setter
    ''' or a checkbox change.
    ''' </summary>
    Private Sub FPositionierung_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            'Daten laden
            LoadAlleElemente()
            LoadStruktur()

        Catch ex As Exception
            LogHandler.ShowError(GetType(FPositionierung), "Fehler beim Laden " & ex.Message, ex)
        End Try
    End Sub
    Private Sub LoadAlleElemente()
        Dim sql As String
        Dim dt As DataTable
        Try

            m_DicPosition.Clear()
            ' isnull turns missing coordinates, rotation and scale into 0, so a room with a stored
            ' record shows 0 rather than an empty cell; hidden is read as stored.
            sql = "select  isnull(xwert,0) as xwert,isnull(ywert,0) as ywert,isnull(rotation,0) as rotation,isnull(skalierung,0) as skalierung,rkv_id,beschriftung,hidden from t_fm_elementposition where beschriftung='" & Replace(m_Beschriftung, "'", "''") & "'"

            dt = m_ds.RunQuery(sql)

            For Each dr As DataRow In dt.Rows
                ' A duplicate rkv_id makes Add throw; the catch reports it, and the dictionary
                ' keeps only the rows added before it.
                m_DicPosition.Add(dr("rkv_id"), dr)
            Next

        Catch ex As Exception
            LogHandler.ShowError(GetType(FPositionierung), "Fehler beim Laden der Elemente" & vbCrLf & ex.Message, ex)
        End Try

    End Sub
    Private Sub LoadStruktur()

        Try

            ' Each data property name refers to a column of m_dt built in LoadDaten; the scale
            ' column is bound to "scale", not to the database name skalierung.
            BLL.FMCommon.AddTextboxColumnToDG(Me.dgPosition, "colTuersnr", "TUERSNR", "tuersnr", 10, 80, DataGridViewAutoSizeColumnsMode.None, True, True, "")
            BLL.FMCommon.AddTextboxColumnToDG(Me.dgPosition, "colNutzung", "Raumnutzung", "nutzung", 10, 180, DataGridViewAutoSizeColumnsMode.None, True, True, "")
            BLL.FMCommon.AddTextboxColumnToDG(Me.dgPosition, "colRKVID", "RKV_ID", "rkv_id", 10, 180, DataGridViewAutoSizeColumnsMode.None, True, True, "")

            BLL.FMCommon.AddTextboxColumnToDG(Me.dgPosition, "colXWert", "X-Wert", "xwert", 10, 60, DataGridViewAutoSizeColumnsMode.None, False, True, "")
            BLL.FMCommon.AddTextboxColumnToDG(Me.dgPosition, "colYWert", "Y-Wert", "ywert", 10, 60, DataGridViewAutoSizeColumnsMode.None, False, True, "")
            BLL.FMCommon.AddTextboxColumnToDG(Me.dgPosition, "colRotation", "Drehung", "rotation", 10, 60, DataGridViewAutoSizeColumnsMode.None, False, True, "")
            BLL.FMCommon.AddTextboxColumnToDG(Me.dgPosition, "colScale", "Skalierung", "scale", 10, 70, DataGridViewAutoSizeColumnsMode.None, False, True, "")
            BLL.FMCommon.AddCheckboxColumnToDG(Me.dgPosition, "colSichtbar", "Ausblenden", "Hidden", 80, DataGridViewAutoSizeColumnsMode.None, False, True, False)
        Catch ex As Exception
            LogHandler.ShowError(GetType(FPositionierung), "Fehler beim Laden der Struktur " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses one of four sources for the rows: workplaces, the selected rooms, all rooms of the
    ''' property, or the room objects of the drawing. Stored positions come from m_DicPosition, not
    ''' from a new query.
    ''' </summary>
    Private Sub LoadDaten()
        Dim sql As String
        Dim dr As DataRow, dr2 As DataRow
        Dim dtRooms As Data.DataTable

        Try
            m_dt = New DataTable
            m_dt.Columns.Add("TUERSNR")
            m_dt.Columns.Add("Nutzung")
            m_dt.Columns.Add("RKV_ID")
            m_dt.Columns.Add("xwert")
            m_dt.Columns.Add("ywert")
            m_dt.Columns.Add("rotation")
            m_dt.Columns.Add("scale")
            m_dt.Columns.Add("hidden")

            ' The workplace checkbox wins over the other two; otherwise chkShowAlleRaueme decides
            ' between the selection and the "all rooms" variants.
            If chkShowAlleAP.Checked = True Then
                Dim liegRKVID As String = BLL.Common.ObjectKeyProvider.GetGObjsByGewerkId(BLL.Common.ObjectKeyProvider.GewerkIds.Raum).Item(0).RKVId
                ' The first 14 characters of the first room object's id are used as a prefix, so
                ' every workplace whose id starts with them is listed. With no room object, or a
                ' shorter id, this throws, and the catch shows the error.
                liegRKVID = liegRKVID.Substring(0, 14)
                ' Workplace rows get no door number or usage; only rkv_id and any stored position
                ' are filled.
                sql = "select * from QRR_ARBEITSPLATZ where rkv_id like '" & liegRKVID.Replace("'", "''") & "%' order by rkv_id"
                Dim dt As DataTable = m_ds.RunQuery(sql)

                For Each dr In dt.Rows
                    dr2 = m_dt.NewRow
                    Dim rkv_id As String = dr("rkv_id")
                    dr2("rkv_id") = rkv_id

                    If m_DicPosition.ContainsKey(rkv_id) Then
                        dr2("xwert") = m_DicPosition(rkv_id)("xwert")
                        dr2("ywert") = m_DicPosition(rkv_id)("ywert")
                        dr2("rotation") = m_DicPosition(rkv_id)("rotation")
                        dr2("scale") = m_DicPosition(rkv_id)("skalierung")
                        dr2("hidden") = m_DicPosition(rkv_id)("hidden")
                    End If

                    m_dt.Rows.Add(dr2)
                Next
            Else
                If chkShowAlleRaueme.Checked = False Then
                    If Not Me.SelectedElemente Is Nothing Then
                        For Each strRKVID In Me.SelectedElemente

                            dr2 = m_dt.NewRow
                            dr2("rkv_id") = strRKVID

                            ' One lookup per selected id; an id missing from qrr_raum still gets a
                            ' row, with stored positions but empty door number and usage.
                            Dim dt2 As DataTable = m_ds.RunQuery("select * from qrr_raum where rkv_id ='" & strRKVID.Replace("'", "''") & "'")
                            If dt2.Rows.Count > 0 Then
                                dr2("Tuersnr") = dt2.Rows(0)("Tuersnr")
                                dr2("nutzung") = dt2.Rows(0)("nutzung")
                            End If
                            If m_DicPosition.ContainsKey(strRKVID) Then
                                dr2("xwert") = m_DicPosition(strRKVID)("xwert")
                                dr2("ywert") = m_DicPosition(strRKVID)("ywert")
                                dr2("rotation") = m_DicPosition(strRKVID)("rotation")
                                dr2("scale") = m_DicPosition(strRKVID)("skalierung")
                                dr2("hidden") = m_DicPosition(strRKVID)("hidden")


                            End If

                            m_dt.Rows.Add(dr2)
                        Next
                    End If
                Else
                    If chkShowAlleRauemeLiegenschaft.Checked Then 'alle Räume der der Liegenschaft
                        ' Only the first property id is used as the rkv_id prefix.
                        Dim arrLiegId As String() = BLL.Common.ObjectKeyProvider.GetLiegIds_FromWINDOWs_Arr()
                        sql = "select * from qrr_raum where rkv_id like '" & Replace(arrLiegId(0), "'", "''") & "%' order by rkv_id"
                        dtRooms = m_ds.RunQuery(sql)
                        For Each drRoom As DataRow In dtRooms.Rows
                            dr2 = m_dt.NewRow
                            Dim strRKVID As String = drRoom("rkv_id")
                            dr2("rkv_id") = strRKVID
                            dr2("Tuersnr") = drRoom("Tuersnr")
                            dr2("nutzung") = drRoom("nutzung")


                            If m_DicPosition.ContainsKey(strRKVID) Then
                                dr2("xwert") = m_DicPosition(strRKVID)("xwert")
                                dr2("ywert") = m_DicPosition(strRKVID)("ywert")
                                dr2("rotation") = m_DicPosition(strRKVID)("rotation")
                                dr2("scale") = m_DicPosition(strRKVID)("skalierung")
                                dr2("hidden") = m_DicPosition(strRKVID)("hidden")
                            End If

                            m_dt.Rows.Add(dr2)
                        Next
                    Else
                        ' The graphic room objects become the current list of all rooms; each is
                        ' cast to ISHGPolyLine, so an object of another type throws.
                        m_SelectedAlleRaueme = BLL.Common.ObjectKeyProvider.GetGObjsByGewerkId(BLL.Common.ObjectKeyProvider.GewerkIds.Raum)

                        For i As Integer = 0 To m_SelectedAlleRaueme.Count - 1
                            Dim R As ISHGPolyLine = m_SelectedAlleRaueme(i)
                            Dim strRKVID = R.RKVId
                            dr2 = m_dt.NewRow
                            dr2("rkv_id") = strRKVID
                            Dim dt2 As DataTable = m_ds.RunQuery("select * from qrr_raum where rkv_id ='" & Replace(strRKVID, "'", "''") & "'")
                            If dt2.Rows.Count > 0 Then
                                dr2("Tuersnr") = dt2.Rows(0)("Tuersnr")
                                dr2("nutzung") = dt2.Rows(0)("nutzung")

                                ' Unlike the selection branch, stored positions are only copied
                                ' when the room also exists in qrr_raum.
                                If m_DicPosition.ContainsKey(strRKVID) Then
                                    dr2("xwert") = m_DicPosition(strRKVID)("xwert")
                                    dr2("ywert") = m_DicPosition(strRKVID)("ywert")
                                    dr2("rotation") = m_DicPosition(strRKVID)("rotation")
                                    dr2("scale") = m_DicPosition(strRKVID)("skalierung")
                                    dr2("hidden") = m_DicPosition(strRKVID)("hidden")

                                End If

                            End If

                            m_dt.Rows.Add(dr2)
                        Next
                    End If
                End If



            End If
            ' Marks every row Unchanged, so Speichern later finds as Modified only the rows the
            ' user edited. Added rows would never match its Modified check.
            m_dt.AcceptChanges()

            Me.dgPosition.DataSource = m_dt
        Catch ex As Exception
            LogHandler.ShowError(GetType(FPositionierung), "Fehler beim Laden der Daten " & ex.Message, ex)

        End Try
    End Sub
    Private Sub dgPosition_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgPosition.CellContentClick
        Try

            If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then

                If Me.dgPosition.Columns(e.ColumnIndex).Name = "colDelete" Then
                    MsgBox("Wollen Sie die Einheit wirklich löschen?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo)
                End If

            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(FPositionierung), "Fehler" & ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Also fires when the context menu sets the hide checkboxes, so those changes can be saved
    ''' too.
    ''' </summary>
    Private Sub dgPosition_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgPosition.CellValueChanged
        cmdSave.Enabled = True
    End Sub

    ''' <summary>
    ''' Writes only rows whose RowState is Modified. The first row with an out-of-range scale stops
    ''' all later writes, and rows before it are already stored.
    ''' </summary>
    Private Sub Speichern()
        Dim DatenGueltig As Boolean = True
        Try
            For Each dr As DataRow In m_dt.Rows
                If dr.RowState = DataRowState.Modified Then
                    If IsDBNull(dr("scale")) = True Then
                        ' An empty scale is saved as 1.
                        dr("scale") = 1
                    End If

                    ' The scale is a String, converted to a number for the comparison with the
                    ' current culture, so with a decimal comma "0,5" passes as 0.5 and "12" fails.
                    ' Once DatenGueltig is False, every later modified row goes to the Else branch
                    ' and shows the message again.
                    If dr("scale") > 0 AndAlso dr("scale") <= 10 AndAlso DatenGueltig <> False Then
                        Dim sql As String = "select * " & vbCrLf
                        sql &= "From t_fm_elementposition Where rkv_id ='" & dr("rkv_id").ToString.Replace("'", "''") & "' and Beschriftung ='" & lbBeschriftung.Text.Replace("'", "''") & "'"
                        Dim dt As DataTable
                        ' An existing record for this rkv_id and label decides between insert and
                        ' update.
                        dt = m_ds.RunQuery(sql)

                        ' The same parameter set serves both cases: an insert adds the key columns
                        ' and creator, an update uses them as the WHERE clause and records the
                        ' changer.
                        Dim im As InsertUpateManager = New InsertUpateManager(m_ds, "t_fm_elementposition")
                        ' The decimal comma becomes a dot, for example "0,5" is stored as "0.5". An
                        ' empty x, y or rotation stays NULL.
                        im.AddDataParameter("xwert", If(IsDBNull(dr("xwert")), dr("xwert"), dr("xwert").ToString.Replace(",", ".")))
                        im.AddDataParameter("ywert", If(IsDBNull(dr("ywert")), dr("ywert"), dr("ywert").ToString.Replace(",", ".")))

                        im.AddDataParameter("rotation", If(IsDBNull(dr("rotation")), dr("rotation"), dr("rotation").ToString.Replace(",", ".")))

                        im.AddDataParameter("skalierung", dr("scale").ToString.Replace(",", "."))
                        ' An empty hide checkbox is stored as 0.
                        If IsDBNull(dr("hidden")) = True Then
                            im.AddDataParameter("hidden", 0)
                        Else
                            im.AddDataParameter("hidden", dr("hidden"))
                        End If

                        If dt.Rows.Count = 0 Then


                            im.AddDataParameter("rkv_id", dr("rkv_id"))
                            im.AddDataParameter("beschriftung", lbBeschriftung.Text)

                            im.AddDataParameter("cruid", ISH.PlugInLib.PlugInManager.Instance.SecurityProvider.CurrentUser.ID)
                            im.AddDataParameter("crdat", Now)
                            im.PerformInsert()
                        Else
                            im.AddDataParameter("chuid", ISH.PlugInLib.PlugInManager.Instance.SecurityProvider.CurrentUser.ID)
                            im.AddDataParameter("chdat", Now)

                            im.AddWhereParameter("beschriftung", lbBeschriftung.Text)
                            im.AddWhereParameter("rkv_id", dr("rkv_id"))

                            im.PerformUpdate()

                        End If
                    Else
                        MsgBox("Die Skalierung darf nur im Bereich 0,1-10 sein!", MsgBoxStyle.Information)
                        DatenGueltig = False
                    End If


                End If
            Next
            ' Reloading stored values resets the RowStates; after a validation failure the grid
            ' keeps the unsaved edits and save stays enabled.
            If DatenGueltig = True Then
                'die Daten noch mal aus der Datenbank holen, damit das Update auf dem Bildschirm klappt
                LoadAlleElemente()
                LoadDaten()
                MsgBox("Speichern erfolgreich", MsgBoxStyle.Information)
                cmdSave.Enabled = False


            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(FPositionierung), "Fehler beim Speichern " & ex.Message, ex)
        End Try

    End Sub
    ''' <summary>
    ''' Applies the four numeric up-down values to every row currently listed, not only to edited
    ''' rows. Each row takes one lookup plus an insert or update; hidden is not written and the
    ''' scale is not range-checked.
    ''' </summary>
    Private Sub cmdSaveEingabe_Click(sender As Object, e As EventArgs) Handles cmdSaveEingabe.Click
        Try
            For Each dr As DataRow In m_dt.Rows
                Dim sql As String = "select * from t_fm_elementposition where rkv_id='" & dr("rkv_id").ToString.Replace("'", "''") & "' and Beschriftung ='" & lbBeschriftung.Text.Replace("'", "''") & "'"

                Dim dt As DataTable
                dt = m_ds.RunQuery(sql)

                Dim im As InsertUpateManager = New InsertUpateManager(m_ds, "t_fm_elementposition")
                im.AddDataParameter("xwert", NRUPDxwert.Value.ToString)
                im.AddDataParameter("ywert", NRUPDywert.Value.ToString)

                im.AddDataParameter("rotation", NRUPDrotation.Value.ToString)

                im.AddDataParameter("skalierung", NRUPDskalierung.Value.ToString)


                If dt.Rows.Count = 0 Then

                    im.AddDataParameter("rkv_id", dr("rkv_id"))
                    im.AddDataParameter("beschriftung", lbBeschriftung.Text)


                    im.AddDataParameter("cruid", ISH.PlugInLib.PlugInManager.Instance.SecurityProvider.CurrentUser.ID)
                    im.AddDataParameter("crdat", Now)
                    im.PerformInsert()
                Else
                    im.AddDataParameter("chuid", ISH.PlugInLib.PlugInManager.Instance.SecurityProvider.CurrentUser.ID)
                    im.AddDataParameter("chdat", Now)

                    im.AddWhereParameter("beschriftung", lbBeschriftung.Text)
                    im.AddWhereParameter("rkv_id", dr("rkv_id"))

                    im.PerformUpdate()
                End If
            Next

            ' Same reload order as in Speichern: dictionary first, then the table built from it.
            LoadAlleElemente()
            LoadDaten()
            MsgBox("Speichern erfolgreich", MsgBoxStyle.Information)
            cmdSave.Enabled = False
        Catch ex As Exception
            LogHandler.ShowError(GetType(FPositionierung), "Fehler beim Speichern " & ex.Message, ex)
        End Try
    End Sub
    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Speichern()
    End Sub

    ''' <summary>
    ''' Raised by the reload button with no event data.
    ''' </summary>
    Public Event RefreshBeschriftung As EventHandler
    Private Sub NRUPDxwert_ValueChanged(sender As Object, e As EventArgs) Handles NRUPDxwert.ValueChanged, NRUPDywert.ValueChanged, NRUPDrotation.ValueChanged, NRUPDskalierung.ValueChanged


    End Sub

    ''' <summary>
    ''' All three checkboxes share this handler; the grid is rebuilt from the positions in the
    ''' dictionary, without a new position query.
    ''' </summary>
    Private Sub chkShowAlleRaueme_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowAlleRaueme.CheckedChanged, chkShowAlleAP.CheckedChanged, chkShowAlleRauemeLiegenschaft.CheckedChanged

        LoadDaten()
    End Sub

    ''' <summary>
    ''' colSichtbar is bound to the hidden column, so True hides every listed element; each change
    ''' raises CellValueChanged and enables save.
    ''' </summary>
    Private Sub cmnuAlle_Click(sender As Object, e As EventArgs) Handles cmnuAlle.Click
        For Each dr As DataGridViewRow In Me.dgPosition.Rows
            dr.Cells("colSichtbar").Value = True
        Next
    End Sub

    ''' <summary>
    ''' Clears the hide flag on every listed element; saving still requires cmdSave.
    ''' </summary>
    Private Sub cmnuKeine_Click(sender As Object, e As EventArgs) Handles cmnuKeine.Click
        For Each dr As DataGridViewRow In Me.dgPosition.Rows
            dr.Cells("colSichtbar").Value = False
        Next
    End Sub

    ''' <summary>
    ''' Only raises the event; this form does not reload anything itself here.
    ''' </summary>
    Private Sub cmdReload_Click(sender As Object, e As EventArgs) Handles cmdReload.Click
        RaiseEvent RefreshBeschriftung(Me, Nothing)
    End Sub
End Class
