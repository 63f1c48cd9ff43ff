Imports System.Reflection
Imports ISH
Imports ISH.PlugInLib

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the host stand-in as the program does: the sample settings, a fresh app data folder
''' with the sample templates, the sample database, the host window with its plug-ins and the
''' sample drawing. Message boxes and dialogs are answered by the handlers in Answers.
''' </summary>
Public MustInherit Class HostTest
    Implements IDisposable

    Protected ReadOnly Host As HostForm
    Protected ReadOnly Annotate As ucAnnotate
    Protected ReadOnly AppData As String = IO.Path.Combine(IO.Path.GetTempPath(), "beschriften-" & Guid.NewGuid.ToString("N"))
    ''' <summary>The texts of the message boxes shown, in order.</summary>
    Protected ReadOnly Messages As New List(Of String)
    ''' <summary>How the next message boxes are answered.</summary>
    Protected MessageAnswer As DialogResult = DialogResult.Yes
    Private WithEvents m_DialogTimer As New Timer With {.Interval = 50}

    Protected Shared Function RepoPath(ByVal path As String) As String
        Dim folder As String = IO.Path.GetDirectoryName(GetType(HostTest).Assembly.Location)
        Do Until IO.Directory.Exists(IO.Path.Combine(folder, "stubs"))
            folder = IO.Path.GetDirectoryName(folder.TrimEnd(IO.Path.DirectorySeparatorChar))
        Loop
        Return IO.Path.Combine(folder, path)
    End Function

    ''' <param name="settings">host settings that differ from the sample's, as "key=value"</param>
    Protected Sub New(ParamArray settings As String())
        PropertyService.Load(RepoPath("stubs/sample/host.settings"))
        For Each setting As String In settings
            PropertyService.Set(setting.Split("="c)(0), setting.Split("="c)(1))
        Next
        PropertyService.Set("Host.Drawing", RepoPath("stubs/sample/plan.xml"))
        PropertyService.Set("Host.AppDataPath", AppData)
        IO.Directory.CreateDirectory(IO.Path.Combine(AppData, "Annotations"))
        For Each file As String In IO.Directory.GetFiles(RepoPath("stubs/sample/appdata/Annotations"))
            IO.File.Copy(file, IO.Path.Combine(AppData, "Annotations", IO.Path.GetFileName(file)))
        Next
        DataSource.RunQuery(IO.File.ReadAllText(RepoPath("src/Schema/schema.sql")) & IO.File.ReadAllText(RepoPath("stubs/sample/sample_data.sql")))
        m_DialogTimer.Start()
        Host = New HostForm
        Host.Show()
        Pump()
        Annotate = PlugInManager.Instance.PlugIns.OfType(Of ucAnnotate).Single
    End Sub

    Protected ReadOnly Property DataSource As ISHDataSource
        Get
            Return New ISHDataSource(PropertyService.Get("DataSource.DRARALIO_SqlServer"))
        End Get
    End Property

    ''' <summary>Lets the window handle its messages for a while.</summary>
    Protected Shared Sub Pump(Optional ByVal milliseconds As Integer = 300)
        Dim until As Date = Now.AddMilliseconds(milliseconds)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While Now < until
    End Sub

    Protected Function Template(ByVal name As String) As ListViewItem
        Return Annotate.lvAnnoSets.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = name)
    End Function

    Protected ReadOnly Property Plan As ISH.ISH2DEngine.ISHDocuments.ISHGDocument
        Get
            Return ISH.XMLStructure.XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc
        End Get
    End Property

    Protected Function Element(ByVal name As String) As ISH.ISH2DEngine.ISHGraphObjects.ISHGBase
        Return Plan.GraphObjects.Single(Function(o) o.Name = name)
    End Function

    ''' <summary>Starts the rebuild where the timer's dispatcher call lands and waits for it.</summary>
    Protected Function BuildLabels() As Dictionary(Of String, List(Of CAnnotationSet))
        Priv(Annotate, "cmdBuildAnnotations_Click", Nothing, EventArgs.Empty)
        Dim task As AnnotateTask = CType(Priv(Annotate, "m_WorkerBuildAnnos"), AnnotateTask)
        Do While task.IsBusy
            Pump(20)
        Loop
        Pump(100)
        Return CType(Priv(Annotate, "m_Annotations"), Dictionary(Of String, List(Of CAnnotationSet)))
    End Function

    Protected ReadOnly Property RebuildTimer As Timers.Timer
        Get
            Return CType(Priv(Annotate, "m_TimerBuildAnnos"), Timers.Timer)
        End Get
    End Property

    ''' <summary>Reads or calls a private member of an object.</summary>
    Protected Shared Function Priv(ByVal target As Object, ByVal name As String, ParamArray args As Object()) As Object
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim type As Type = target.GetType
        Do While type IsNot Nothing
            Dim field As FieldInfo = type.GetField(name, flags)
            If field IsNot Nothing Then Return field.GetValue(target)
            type = type.BaseType
        Loop
        Dim prop As PropertyInfo = target.GetType.GetProperty(name, flags)
        If prop IsNot Nothing Then Return prop.GetValue(target)
        Return target.GetType.GetMethod(name, flags).Invoke(target, args)
    End Function

    ''' <summary>The rows of a property grid by their label.</summary>
    Protected Shared Function GridRows(ByVal grid As PropertyGrid) As Dictionary(Of String, GridItem)
        Dim root As GridItem = CType(Priv(grid, "root_grid_item"), GridItem)
        Return root.GridItems.Cast(Of GridItem).SelectMany(Function(c) c.GridItems.Cast(Of GridItem)).ToDictionary(Function(r) r.Label)
    End Function

    ''' <summary>Dialogs that the test opens are answered here: the text of a message box, or
    ''' the title of another dialog, is recorded and the dialog answered with MessageAnswer.</summary>
    Protected Overridable Sub AnswerDialog(ByVal dialog As Form)
        Dim text As FieldInfo = dialog.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        Messages.Add(If(text Is Nothing, dialog.Text, CStr(text?.GetValue(dialog))))
        dialog.DialogResult = MessageAnswer
    End Sub

    Private Sub m_DialogTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_DialogTimer.Tick
        For Each dialog As Form In Application.OpenForms.Cast(Of Form).ToArray
            If dialog.Modal AndAlso dialog.Visible Then AnswerDialog(dialog)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_DialogTimer.Stop()
        ' The next test starts a host of its own: the listeners of this one's plug-ins go.
        GetType(SessionService).GetField("SessionValueChangedEvent", BindingFlags.Static Or BindingFlags.NonPublic).SetValue(Nothing, Nothing)
        Host.Close()
        Host.Dispose()
        IO.Directory.Delete(AppData, True)
    End Sub
End Class
