' Builds a drop-down of theme names from the main XML document. The constructor collects all
' themes, sorts them with a ClassComparer given "ThemeName" and stores the names semicolon-joined
' in pValues. GetStandardValues splits that string into the offered choices. Unlike the layer
' converter, the list belongs to each instance and is built only once, at construction.
Imports ISH.XMLStructure.XMLStructureModule
Imports System.ComponentModel
Imports System

Public Class ThemeListTypeConverter
    Inherits StringConverter

    ''' <summary>
    ''' Stays Nothing when there is no document or no themes, and GetStandardValues then returns
    ''' Nothing.
    ''' </summary>
    Private pValues As String

    Public Sub New()

        ' Any exception while reading the themes is swallowed, leaving pValues partly built or
        ' Nothing.
        Try

            If Not ISH.XMLStructure.XMLDocument.XMLDoc.MainXMLDoc Is Nothing Then
                If Not ISH.XMLStructure.XMLDocument.XMLDoc.MainXMLDoc.Themes Is Nothing Then
                    If ISH.XMLStructure.XMLDocument.XMLDoc.MainXMLDoc.Themes.Count > 0 Then

                        Dim oSortArray As New ArrayList
                        For Each oTheme As ISH.XMLStructure.ISHTheme In ISH.XMLStructure.XMLDocument.XMLDoc.MainXMLDoc.Themes
                            oSortArray.Add(oTheme)
                        Next
                        oSortArray.Sort(New GarlaRen.ClassComparer("ThemeName"))
                        For Each oTheme As ISH.XMLStructure.ISHTheme In oSortArray
                            ' Appending to Nothing works because VB concatenation treats Nothing
                            ' as an empty string, so a first theme named Acker yields "Acker;".
                            pValues += oTheme.ThemeName & ";"
                        Next
                        pValues = pValues.TrimEnd(";")

                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection

        Dim oRet As TypeConverter.StandardValuesCollection = Nothing
        If Not context Is Nothing AndAlso Not context.Instance Is Nothing Then
            ' Split restores the sorted order, e.g. "Acker;Wald" gives the two entries Acker and
            ' Wald.
            If Not pValues Is Nothing AndAlso pValues.Length > 0 Then
                Dim sValues() As String = pValues.Split(";")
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
