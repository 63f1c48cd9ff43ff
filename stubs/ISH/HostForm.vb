' The host stand-in's window: the plan of the open drawing and, beside it, the panels of the
' plug-ins that it loads from its folder, each in a parent form of its own. Not the real host
' program. Start: ISH.exe <settings file> (see stubs/sample/host.settings).
Imports ISH.ISH2DEngine.ISHGraphObjects
Imports ISH.PlugInLib
Imports ISH.XMLStructure

Public Class HostForm
    Inherits Form

    Private ReadOnly m_Plan As New PlanView With {.Dock = DockStyle.Fill}
    Private ReadOnly m_PlugInPanel As New FlowLayoutPanel With {.Dock = DockStyle.Right, .Width = 470, .FlowDirection = FlowDirection.TopDown, .AutoScroll = True}
    ' The real host's UI thread has a WPF dispatcher, which plug-ins find by Dispatcher.FromThread;
    ' CurrentDispatcher creates it for the thread that creates the window, before the plug-ins load.
    Private ReadOnly m_UIDispatcher As System.Windows.Threading.Dispatcher = System.Windows.Threading.Dispatcher.CurrentDispatcher

    <STAThread>
    Public Shared Sub Main(ByVal args As String())
        PropertyService.Load(If(args.Length > 0, args(0), "host.settings"))
        Application.Run(New HostForm)
    End Sub

    Public Sub New()
        Text = "ISH (Stand-in) - Plan"
        ClientSize = New Size(1180, 700)
        Controls.Add(m_Plan)
        Controls.Add(m_PlugInPanel)
        PlugInManager.Instance.PlanView = m_Plan
        XMLProject.ActiveProject = New XMLProject
        For Each plugIn As AbstractPlugInUC In PlugInManager.Instance.LoadPlugIns(IO.Path.GetDirectoryName(GetType(HostForm).Assembly.Location))
            Dim info As PlugInInfoAttribute = CType(Attribute.GetCustomAttribute(plugIn.GetType, GetType(PlugInInfoAttribute)), PlugInInfoAttribute)
            If info.Hidden Then Continue For
            Dim parent As New Form With {.TopLevel = False, .Text = info.Name, .FormBorderStyle = FormBorderStyle.FixedToolWindow, .Size = New Size(m_PlugInPanel.Width - 10, 640)}
            parent.Controls.Add(plugIn)
            plugIn.Dock = DockStyle.Fill
            m_PlugInPanel.Controls.Add(parent)
            parent.Show()
        Next
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        PlugInManager.Instance.OpenDrawing(PropertyService.GetPath("Host.Drawing"))
    End Sub
End Class

''' <summary>Draws the areas, symbols and selection of the current drawing, then the plug-ins'
''' overlays; a click selects the element under the mouse.</summary>
Public Class PlanView
    Inherits Control

    Public Sub New()
        DoubleBuffered = True
        BackColor = Color.White
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim doc As XMLDocument.XMLDoc = XMLDocument.XMLDoc.CurrentXMLDoc
        If doc Is Nothing Then Return
        Dim g As ISH2DEngine.ISHDocuments.ISHGDocument = doc.GraphDoc
        g.FitView(ClientSize)
        For Each o As ISHGBase In g.GraphObjects
            Dim selected As Boolean = g.SelectedObjects.Contains(o)
            Using pen As New Pen(If(selected, Color.Red, If(o.Layer.Frozen, Color.Gray, Color.Black)), If(selected, 3, 1))
                If TypeOf o Is ISHGPolyLine Then
                    Dim pts As PointF() = CType(o, ISHGPolyLine).Points.Select(Function(p) g.TransformPoint(p)).ToArray
                    e.Graphics.FillPolygon(Brushes.WhiteSmoke, pts)
                    e.Graphics.DrawPolygon(pen, pts)
                Else
                    Dim p As PointF = g.TransformPoint(o)
                    e.Graphics.DrawRectangle(pen, p.X - 5, p.Y - 5, 10, 10)
                End If
            End Using
        Next
        g.DrawExternalObjects(e.Graphics)
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        If XMLDocument.XMLDoc.CurrentXMLDoc Is Nothing Then Return
        Dim hit As ISHGBase = XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.HitTest(e.Location)
        PlugInManager.Instance.SelectObjects(If(hit Is Nothing, {}, {hit}))
    End Sub
End Class
