''' <summary>
''' Edits the lines of a CAnnotation (name and text per row). OK writes the rows back into the
''' dictionary given in Annos (a name that comes twice keeps its last text), so the annotation
''' that owns it has them; Abbrechen leaves it as it was.
''' </summary>
Public Class FAnnoListEditor
    Public Property Annos As Dictionary(Of String, String)

    Private Sub FAnnoListEditor_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If Annos Is Nothing Then Annos = New Dictionary(Of String, String)
        For Each line As KeyValuePair(Of String, String) In Annos
            dgLines.Rows.Add(line.Key, line.Value)
        Next
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        dgLines.EndEdit()
        Annos.Clear()
        For Each row As DataGridViewRow In dgLines.Rows
            If Not row.IsNewRow AndAlso CStr(row.Cells(colName.Index).Value) <> String.Empty Then
                Annos(CStr(row.Cells(colName.Index).Value)) = If(CStr(row.Cells(colText.Index).Value), "")
            End If
        Next
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
