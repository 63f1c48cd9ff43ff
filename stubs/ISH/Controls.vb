' Stand-ins for the host's controls and theme: plain WinForms controls with the members the
' plug-in's designers set. Not the real host program.

Public Class ISH_PropertyGrid
    Inherits PropertyGrid

    ' Mono's PropertyGrid has neither colour; the designers set them.
    Public Shadows Property CategoryForeColor As Color
    ''' <summary>
    ''' Like CategoryForeColor, this only stores the colour and nothing in this stub paints with it,
    ''' while the .NET Framework PropertyGrid has properties of both names that recolour the grid;
    ''' set through this type, those are hidden.
    ''' </summary>
    Public Shadows Property DisabledItemForeColor As Color
End Class

Public Class ISH_ListView
    Inherits ListView
End Class

Public Class ISH_TreeView
    Inherits TreeView
End Class

''' <summary>A text box that filters the rows of its grid's table and shows their count.</summary>
Public Class DataGridFilterBox
    Inherits TextBox

    Private WithEvents m_Timer As New Timer With {.Interval = 250}

    Public Property Datagrid As DataGridView
    Public Property ExcludeColumns As String() = {}
    Public Property FilterLabel As Label
    Public Property FilterPrefix As String
    Public Property FilterPrefixOr As Boolean
    Public Property ManualFilter As String
    Public Property ManualFilterOr As Boolean

    Public Property FilterDelay As Integer
        Get
            Return m_Timer.Interval
        End Get
        Set(ByVal value As Integer)
            m_Timer.Interval = Math.Max(1, value)
        End Set
    End Property

    Public Property SetFiltertext As String
        Get
            Return Text
        End Get
        Set(ByVal value As String)
            Text = value
        End Set
    End Property

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        m_Timer.Stop()
        m_Timer.Start()
    End Sub

    Private Sub m_Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
        m_Timer.Stop()
        Dim table As DataTable = TryCast(Datagrid?.DataSource, DataTable)
        If table Is Nothing Then Return
        Dim word As String = Text.Replace("'", "''").Replace("[", "[[]").Replace("%", "[%]").Replace("*", "[*]")
        Dim columns = From c As DataColumn In table.Columns Where Not ExcludeColumns.Contains(c.ColumnName) Select "Convert([" & c.ColumnName & "], 'System.String') LIKE '%" & word & "%'"
        Dim filter As String = If(Text = "", "", String.Join(" OR ", columns))
        If Not String.IsNullOrEmpty(ManualFilter) Then filter = If(filter = "", ManualFilter, "(" & filter & ")" & If(ManualFilterOr, " OR ", " AND ") & "(" & ManualFilter & ")")
        table.DefaultView.RowFilter = filter
        If FilterLabel IsNot Nothing Then FilterLabel.Text = If(table.DefaultView.Count = 0, "keine Daten gefunden!", table.DefaultView.Count & " Datensätze")
    End Sub
End Class

Namespace ADGV
    <Flags>
    Public Enum ADGVColumnHeaderCellBehavior
        showSortAscendingMenuItem = 1
        showSortDescendingMenuItem = 2
        showSortMenuItemSeparator = 4
        showFilterMenuItem = 8
    End Enum

    Public Enum ADGVFilterMenuDateTimeGrouping
        Years_Months_Days_Hours_Minutes_Seconds
    End Enum

    ''' <summary>The host's grid with header filter menus; here a plain DataGridView.</summary>
    Public Class AdvancedDataGridView
        Inherits DataGridView

        Public Property DefaultCellBehavior As ADGVColumnHeaderCellBehavior
        Public Property DefaultDateTimeGrouping As ADGVFilterMenuDateTimeGrouping
        Public Property SortDescription As Dictionary(Of String, String)
    End Class
End Namespace

Namespace ISH_Theming
    Public Class Theme
        Public Property InfoColor As Color = SystemColors.Info
        Public Property AccentColor As Color = Color.SteelBlue
    End Class

    Public Class Theming
        Public Shared ReadOnly Property CurrentTheme As New Theme
    End Class
End Namespace

Namespace UIEditors
    Public Class MultiSelectEditorClass
        Inherits Drawing.Design.UITypeEditor
    End Class
End Namespace
