' Stand-in for the host's services: settings, session values shared between plug-ins, logging
' and the value type of collected data. Not the real host program.

''' <summary>Host settings, read from a settings file of "key = value" lines.</summary>
Public Class PropertyService
    Private Shared ReadOnly m_Values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private Shared m_Folder As String = ""

    Public Shared Sub Load(ByVal file As String)
        m_Folder = IO.Path.GetDirectoryName(IO.Path.GetFullPath(file))
        For Each line As String In IO.File.ReadAllLines(file)
            Dim i As Integer = line.IndexOf("="c)
            If i > 0 AndAlso Not line.StartsWith("#") Then m_Values(line.Substring(0, i).Trim) = line.Substring(i + 1).Trim
        Next
    End Sub

    Public Shared Function [Get](ByVal key As String) As String
        Dim value As String = ""
        m_Values.TryGetValue(key, value)
        Return value
    End Function

    Public Shared Sub [Set](ByVal key As String, ByVal value As String)
        m_Values(key) = value
    End Sub

    ''' <summary>A setting that names a file or folder, relative to the settings file.</summary>
    Public Shared Function GetPath(ByVal key As String) As String
        Return IO.Path.Combine(m_Folder, [Get](key))
    End Function
End Class

Public Class PropertyValue
    Public Property Category As String
    Public Property CategoryDisplayName As String
    Public Property Name As String
    Public Property DisplayName As String
    Public Property Visible As Boolean
    Public Property Value As Object
End Class

Public Class SessionValueChangedEventArgs
    Inherits EventArgs

    Public ReadOnly Property Sender As String
    Public ReadOnly Property Key As String
    Public ReadOnly Property NewValue As Object

    Public Sub New(ByVal sender As String, ByVal key As String, ByVal newValue As Object)
        Me.Sender = sender
        Me.Key = key
        Me.NewValue = newValue
    End Sub
End Class

''' <summary>Session values: every Set reaches every listener, one failing listener does not stop the others.</summary>
Public Class SessionService
    Public Shared Event SessionValueChanged As EventHandler(Of SessionValueChangedEventArgs)
    Private Shared ReadOnly m_Values As New Dictionary(Of String, Object)

    Public Shared Sub [Set](ByVal sender As String, ByVal key As String, ByVal value As Object)
        m_Values(key) = value
        If SessionValueChangedEvent Is Nothing Then Return
        For Each listener As EventHandler(Of SessionValueChangedEventArgs) In SessionValueChangedEvent.GetInvocationList
            Try
                listener(Nothing, New SessionValueChangedEventArgs(sender, key, value))
            Catch ex As Exception
                LogHandler.LogError(GetType(SessionService), ex.ToString, ex)
            End Try
        Next
    End Sub

    Public Shared Function [Get](ByVal key As String) As Object
        Dim value As Object = Nothing
        m_Values.TryGetValue(key, value)
        Return value
    End Function
End Class

Public Class LogHandler
    Public Shared Sub LogDebug(ByVal source As Type, ByVal message As String)
        Debug.WriteLine(source.Name & ": " & message)
    End Sub

    Public Shared Sub LogError(ByVal source As Type, ByVal message As String, ByVal ex As Exception)
        Console.Error.WriteLine(source.Name & ": " & message)
    End Sub

    Public Shared Sub ShowError(ByVal source As Type, ByVal message As String, ByVal ex As Exception)
        LogError(source, message & " " & ex?.Message, ex)
        MessageBox.Show(message, "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
End Class
