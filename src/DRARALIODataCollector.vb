Imports ISH
Imports ISH.ISH2DEngine.ISHGraphObjects
Imports ISH.XMLStructure

''' <summary>
''' The plug-in that collects the data the labels are filled from. Asked for "CollectedData", it
''' answers for the current drawing, keyed by each element's Name, the element's own values
''' ("Kante oder Raum"), and keyed by each RKV id, the columns of its row in qrr_raum or
''' qrr_arbeitsplatz of the data source DRARALIO_SqlServer ("zugeordnete Elemente"). Without a
''' drawing the answer is empty, never Nothing. The data is collected again for a new drawing.
''' </summary>
<ISH.PlugInLib.PlugInInfo("Datensammler", True, "", False)>
Public Class DRARALIODataCollector
    Inherits ISH.PlugInLib.AbstractPlugInUC

    Private m_Data As Dictionary(Of String, Dictionary(Of String, PropertyValue))
    Private m_Doc As XMLDocument.XMLDoc

    Public Overrides Function QueryInformation(ByVal Key As String, ByVal Sender As String) As Object
        If Key <> "CollectedData" Then Return Nothing
        SyncLock Me
            If m_Data Is Nothing OrElse m_Doc IsNot XMLDocument.XMLDoc.CurrentXMLDoc Then
                m_Doc = XMLDocument.XMLDoc.CurrentXMLDoc
                m_Data = Collect(m_Doc)
            End If
            Return m_Data
        End SyncLock
    End Function

    Private Function Collect(ByVal doc As XMLDocument.XMLDoc) As Dictionary(Of String, Dictionary(Of String, PropertyValue))
        Dim data As New Dictionary(Of String, Dictionary(Of String, PropertyValue))
        If doc Is Nothing Then Return data
        For Each element As ISHGBase In doc.GraphDoc.GraphObjects
            Dim values As New Dictionary(Of String, PropertyValue)
            AddValue(values, "Element", "Kante oder Raum", "NAME", "Name", element.Name)
            AddValue(values, "Element", "Kante oder Raum", "RKV_ID", "RKV-Id", element.RKVId)
            AddValue(values, "Element", "Kante oder Raum", "EBENE", "Ebene", element.Layer.Name)
            AddValue(values, "Element", "Kante oder Raum", "THEMA", "Thema", If(element.AttachedObjects?.ThemeStr, ""))
            If TypeOf element Is ISHGPolyLine Then AddValue(values, "Element", "Kante oder Raum", "FLAECHE", "Fläche", Math.Round(CType(element, ISHGPolyLine).Area, 2))
            data(element.Name) = values
        Next

        Dim source As ISHDataSource = XMLProject.ActiveProject?.GetDataSource("DRARALIO_SqlServer")
        Dim ids As List(Of String) = doc.GraphDoc.GraphObjects.Select(Function(o) o.RKVId).Where(Function(id) id <> "").Distinct.ToList
        If source Is Nothing OrElse ids.Count = 0 Then Return data
        Dim parameters = ids.Select(Function(id, i) New KeyValuePair(Of String, Object)("id" & i, id)).ToList
        For Each table As String In {"qrr_raum", "qrr_arbeitsplatz"}
            Dim sql As String = "select * from " & table & " where rkv_id in (" & String.Join(",", parameters.Select(Function(p) "@" & p.Key)) & ")"
            For Each row As DataRow In source.RunQuery(sql, parameters).Rows
                Dim values As New Dictionary(Of String, PropertyValue)
                For Each column As DataColumn In row.Table.Columns
                    AddValue(values, table, "zugeordnete Elemente (" & table & ")", column.ColumnName.ToUpper, column.ColumnName, If(IsDBNull(row(column)), "", row(column)))
                Next
                data(CStr(row("rkv_id"))) = values
            Next
        Next
        Return data
    End Function

    Private Shared Sub AddValue(ByVal values As Dictionary(Of String, PropertyValue), ByVal category As String, ByVal categoryDisplayName As String, ByVal name As String, ByVal displayName As String, ByVal value As Object)
        values(name) = New PropertyValue With {.Category = category, .CategoryDisplayName = categoryDisplayName, .Name = name, .DisplayName = displayName, .Visible = True, .Value = value}
    End Sub
End Class
