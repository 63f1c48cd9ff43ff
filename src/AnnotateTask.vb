Imports System.ComponentModel
Imports System.Threading

''' <summary>
''' Runs the label build on a thread of its own, with the events of a BackgroundWorker. Progress
''' and completion are raised on the thread that started the task. Cancel aborts the running
''' thread: the DoWork handler catches the ThreadAbortException, resets it and sets e.Cancel.
''' </summary>
Public Class AnnotateTask
    Implements IDisposable

    Public Event DoWork As DoWorkEventHandler
    Public Event ProgressChanged As ProgressChangedEventHandler
    Public Event RunWorkerCompleted As RunWorkerCompletedEventHandler

    Private m_Thread As Thread
    Private m_Context As SynchronizationContext
    Private m_Cancelled As Boolean

    Public ReadOnly Property IsBusy() As Boolean
        Get
            Return m_Thread IsNot Nothing AndAlso m_Thread.IsAlive
        End Get
    End Property

    Public Sub RunWorkerAsync()
        m_Context = If(SynchronizationContext.Current, New SynchronizationContext)
        m_Thread = New Thread(AddressOf Work) With {.IsBackground = True}
        m_Thread.Start()
    End Sub

    Private Sub Work()
        Dim e As New DoWorkEventArgs(Nothing)
        Dim err As Exception = Nothing
        Try
            RaiseEvent DoWork(Me, e)
        Catch ex As Exception
            err = ex
        End Try
        ' After Cancel, Cancel itself reports the completion.
        If Not m_Cancelled Then
            m_Context.Post(Sub() RaiseEvent RunWorkerCompleted(Me, New RunWorkerCompletedEventArgs(e.Result, err, e.Cancel)), Nothing)
        End If
    End Sub

    Public Sub ReportProgress(ByVal percentProgress As Integer)
        m_Context.Post(Sub() RaiseEvent ProgressChanged(Me, New ProgressChangedEventArgs(percentProgress, Nothing)), Nothing)
    End Sub

    ''' <summary>
    ''' Aborts a running build, waits for its thread and reports it as cancelled.
    ''' </summary>
    Public Sub Cancel()
        If IsBusy Then
            m_Cancelled = True
            m_Thread.Abort()
            m_Thread.Join()
            RaiseEvent RunWorkerCompleted(Me, New RunWorkerCompletedEventArgs(Nothing, Nothing, True))
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Cancel()
    End Sub
End Class
