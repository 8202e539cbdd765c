' Stand-in for DevExpress.XtraGrid (+ .Columns, .Views.Base, .Views.Grid) of the DevExpress WinForms
' suite: GridControl is a DataGridView (with the record navigator under it) that shows its DataSource
' (a DataTable or a list) with the columns of its GridView. No grouping: rows show ungrouped.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base

Namespace DevExpress.XtraGrid

    ''' <summary>
    ''' Setting GridControl.DataSource, or calling RefreshDataSource, hands the source to
    ''' MainView.Bind, which rebuilds the inner DataGridView's columns from the visible GridColumns
    ''' in VisibleIndex order before binding; with no MainView the DataGridView binds the source
    ''' directly. Row handles are plain DataGridView row indexes, read back through FieldValue for
    ''' both DataRowView and list items.
    ''' </summary>
    Public Enum ColumnSortMode
        [Default]
        Value
        DisplayText
    End Enum

    Public Enum FormatConditionEnum
        None
        Equal
        NotEqual
    End Enum

    Public Class GridControl
        Inherits Panel
        Implements ISupportInitialize
        Private _ds As Object
        Private _main As BaseView
        Friend ReadOnly Grid As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = False, .RowHeadersWidth = 24, .BackgroundColor = SystemColors.Window}
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> ' lets "Handles grid.EmbeddedNavigator.ButtonClick" compile
        Public ReadOnly Property EmbeddedNavigator As ControlNavigator
        Public ReadOnly Property ViewCollection As New List(Of BaseView)
        Public Property MenuManager As Object

        Public Sub New()
            EmbeddedNavigator = New ControlNavigator(Grid) With {.Visible = False}
            Controls.Add(Grid)
            Controls.Add(EmbeddedNavigator)
        End Sub

        Public Property UseEmbeddedNavigator As Boolean
            Get
                Return EmbeddedNavigator.Visible
            End Get
            Set(value As Boolean)
                EmbeddedNavigator.Visible = value
            End Set
        End Property

        Public Property MainView As BaseView
            Get
                Return _main
            End Get
            Set(value As BaseView)
                _main = value
                value.GridControl = Me
            End Set
        End Property

        Public Property DataSource As Object
            Get
                Return _ds
            End Get
            Set(value As Object)
                _ds = value
                RefreshDataSource()
            End Set
        End Property

        ''' <summary>Binds the data source again, so changes to a plain list show.</summary>
        Public Sub RefreshDataSource()
            If _main IsNot Nothing Then _main.Bind(_ds) Else Grid.DataSource = _ds
        End Sub

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            EmbeddedNavigator.Build()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Columns

    Public Class OptionsColumn
        Public Property AllowEdit As Boolean = True
        Public Property [ReadOnly] As Boolean
        Public Property AllowMove As Boolean = True
        Public Property AllowMoveToCustomizationForm As Boolean = True
        ''' <summary>
        ''' Never read: Bind sets each column's sorting from OptionsCustomization.AllowSort alone,
        ''' whereas in DevExpress this per-column flag can also turn off sorting for that one
        ''' column.
        ''' </summary>
        Public Property AllowSort As Boolean = True
    End Class

    Public Class GridColumn
        Public Property Caption As String = ""
        Public Property FieldName As String = ""
        Public Property Name As String = ""
        Public Property Visible As Boolean
        Public Property VisibleIndex As Integer = -1
        Public Property Width As Integer
        Public Property SortMode As ColumnSortMode
        Public ReadOnly Property OptionsColumn As New OptionsColumn
        Public ReadOnly Property DisplayFormat As New FormatInfo

        ''' <summary>The value as text, through DisplayFormat.FormatString when one is set.</summary>
        Friend Function FormatValue(v As Object) As String
            If v Is Nothing OrElse IsDBNull(v) Then Return ""
            If DisplayFormat.FormatString <> "" AndAlso TypeOf v Is IFormattable Then Return CType(v, IFormattable).ToString(DisplayFormat.FormatString, Nothing)
            Return v.ToString
        End Function
    End Class

    Public Class GridColumnSortInfo
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property SortOrder As Data.ColumnSortOrder

        Public Sub New(column As GridColumn, sortOrder As Data.ColumnSortOrder)
            Me.Column = column
            Me.SortOrder = sortOrder
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Base

    Public MustInherit Class BaseView
        Inherits Component
        Implements ISupportInitialize
        Public Property Name As String = ""
        Public MustOverride Property GridControl As GridControl

        Friend MustOverride Sub Bind(ds As Object)

        ''' <summary>A field of a bound row: a DataRowView's column or a list object's property.</summary>
        Friend Shared Function FieldValue(item As Object, field As String) As Object
            Dim drv = TryCast(item, DataRowView)
            If drv IsNot Nothing Then Return If(drv.Row.Table.Columns.Contains(field), drv(field), Nothing)
            Dim p = If(item Is Nothing, Nothing, TypeDescriptor.GetProperties(item).Find(field, True))
            Return If(p Is Nothing, Nothing, p.GetValue(item))
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Grid

    Public Enum DrawFocusRectStyle
        [Default]
        CellFocus
        RowFocus
        None
    End Enum

    Public Class RowClickEventArgs
        Inherits EventArgs
        Public ReadOnly Property RowHandle As Integer

        Public Sub New(rowHandle As Integer)
            Me.RowHandle = rowHandle
        End Sub
    End Class

    ''' <summary>
    ''' These appearances, like FocusRectStyle, OptionsSelection and most OptionsView settings, are
    ''' stored but never applied, unlike DevExpress, where they change how rows and headers are
    ''' painted.
    ''' </summary>
    Public Class GridViewAppearances
        Public ReadOnly Property EvenRow As New AppearanceObject
        Public ReadOnly Property HeaderPanel As New AppearanceObject
        Public ReadOnly Property Row As New AppearanceObject
    End Class

    Public Class GridOptionsBehavior
        Public Property Editable As Boolean = True
    End Class

    Public Class GridOptionsCustomization
        Public Property AllowFilter As Boolean = True
        Public Property AllowGroup As Boolean = True
        Public Property AllowSort As Boolean = True
    End Class

    Public Class GridOptionsView
        Public Property ShowGroupPanel As Boolean = True
        Public Property ShowGroupedColumns As Boolean
        Public Property ColumnAutoWidth As Boolean = True
    End Class

    Public Class GridOptionsSelection
        Public Property EnableAppearanceFocusedCell As Boolean = True
    End Class

    Public Class GridView
        Inherits BaseView
        Public Const InvalidRowHandle As Integer = Integer.MinValue
        Private _gc As GridControl
        Public ReadOnly Property Columns As New List(Of GridColumn)
        Public ReadOnly Property SortInfo As New List(Of GridColumnSortInfo)
        Public Property GroupCount As Integer
        Public ReadOnly Property Appearance As New GridViewAppearances
        Public Property BestFitMaxRowCount As Integer
        Public Property FocusRectStyle As DrawFocusRectStyle
        Public ReadOnly Property OptionsBehavior As New GridOptionsBehavior
        Public ReadOnly Property OptionsCustomization As New GridOptionsCustomization
        Public ReadOnly Property OptionsView As New GridOptionsView
        Public ReadOnly Property OptionsSelection As New GridOptionsSelection
        Public Event RowClick(sender As Object, e As RowClickEventArgs)

        Public Overrides Property GridControl As GridControl
            Get
                Return _gc
            End Get
            Set(value As GridControl)
                If value Is _gc Then Return
                _gc = value
                AddHandler value.Grid.CellClick, Sub(s, e) If e.RowIndex >= 0 Then RaiseEvent RowClick(Me, New RowClickEventArgs(e.RowIndex))
            End Set
        End Property

        Friend ReadOnly Property VisibleColumns As List(Of GridColumn)
            Get
                Return Columns.Where(Function(c) c.Visible).OrderBy(Function(c) c.VisibleIndex).ToList
            End Get
        End Property

        Friend Overrides Sub Bind(ds As Object)
            Dim g = _gc.Grid
            g.DataSource = Nothing
            g.Columns.Clear()
            g.AutoGenerateColumns = Columns.Count = 0
            g.ReadOnly = Not OptionsBehavior.Editable
            g.AutoSizeColumnsMode = If(OptionsView.ColumnAutoWidth, DataGridViewAutoSizeColumnsMode.Fill, DataGridViewAutoSizeColumnsMode.None)
            For Each c In VisibleColumns
                Dim col As New DataGridViewTextBoxColumn With {.DataPropertyName = c.FieldName, .HeaderText = c.Caption, .Name = c.Name,
                    .ReadOnly = Not c.OptionsColumn.AllowEdit OrElse c.OptionsColumn.ReadOnly,
                    .SortMode = If(OptionsCustomization.AllowSort, DataGridViewColumnSortMode.Automatic, DataGridViewColumnSortMode.NotSortable)}
                If c.Width > 0 Then col.Width = c.Width
                col.DefaultCellStyle.Format = c.DisplayFormat.FormatString
                g.Columns.Add(col)
            Next
            ' A new context, so the same list bound again gets a new CurrencyManager, not one whose position lies past its end.
            g.BindingContext = New BindingContext
            g.DataSource = ds
            ' Only the first SortInfo entry is applied, and only to a DataTable or DataView
            ' source, whereas DevExpress sorts list sources too and by several columns.
            If SortInfo.Count = 0 OrElse Not TypeOf g.DataSource Is DataTable AndAlso Not TypeOf g.DataSource Is DataView Then Return
            Dim sc = g.Columns.Cast(Of DataGridViewColumn).FirstOrDefault(Function(c) c.DataPropertyName = SortInfo(0).Column.FieldName)
            If sc IsNot Nothing Then g.Sort(sc, If(SortInfo(0).SortOrder = Data.ColumnSortOrder.Descending, ListSortDirection.Descending, ListSortDirection.Ascending))
        End Sub

        Public Sub BestFitColumns()
            If _gc IsNot Nothing AndAlso Not OptionsView.ColumnAutoWidth Then _gc.Grid.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
        End Sub

        ''' <summary>Nothing to do: the stand-in shows rows ungrouped.</summary>
        Public Sub ExpandAllGroups()
        End Sub

        ''' <summary>
        ''' Read-only here, whereas DevExpress also lets code set FocusedRowHandle to move the
        ''' focus.
        ''' </summary>
        Public ReadOnly Property FocusedRowHandle As Integer
            Get
                Return If(_gc Is Nothing OrElse _gc.Grid.CurrentRow Is Nothing, InvalidRowHandle, _gc.Grid.CurrentRow.Index)
            End Get
        End Property

        ''' <summary>The bound object of the focused row (a DataRowView for a DataTable).</summary>
        Public Function GetFocusedRow() As Object
            Return If(FocusedRowHandle = InvalidRowHandle, Nothing, _gc.Grid.CurrentRow.DataBoundItem)
        End Function

        Public Function GetRowCellValue(rowHandle As Integer, column As GridColumn) As Object
            If _gc Is Nothing OrElse rowHandle < 0 OrElse rowHandle >= _gc.Grid.RowCount Then Return Nothing
            Return FieldValue(_gc.Grid.Rows(rowHandle).DataBoundItem, column.FieldName)
        End Function
    End Class

End Namespace
