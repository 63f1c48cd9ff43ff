' Stand-in for the host's plug-in library (ISH.PlugInLib): it loads the plug-ins, routes their
' questions and tells them what the host does. Not the real host program.
Imports System.Reflection
Imports ISH.ISH2DEngine.ISHGraphObjects
Imports ISH.XMLStructure

Namespace PlugInLib

    <AttributeUsage(AttributeTargets.Class)>
    Public Class PlugInInfoAttribute
        Inherits Attribute

        Public ReadOnly Property Name As String
        ''' <summary>A hidden plug-in is loaded and asked, but gets no window.</summary>
        Public ReadOnly Property Hidden As Boolean

        Public Sub New(name As String, hidden As Boolean, group As String, autoStart As Boolean)
            Me.Name = name
            Me.Hidden = hidden
        End Sub
    End Class

    Public Class AbstractPlugInUC
        Inherits UserControl

        Protected ReadOnly Property PlugInManager As PlugInManager
            Get
                Return Global.ISH.PlugInLib.PlugInManager.Instance
            End Get
        End Property

        Public Overridable Sub XMLDocChanged(ByVal CurrXMLDoc As XMLDocument.XMLDoc)
        End Sub

        Public Overridable Sub SelectedGraphElementsChanged(ByVal Elements As ISHCollections.ISHHashArrayList)
        End Sub

        Public Overridable Sub PublishInformation(ByVal Receiver As String, ByVal Sender As String, ByVal Key As String, ByVal Data As Object)
        End Sub

        Public Overridable Sub CollectedDataChanged(ByVal sender As Object)
        End Sub

        Public Overridable Function QueryInformation(ByVal Key As String, ByVal Sender As String) As Object
            Return Nothing
        End Function
    End Class

    Public Class SecPolicy
        Public Property GroupLevel As Integer
    End Class

    Public Class User
        Public Property ID As Integer
    End Class

    ''' <summary>Group level and user come from the host settings Host.GroupLevel and Host.UserId.</summary>
    Public Class SecurityProvider
        Public Function GetInheritedSecPolicy(ByVal name As String) As SecPolicy
            Return New SecPolicy With {.GroupLevel = CInt(Val(PropertyService.Get("Host.GroupLevel")))}
        End Function

        Public ReadOnly Property CurrentUser As User
            Get
                Return New User With {.ID = CInt(Val(PropertyService.Get("Host.UserId")))}
            End Get
        End Property
    End Class

    Public Class PlugInManager
        Public Shared ReadOnly Property Instance As New PlugInManager
        Public ReadOnly Property SecurityProvider As New SecurityProvider
        Public ReadOnly Property PlugIns As New List(Of AbstractPlugInUC)
        ''' <summary>The control that shows the plan; RefreshDWFView repaints it.</summary>
        Public Property PlanView As Control

        Public Shared ReadOnly Property AppDataPath As String
            Get
                Return PropertyService.GetPath("Host.AppDataPath")
            End Get
        End Property

        ''' <summary>Creates every plug-in class (a PlugInInfo subclass of AbstractPlugInUC) of the assemblies in the folder.</summary>
        Public Function LoadPlugIns(ByVal folder As String) As List(Of AbstractPlugInUC)
            PlugIns.Clear()
            For Each file As String In IO.Directory.GetFiles(folder, "*.dll")
                Try
                    Dim asm As Assembly = Assembly.LoadFrom(file)
                    If Not asm.GetReferencedAssemblies().Any(Function(a) a.Name = "ISH") Then Continue For
                    For Each t As Type In LoadableTypes(asm)
                        If t.IsSubclassOf(GetType(AbstractPlugInUC)) AndAlso Attribute.IsDefined(t, GetType(PlugInInfoAttribute)) Then
                            PlugIns.Add(CType(Activator.CreateInstance(t), AbstractPlugInUC))
                        End If
                    Next
                Catch ex As BadImageFormatException
                End Try
            Next
            Return PlugIns
        End Function

        ''' <summary>The types of the assembly that load (WPF types do not load under Mono).</summary>
        Private Shared Function LoadableTypes(ByVal asm As Assembly) As IEnumerable(Of Type)
            Try
                Return asm.GetTypes()
            Catch ex As ReflectionTypeLoadException
                Return ex.Types.Where(Function(t) t IsNot Nothing)
            End Try
        End Function

        ''' <summary>Hands the question to the loaded plug-in whose full type name is the receiver.</summary>
        Public Function QueryInformation(ByVal Key As String, ByVal Receiver As String, ByVal Sender As String) As Object
            Dim target As AbstractPlugInUC = PlugIns.FirstOrDefault(Function(p) p.GetType().FullName = Receiver)
            Return If(target Is Nothing, Nothing, target.QueryInformation(Key, Sender))
        End Function

        Public Sub RefreshDWFView()
            If PlanView IsNot Nothing Then PlanView.Invalidate()
        End Sub

        ''' <summary>Opens a plan file, tells the plug-ins, then renews the collected data.</summary>
        Public Sub OpenDrawing(ByVal path As String)
            XMLDocument.XMLDoc.CurrentXMLDoc = XMLStructureModule.LoadPlanFile(path)
            XMLDocument.XMLDoc.MainXMLDoc = XMLDocument.XMLDoc.CurrentXMLDoc
            For Each p As AbstractPlugInUC In PlugIns.ToArray
                p.XMLDocChanged(XMLDocument.XMLDoc.CurrentXMLDoc)
            Next
            For Each p As AbstractPlugInUC In PlugIns.ToArray
                p.CollectedDataChanged(Me)
            Next
            RefreshDWFView()
        End Sub

        Public Sub SelectObjects(ByVal objects As IEnumerable(Of ISHGBase))
            Dim selection As ISHCollections.ISHHashArrayList = XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.SelectedObjects
            selection.Clear()
            selection.AddRange(objects.ToArray)
            For Each p As AbstractPlugInUC In PlugIns.ToArray
                p.SelectedGraphElementsChanged(selection)
            Next
            RefreshDWFView()
        End Sub

        ''' <summary>What one plug-in publishes reaches every plug-in.</summary>
        Public Sub PublishInformation(ByVal Receiver As String, ByVal Sender As String, ByVal Key As String, ByVal Data As Object)
            For Each p As AbstractPlugInUC In PlugIns.ToArray
                p.PublishInformation(Receiver, Sender, Key, Data)
            Next
        End Sub
    End Class
End Namespace
