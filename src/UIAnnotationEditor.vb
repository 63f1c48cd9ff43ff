' Opens a modal HTML editor form from the property grid to edit annotation HTML. When the edited
' object is a CAnnotationSet, the form gets that set's HTMLCode and a clone of it, and on OK the
' new HTML is written straight into the set. Otherwise the string value itself is edited and
' returned. A confirmed edit raises the shared AnnotationChanged event.
Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Windows.Forms.Design

Public Class UIAnnotationEditor : Inherits UITypeEditor

    Private m_Annotation As GarlaRen.CAnnotation

    Public Shadows Property Annotation() As GarlaRen.CAnnotation
        Get
            Return m_Annotation
        End Get
        Set(ByVal value As GarlaRen.CAnnotation)
            Me.m_Annotation = value
        End Set
    End Property


    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle

        ' Modal makes the grid show an ellipsis button that leads to EditValue.
        If context IsNot Nothing Then
            Return UITypeEditorEditStyle.Modal
        End If
    End Function

    ''' <summary>
    ''' Shared, so subscribers hear about confirmed edits from every editor instance, with the
    ''' editor passed as sender.
    ''' </summary>
    Public Shared Event AnnotationChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object

        Dim oEditorService As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

        If Not oEditorService Is Nothing AndAlso Not context.Instance Is Nothing Then

            Dim oHTMLEditorForm As New FAnnoHTMLEditor
            ' Compares only the short type name, so any type named CAnnotationSet takes this path.
            If context.Instance.GetType.Name = GetType(CAnnotationSet).Name Then
                oHTMLEditorForm.HTMLCode = CType(context.Instance, CAnnotationSet).HTMLCode
                ' The form works on a clone of the set; only HTMLCode is copied back to the
                ' instance below.
                oHTMLEditorForm.AnnotationSet = CType(CType(context.Instance, CAnnotationSet).Clone, CAnnotationSet)
            Else
                oHTMLEditorForm.HTMLCode = CStr(value)
            End If

            If oEditorService.ShowDialog(oHTMLEditorForm) = DialogResult.OK Then
                If context.Instance.GetType.Name = GetType(CAnnotationSet).Name Then
                    CType(context.Instance, CAnnotationSet).HTMLCode = oHTMLEditorForm.HTMLCode
                Else
                    value = oHTMLEditorForm.HTMLCode
                End If
                RaiseEvent AnnotationChanged(Me, New EventArgs())
            End If
        End If

        ' For a CAnnotationSet the incoming value is returned unchanged, because the edit went
        ' into the instance; a cancelled dialog also returns it unchanged.
        Return value


    End Function
End Class
