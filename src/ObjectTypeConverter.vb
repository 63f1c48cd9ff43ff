' Offers a fixed two-entry drop-down for a string property in the property grid.
Imports System.ComponentModel

Public Class ObjectTypeConverter : Inherits StringConverter

    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Exclusive, so the grid allows only the two listed entries and no free text.
    ''' </summary>
    Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection

        Dim oRet As TypeConverter.StandardValuesCollection = Nothing
        ' Without a context or instance the base converter answers, so only grid-driven calls get
        ' the two entries.
        If Not context Is Nothing AndAlso Not context.Instance Is Nothing Then
            Dim sValues() As String = {"Flächenelement", "Punktelement"}
            oRet = New TypeConverter.StandardValuesCollection(sValues)
        Else
            oRet = MyBase.GetStandardValues(context)
        End If

        Return oRet

    End Function
End Class
