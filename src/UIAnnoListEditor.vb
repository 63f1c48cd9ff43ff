' Property-grid editor that opens a modal FAnnoListEditor dialog on a string-to-string annotation
' dictionary. When the object being edited is a CAnnotation, the dialog is filled from its Annos
' and the edited dictionary is written back to it. For any other object, the dialog gets the
' passed value. EditValue returns the value it was given, so edits reach the object only through
' CAnnotation.Annos.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design
Imports System.Drawing.Design

Public Class UIAnnoListEditor
    Inherits UITypeEditor

    Private m_Annotation As CAnnotation

    Public Sub New()
    End Sub

    Public Property Annotation() As CAnnotation
        Get
            Return m_Annotation
        End Get
        Set(ByVal value As CAnnotation)
            m_Annotation = value
        End Set
    End Property

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        If Not (context Is Nothing) Then
            Return UITypeEditorEditStyle.Modal
        End If
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim edSvc As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

        ' The dialog opens only when the host supplies the editor service and an instance is
        ' selected; otherwise the value passes through untouched.
        If (Not (edSvc Is Nothing)) AndAlso (Not context.Instance Is Nothing) Then
            Dim editForm As New FAnnoListEditor
            ' The check compares only the simple type name, so any class named CAnnotation in any
            ' namespace takes this branch.
            If (context.Instance.GetType().Name = GetType(CAnnotation).Name) Then
                editForm.Annos = CType(context.Instance, CAnnotation).Annos
            Else
                ' Here the value must be a Dictionary(Of String, String) or Nothing, or the cast
                ' throws.
                editForm.Annos = CType(value, Dictionary(Of String, String))
            End If
            edSvc.ShowDialog(editForm)
            If (context.Instance.GetType().Name = GetType(CAnnotation).Name) Then
                CType(context.Instance, CAnnotation).Annos = editForm.Annos
            End If
        End If
        Return value
    End Function

End Class
