' Supplies a property grid drop-down of layer names taken from the current XML document's graphic
' document. BuildList collects every layer, sorts them with a ClassComparer given "Name" and packs
' the names into the shared, semicolon-joined Values string. Each new converter rebuilds that
' string, and GetStandardValues splits it back into the offered choices.
Imports ISH.XMLStructure.XMLStructureModule
Imports System.ComponentModel
Imports System


Public Class LayerListTypeConverter : Inherits StringConverter

    ''' <summary>
    ''' Shared by every instance, so the most recent BuildList call decides what all layer
    ''' converters offer; a layer name containing a semicolon would show up as two entries.
    ''' </summary>
    Public Shared Values As String


    Public Shared Sub BuildList()
        Try

            ' Cleared first so that a missing document, graphic document or layer set yields an
            ' empty list rather than the previous names.
            Values = String.Empty
            If (Not ISH.XMLStructure.XMLDocument.XMLDoc.CurrentXMLDoc Is Nothing) AndAlso Not ISH.XMLStructure.XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc Is Nothing Then
                If ISH.XMLStructure.XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.LayerManager.AllLayers.Count > 0 Then

                    Dim aLayerList As New ArrayList
                    For Each oLayer As ISH.ISH2DEngine.ISHLayers.ISHLayer In ISH.XMLStructure.XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.LayerManager.AllLayers
                        aLayerList.Add(oLayer)
                    Next

                    aLayerList.Sort(New GarlaRen.ClassComparer("Name"))
                    For Each oLayer As ISH.ISH2DEngine.ISHLayers.ISHLayer In aLayerList
                        Values += oLayer.Name & ";"
                    Next

                    ' Drops the trailing separator, e.g. two layers sorted as A then B give
                    ' "A;B;", which becomes "A;B".
                    Values = Values.TrimEnd(";")
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    Public Sub New()
        BuildList()
    End Sub

    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection

        Dim oRet As TypeConverter.StandardValuesCollection = Nothing
        If Not context Is Nothing AndAlso Not context.Instance Is Nothing Then
            ' An empty list returns Nothing rather than an empty collection;
            ' GetStandardValuesExclusive is not overridden, so typed names outside the list are
            ' still accepted.
            If Not Values Is Nothing AndAlso Values.Length > 0 Then
                Dim sValues() As String = Values.Split(";")
                oRet = New TypeConverter.StandardValuesCollection(sValues)
            Else
                oRet = Nothing
            End If

        Else
            oRet = MyBase.GetStandardValues(context)
        End If

        Return oRet
    End Function

End Class
