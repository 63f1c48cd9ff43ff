' Stand-in for the host's data layer. The host reaches SQL Server; here ISHDataSource runs the
' same SQL on PostgreSQL through Npgsql (stubs/sql makes PostgreSQL accept it). The BLL classes
' are the host's helpers that the plug-in calls. Not the real host program.
Imports Npgsql
Imports NpgsqlTypes
Imports ISH.ISH2DEngine.ISHGraphObjects
Imports ISH.XMLStructure

Public Class ISHDataSource
    Private ReadOnly m_Connection As String

    Public Sub New(ByVal connection As String)
        m_Connection = connection
    End Sub

    Public Function RunQuery(ByVal sql As String) As DataTable
        Return RunQuery(sql, Nothing)
    End Function

    ''' <summary>Runs the SQL with @name parameters. Values go as text of unknown type, so the server
    ''' converts them to the column's type, as SQL Server does with its implicit conversions.</summary>
    Public Function RunQuery(ByVal sql As String, ByVal parameters As IEnumerable(Of KeyValuePair(Of String, Object))) As DataTable
        Using con As New NpgsqlConnection(m_Connection), cmd As New NpgsqlCommand(sql, con)
            For Each p In If(parameters, {})
                cmd.Parameters.Add(New NpgsqlParameter(p.Key, NpgsqlDbType.Unknown) With {.Value = ToText(p.Value)})
            Next
            Dim table As New DataTable
            Using adapter As New NpgsqlDataAdapter(cmd)
                adapter.Fill(table)
            End Using
            Return table
        End Using
    End Function

    Private Shared Function ToText(ByVal value As Object) As Object
        If value Is Nothing OrElse IsDBNull(value) Then Return DBNull.Value
        If TypeOf value Is Date Then Return CDate(value).ToString("yyyy-MM-dd HH:mm:ss.fff")
        Return Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
    End Function
End Class

Namespace BLL
    Public Class ISHHelpProvider
        Inherits HelpProvider

        ''' <summary>Points the help at the host's help file in the app data folder.</summary>
        Public Sub InitializeHelpNamespaceFromType(ByVal type As Type)
            HelpNamespace = IO.Path.Combine(PlugInLib.PlugInManager.AppDataPath, "Help", "Hilfesystem.chm")
        End Sub
    End Class

    ''' <summary>Builds an insert or update of one table from named values.</summary>
    Public Class InsertUpateManager
        Private ReadOnly m_ds As ISHDataSource
        Private ReadOnly m_Table As String
        Private ReadOnly m_Data As New List(Of KeyValuePair(Of String, Object))
        Private ReadOnly m_Where As New List(Of KeyValuePair(Of String, Object))

        Public Sub New(ByVal ds As ISHDataSource, ByVal table As String)
            m_ds = ds
            m_Table = table
        End Sub

        Public Sub AddDataParameter(ByVal column As String, ByVal value As Object)
            m_Data.Add(New KeyValuePair(Of String, Object)(column, value))
        End Sub

        Public Sub AddWhereParameter(ByVal column As String, ByVal value As Object)
            m_Where.Add(New KeyValuePair(Of String, Object)(column, value))
        End Sub

        Public Sub PerformInsert()
            Dim sql As String = "insert into " & m_Table & " (" & String.Join(",", m_Data.Select(Function(d) d.Key)) & ") values (" & String.Join(",", m_Data.Select(Function(d, i) "@d" & i)) & ")"
            m_ds.RunQuery(sql, Parameters())
        End Sub

        Public Sub PerformUpdate()
            Dim sql As String = "update " & m_Table & " set " & String.Join(",", m_Data.Select(Function(d, i) d.Key & "=@d" & i)) &
                " where " & String.Join(" and ", m_Where.Select(Function(w, i) w.Key & "=@w" & i))
            m_ds.RunQuery(sql, Parameters())
        End Sub

        Private Function Parameters() As IEnumerable(Of KeyValuePair(Of String, Object))
            Return m_Data.Select(Function(d, i) New KeyValuePair(Of String, Object)("d" & i, d.Value)).Concat(
                   m_Where.Select(Function(w, i) New KeyValuePair(Of String, Object)("w" & i, w.Value)))
        End Function
    End Class

    ''' <summary>The stored label positions (t_fm_elementposition) of one element and label.</summary>
    Public Class FMAnnotate
        Public Shared Function SelectElementPosition(ByVal ds As ISHDataSource, ByVal rkvId As String, ByVal beschriftung As String) As DataRow
            Dim dt As DataTable = ds.RunQuery("select * from t_fm_elementposition where rkv_id = @rkv_id and beschriftung = @beschriftung",
                {New KeyValuePair(Of String, Object)("rkv_id", rkvId), New KeyValuePair(Of String, Object)("beschriftung", beschriftung)})
            Return If(dt.Rows.Count > 0, dt.Rows(0), Nothing)
        End Function

        Public Shared Sub InsertElementPosition(ByVal ds As ISHDataSource, ByVal rkvId As String, ByVal beschriftung As String, ByVal xWert As Double, ByVal yWert As Double, ByVal rotation As Double, ByVal skalierung As Double, ByVal hidden As Boolean, ByVal userId As Integer)
            Dim im As New InsertUpateManager(ds, "t_fm_elementposition")
            im.AddDataParameter("rkv_id", rkvId)
            im.AddDataParameter("beschriftung", beschriftung)
            im.AddDataParameter("xwert", xWert)
            im.AddDataParameter("ywert", yWert)
            im.AddDataParameter("rotation", rotation)
            im.AddDataParameter("skalierung", skalierung)
            im.AddDataParameter("hidden", hidden)
            im.AddDataParameter("cruid", userId)
            im.AddDataParameter("crdat", Now)
            im.PerformInsert()
        End Sub

        Public Shared Sub UpdateElementPosition(ByVal ds As ISHDataSource, ByVal row As DataRow, ByVal userId As Integer)
            Dim im As New InsertUpateManager(ds, "t_fm_elementposition")
            For Each column As String In {"xwert", "ywert", "rotation", "skalierung", "hidden"}
                im.AddDataParameter(column, row(column))
            Next
            im.AddDataParameter("chuid", userId)
            im.AddDataParameter("chdat", Now)
            im.AddWhereParameter("rkv_id", row("rkv_id"))
            im.AddWhereParameter("beschriftung", row("beschriftung"))
            im.PerformUpdate()
        End Sub
    End Class

    Public Class FMCommon
        Public Shared Sub AddTextboxColumnToDG(ByVal dg As DataGridView, ByVal name As String, ByVal header As String, ByVal dataPropertyName As String, ByVal minimumWidth As Integer, ByVal width As Integer, ByVal autoSize As DataGridViewAutoSizeColumnsMode, ByVal [readOnly] As Boolean, ByVal visible As Boolean, ByVal format As String)
            Dim column As New DataGridViewTextBoxColumn
            SetColumn(column, name, header, dataPropertyName, minimumWidth, width, autoSize, [readOnly], visible)
            column.DefaultCellStyle.Format = format
            dg.Columns.Add(column)
        End Sub

        Public Shared Sub AddCheckboxColumnToDG(ByVal dg As DataGridView, ByVal name As String, ByVal header As String, ByVal dataPropertyName As String, ByVal width As Integer, ByVal autoSize As DataGridViewAutoSizeColumnsMode, ByVal [readOnly] As Boolean, ByVal visible As Boolean, ByVal threeState As Boolean)
            Dim column As New DataGridViewCheckBoxColumn With {.ThreeState = threeState}
            SetColumn(column, name, header, dataPropertyName, 10, width, autoSize, [readOnly], visible)
            dg.Columns.Add(column)
        End Sub

        Private Shared Sub SetColumn(ByVal column As DataGridViewColumn, ByVal name As String, ByVal header As String, ByVal dataPropertyName As String, ByVal minimumWidth As Integer, ByVal width As Integer, ByVal autoSize As DataGridViewAutoSizeColumnsMode, ByVal [readOnly] As Boolean, ByVal visible As Boolean)
            column.Name = name
            column.HeaderText = header
            column.DataPropertyName = dataPropertyName
            column.MinimumWidth = minimumWidth
            column.Width = width
            column.AutoSizeMode = CType(CInt(autoSize), DataGridViewAutoSizeColumnMode)
            column.ReadOnly = [readOnly]
            column.Visible = visible
        End Sub
    End Class

    Namespace Common
        ''' <summary>Keys of the plan's elements. An RKV id starts with the Liegenschaft (6
        ''' characters), then building and floor: its first 14 characters are the floor id.</summary>
        Public Class ObjectKeyProvider
            Public Enum GewerkIds
                Raum
                Arbeitsplatz
            End Enum

            Private Shared Function Elements() As IEnumerable(Of ISHGBase)
                Return If(XMLDocument.XMLDoc.CurrentXMLDoc?.GraphDoc.GraphObjects, New List(Of ISHGBase)).Where(Function(o) o.RKVId <> "")
            End Function

            Public Shared Function GetRKVIds_FromCurrentSel_Arr(ByVal pattern As String) As String()
                Dim selection As IEnumerable(Of ISHGBase) = XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.SelectedObjects.Cast(Of ISHGBase)
                Return selection.Select(Function(o) o.RKVId).Where(Function(id) id <> "" AndAlso id Like pattern).ToArray
            End Function

            ''' <summary>Rooms are the areas, workplaces the symbols, each with an RKV id.</summary>
            Public Shared Function GetGObjsByGewerkId(ByVal gewerk As GewerkIds) As ArrayList
                Return New ArrayList(Elements.Where(Function(o) (TypeOf o Is ISHGPolyLine) = (gewerk = GewerkIds.Raum)).ToArray)
            End Function

            ''' <summary>The floor ids of the plan's rooms as the text of an SQL IN list.</summary>
            Public Shared Function GetFloorIds_FromROOMs_SQLIn() As String
                Dim floors = GetGObjsByGewerkId(GewerkIds.Raum).Cast(Of ISHGBase).Select(Function(r) "'" & Left(r.RKVId, 14).Replace("'", "''") & "'").Distinct
                Return String.Join(",", floors)
            End Function

            ''' <summary>The Liegenschaft ids of the drawings open in the host's windows.</summary>
            Public Shared Function GetLiegIds_FromWINDOWs_Arr() As String()
                Return Elements.Select(Function(o) Left(o.RKVId, 6)).Distinct.ToArray
            End Function
        End Class
    End Namespace
End Namespace
