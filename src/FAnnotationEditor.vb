' Lets the user edit a CAnnotation in a property grid and preview it. The annotation must be set
' through Annotation before the form loads, Preview draws it on picPreview, and closing the form
' raises the shared AnnotationChanged.
Option Explicit On
Public Class FAnnotationEditor
    ''' <summary>
    ''' Shared, so a handler receives this event from every editor instance; sender tells them
    ''' apart.
    ''' </summary>
    Public Shared Event AnnotationChanged(ByVal sender As Object, ByVal e As EventArgs)

    Private m_Annotation As CAnnotation
    Property Annotation() As CAnnotation
        Get
            Annotation = m_Annotation
        End Get
        Set(ByVal value As CAnnotation)
            m_Annotation = value
        End Set
    End Property

    Private Sub cmdPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPreview.Click
        Try
            Using g As Graphics = picPreview.CreateGraphics
                ' Middle arguments are half the box size, e.g. 200 by 100 gives 100 and 50.
                m_Annotation.DrawAnnotation(g, 10, picPreview.Width / 2, picPreview.Height / 2, 0)
            End Using
        Catch ex As Exception

        End Try
    End Sub

    Private Sub FAnnotationEditor_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Raised on every close, whether or not anything was edited.
        RaiseEvent AnnotationChanged(Me, New EventArgs)
    End Sub

    Private Sub FAnnotationEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        prgAnno.SelectedObject = m_Annotation
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
End Class
