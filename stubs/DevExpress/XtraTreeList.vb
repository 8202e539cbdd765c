' Stand-in for DevExpress.XtraTreeList (+ .Columns, .Nodes, .StyleFormatConditions) of the DevExpress
' WinForms suite: TreeList is a TreeView that shows the rows of a DataTable as a tree, each row under
' the row whose KeyFieldName value equals its ParentFieldName value; a node's text is its visible
' columns' values. Format conditions colour the nodes whose value matches.
Imports DevExpress.Utils
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList.StyleFormatConditions

Namespace DevExpress.XtraTreeList

    Public Class TreeListOptionsSelection
        Public Property EnableAppearanceFocusedCell As Boolean = True
    End Class

    Public Class TreeListOptionsView
        Public Property ShowFocusedFrame As Boolean = True
    End Class

    Public Class TreeList
        Inherits TreeView
        Implements ISupportInitialize
        Private _ds As Object
        Public ReadOnly Property Columns As New List(Of TreeListColumn)
        Public ReadOnly Property FormatConditions As New List(Of StyleFormatCondition)
        Public Property KeyFieldName As String = "ID"
        Public Property ParentFieldName As String = "ParentID"
        Public ReadOnly Property OptionsSelection As New TreeListOptionsSelection
        Public ReadOnly Property OptionsView As New TreeListOptionsView

        Public Sub New()
            HideSelection = False
        End Sub

        Public Property DataSource As Object
            Get
                Return _ds
            End Get
            Set(value As Object)
                _ds = value
                Fill()
            End Set
        End Property

        Private Sub Fill()
            Nodes.Clear()
            ' Only a DataTable or a DataView is shown, and a DataView's whole table is used with
            ' its filter and sort ignored. DevExpress binds to the view's rows and to other list
            ' sources as well.
            Dim t = If(TryCast(_ds, DataTable), TryCast(_ds, DataView)?.Table)
            If t Is Nothing Then Return
            Dim cols = Columns.Where(Function(c) c.Visible).OrderBy(Function(c) c.VisibleIndex).ToList
            Dim byKey As New Dictionary(Of String, TreeListNode)
            Dim all As New List(Of TreeListNode)
            For Each r As DataRow In t.Rows
                Dim n As New TreeListNode(r)
                n.Text = String.Join(" | ", cols.Select(Function(c) c.FormatValue(r(c.FieldName))).Where(Function(s) s <> ""))
                For Each fc In FormatConditions
                    If fc.Matches(r) AndAlso fc.Appearance.Options.UseBackColor Then n.BackColor = fc.Appearance.BackColor
                Next
                byKey(r(KeyFieldName).ToString) = n
                all.Add(n)
            Next
            BeginUpdate()
            For Each n In all
                Dim parent As TreeListNode = Nothing
                If byKey.TryGetValue(n.Row(ParentFieldName).ToString, parent) AndAlso parent IsNot n Then parent.Nodes.Add(n) Else Nodes.Add(n)
            Next
            EndUpdate()
        End Sub

        ''' <summary>The index-th node counted from the top among the nodes shown (parents expanded).</summary>
        Public Function GetNodeByVisibleIndex(index As Long) As TreeListNode
            Dim shown As New List(Of TreeNode)
            AddShown(Nodes, shown)
            Return If(index >= 0 AndAlso index < shown.Count, CType(shown(CInt(index)), TreeListNode), Nothing)
        End Function

        Private Shared Sub AddShown(nodes As TreeNodeCollection, shown As List(Of TreeNode))
            For Each n As TreeNode In nodes
                shown.Add(n)
                If n.IsExpanded Then AddShown(n.Nodes, shown)
            Next
        End Sub

        Public Sub SetFocusedNode(node As TreeListNode)
            SelectedNode = node
            If node IsNot Nothing Then node.EnsureVisible()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraTreeList.Columns
    Public Class TreeListColumn
        Inherits XtraGrid.Columns.GridColumn
    End Class
End Namespace

Namespace DevExpress.XtraTreeList.Nodes
    Public Class TreeListNode
        Inherits TreeNode
        Public ReadOnly Property Row As DataRow

        Public Sub New(row As DataRow)
            Me.Row = row
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraTreeList.StyleFormatConditions
    Public Class StyleFormatCondition
        Public ReadOnly Property Appearance As New AppearanceObject
        Public Property ApplyToRow As Boolean
        Public Property Column As TreeListColumn
        Public Property Condition As XtraGrid.FormatConditionEnum
        Public Property Value1 As Object

        Friend Function Matches(r As DataRow) As Boolean
            If Column Is Nothing Then Return False
            Dim same = Equals(r(Column.FieldName).ToString, CStr(Value1))
            ' Only Equal and NotEqual are evaluated here, and values are compared as text. Other
            ' conditions never match, and ApplyToRow is ignored. DevExpress also handles
            ' conditions such as Greater and Between.
            Return If(Condition = XtraGrid.FormatConditionEnum.Equal, same, Condition = XtraGrid.FormatConditionEnum.NotEqual AndAlso Not same)
        End Function
    End Class
End Namespace
