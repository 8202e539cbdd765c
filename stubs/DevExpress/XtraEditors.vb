' Stand-in for DevExpress.XtraEditors (+ .Controls, .Repository) of the DevExpress WinForms suite:
' each editor is the plain System.Windows.Forms control that does the same job (XtraForm a Form,
' TextEdit a TextBox, ComboBoxEdit a ComboBox, CheckEdit a CheckBox, ...). Only the members the
' program uses. An editor's "Properties" object passes its settings on to the control.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors

    Public Enum SplitFixedPanel
        None
        Panel1
        Panel2
    End Enum

    Public Enum SplitPanelVisibility
        Both
        Panel1
        Panel2
    End Enum

    Public Enum LabelAutoSizeMode
        [Default]
        None
        Horizontal
        Vertical
    End Enum

    Public Class XtraForm
        Inherits Form

        ' An 8.25 pt sans serif, as DevExpress forms draw; Liberation Sans measures like the designer's
        ' 6 x 13 base, where Mono's default font would enlarge every form past its maximum size.
        Public Sub New()
            Font = New Font("Liberation Sans", 8.25F)
        End Sub

        ' Mono leaves a form disabled when it was shown before and then opens with ShowDialog.
        Protected Overrides Sub OnVisibleChanged(e As EventArgs)
            If Visible AndAlso Modal Then Enabled = True
            MyBase.OnVisibleChanged(e)
        End Sub
    End Class

    Public Class XtraMessageBox
        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Return MessageBox.Show(text, caption, buttons, icon)
        End Function
    End Class

    Public Class TextEdit
        Inherits TextBox
        Private _last As String = "", _reverting As Boolean
        Public ReadOnly Property Properties As RepositoryItemTextEdit
        Public Property MenuManager As Object
        Public Property StyleController As Object
        Public Event EditValueChanged As EventHandler
        Public Event EditValueChanging(sender As Object, e As ChangingEventArgs)

        Public Sub New()
            Properties = CreateProperties()
        End Sub

        Protected Overridable Function CreateProperties() As RepositoryItemTextEdit
            Return New RepositoryItemTextEdit(Me)
        End Function

        Public Property EditValue As Object
            Get
                Return Text
            End Get
            Set(value As Object)
                Text = If(value Is Nothing OrElse IsDBNull(value), "", value.ToString)
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            If _reverting Then Return
            Dim a As New ChangingEventArgs(_last, Text)
            RaiseEvent EditValueChanging(Me, a)
            If a.Cancel Then
                _reverting = True
                Text = _last
                _reverting = False
                Return
            End If
            _last = Text
            MyBase.OnTextChanged(e)
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>A text box with a "..." button at its right that raises ButtonClick.</summary>
    Public Class ButtonEdit
        Inherits TextEdit
        Public Event ButtonClick(sender As Object, e As ButtonPressedEventArgs)

        Protected Overrides Function CreateProperties() As RepositoryItemTextEdit
            Dim p As New RepositoryItemTextEdit(Me)
            p.Buttons.Changed = AddressOf MakeButtons
            Return p
        End Function

        Private Sub MakeButtons()
            For Each b In Controls.OfType(Of Button).ToList
                Controls.Remove(b)
            Next
            For Each eb In Properties.Buttons
                Dim b As New Button With {.Dock = DockStyle.Right, .Width = 22, .Cursor = Cursors.Default, .Tag = eb}
                AddHandler b.Paint, Sub(s, e) ' "..." drawn, as a text would not fit in the text box's height
                                        For i = -1 To 1
                                            e.Graphics.FillRectangle(SystemBrushes.ControlText, b.Width \ 2 + i * 4 - 1, b.Height \ 2 - 1, 2, 2)
                                        Next
                                    End Sub
                AddHandler b.Click, Sub(s, e) RaiseEvent ButtonClick(Me, New ButtonPressedEventArgs(CType(CType(s, Button).Tag, EditorButton)))
                Controls.Add(b)
            Next
        End Sub
    End Class

    Public Class ComboBoxEdit
        Inherits ComboBox
        Public ReadOnly Property Properties As RepositoryItemComboBox
        Public Property MenuManager As Object
        Public Property StyleController As Object
        Public Event EditValueChanged As EventHandler

        Public Sub New()
            Properties = New RepositoryItemComboBox(Me)
        End Sub

        Public Property EditValue As Object
            Get
                Return If(SelectedIndex >= 0, SelectedItem, Text)
            End Get
            Set(value As Object)
                Text = If(value Is Nothing OrElse IsDBNull(value), "", value.ToString)
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
        End Sub

        ' Enter confirms the entry chosen with the arrow keys: kept from the text part, where Mono's ComboBox
        ' would clear SelectedIndex on the key press.
        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.KeyChar = vbCr Then e.Handled = True
        End Sub
    End Class

    ''' <summary>A drop-down list of ImageComboBoxItems; EditValue is the chosen item's Value.</summary>
    Public Class ImageComboBoxEdit
        Inherits ComboBox
        Public ReadOnly Property Properties As RepositoryItemImageComboBox

        Public Sub New()
            DropDownStyle = ComboBoxStyle.DropDownList
            Properties = New RepositoryItemImageComboBox(Me)
        End Sub

        Public Property EditValue As Object
            Get
                Return If(SelectedItem Is Nothing, Nothing, CType(SelectedItem, ImageComboBoxItem).Value)
            End Get
            Set(value As Object)
                SelectedIndex = Items.Cast(Of ImageComboBoxItem).ToList.FindIndex(Function(i) Equals(i.Value, value))
            End Set
        End Property
    End Class

    ''' <summary>A drop-down list of the rows of Properties.DataSource; the text shows the view's visible columns.</summary>
    Public Class GridLookUpEdit
        Inherits ComboBox
        Public ReadOnly Property Properties As RepositoryItemGridLookUpEdit

        Public Sub New()
            DropDownStyle = ComboBoxStyle.DropDownList
            FormattingEnabled = True
            Properties = New RepositoryItemGridLookUpEdit(Me)
        End Sub

        Public Property EditValue As Object
            Get
                Return If(SelectedIndex < 0, Nothing, If(ValueMember = "", SelectedItem, SelectedValue))
            End Get
            Set(value As Object)
                If DataSource IsNot Nothing AndAlso ValueMember <> "" Then SelectedValue = value
            End Set
        End Property

        ''' <summary>The chosen row as bound (a DataRowView for a DataTable), or Nothing.</summary>
        Public Function GetSelectedDataRow() As Object
            Return SelectedItem
        End Function

        Protected Overrides Sub OnFormat(e As ListControlConvertEventArgs)
            MyBase.OnFormat(e)
            Dim v = Properties.View
            If v Is Nothing OrElse e.ListItem Is Nothing Then Return
            Dim cols = v.VisibleColumns
            If cols.Count > 0 Then e.Value = String.Join("   ", cols.Select(Function(c) c.FormatValue(XtraGrid.Views.Base.BaseView.FieldValue(e.ListItem, c.FieldName))))
        End Sub
    End Class

    Public Class CheckEdit
        Inherits CheckBox
        Public ReadOnly Property Properties As RepositoryItemCheckEdit
        Public Property MenuManager As Object
        Public Property StyleController As Object

        Public Sub New()
            Properties = New RepositoryItemCheckEdit(Me)
        End Sub

        Public Property EditValue As Object
            Get
                Return Checked
            End Get
            Set(value As Object)
                Checked = Not (value Is Nothing OrElse IsDBNull(value) OrElse value.ToString = "") AndAlso CBool(value)
            End Set
        End Property
    End Class

    ''' <summary>A row of radio buttons, one per item; EditValue is the value of the checked one.</summary>
    Public Class RadioGroup
        Inherits Panel
        Private _value As Object
        Public ReadOnly Property Properties As RepositoryItemRadioGroup
        Public Property MenuManager As Object
        Public Property StyleController As Object
        Public Event EditValueChanged As EventHandler

        Public Sub New()
            Properties = New RepositoryItemRadioGroup(Me)
            Properties.Items.Changed = AddressOf MakeButtons
        End Sub

        Public Property EditValue As Object
            Get
                Return _value
            End Get
            Set(value As Object)
                If Equals(value, _value) Then Return
                _value = value
                For Each r As RadioButton In Controls
                    r.Checked = Equals(CType(r.Tag, RadioGroupItem).Value, value)
                Next
                RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Private Sub MakeButtons()
            Controls.Clear()
            For Each it In Properties.Items
                Dim r As New RadioButton With {.Text = it.Description, .Tag = it, .Checked = Equals(it.Value, _value)}
                AddHandler r.CheckedChanged, Sub(s, e) If CType(s, RadioButton).Checked Then EditValue = CType(CType(s, RadioButton).Tag, RadioGroupItem).Value
                Controls.Add(r)
            Next
            PerformLayout()
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            If Controls.Count = 0 Then Return
            Dim w = ClientSize.Width \ Controls.Count
            For i = 0 To Controls.Count - 1
                Controls(i).SetBounds(i * w + 4, (ClientSize.Height - 20) \ 2, w - 4, 20)
            Next
        End Sub
    End Class

    ''' <summary>A progress bar whose Text (and EditValue) is the position, shown up to Properties.Maximum.</summary>
    Public Class ProgressBarControl
        Inherits ProgressBar
        Private _pos As Integer
        Public ReadOnly Property Properties As RepositoryItemProgressBar
        Public Property MenuManager As Object
        Public Property StyleController As Object

        Public Sub New()
            Properties = New RepositoryItemProgressBar(Me)
        End Sub

        Public Property EditValue As Object
            Get
                Return _pos
            End Get
            Set(value As Object)
                _pos = If(value Is Nothing OrElse IsDBNull(value) OrElse value.ToString = "", 0, CInt(value))
                MyBase.Value = Math.Max(Minimum, Math.Min(_pos, Maximum))
            End Set
        End Property

        <Browsable(True)>
        Public Overrides Property Text As String
            Get
                Return _pos.ToString
            End Get
            Set(value As String)
                EditValue = value
            End Set
        End Property
    End Class

    Public Class LabelControl
        Inherits Label
        Public ReadOnly Property Appearance As AppearanceObject

        Public Sub New()
            AutoSize = True
            Appearance = New AppearanceObject(Me)
        End Sub

        Public Property AutoSizeMode As LabelAutoSizeMode
            Get
                Return If(AutoSize, LabelAutoSizeMode.Default, LabelAutoSizeMode.None)
            End Get
            Set(value As LabelAutoSizeMode)
                AutoSize = value <> LabelAutoSizeMode.None
            End Set
        End Property
    End Class

    Public Class SimpleButton
        Inherits Button
        Public ReadOnly Property Appearance As AppearanceObject
        Public Property StyleController As Object

        Public Sub New()
            Appearance = New AppearanceObject(Me)
            TextImageRelation = TextImageRelation.ImageBeforeText
        End Sub
    End Class

    ''' <summary>A checked list; Items(i).CheckState reads and sets the check mark of row i.</summary>
    Public Class CheckedListBoxControl
        Inherits CheckedListBox
        Implements ISupportInitialize
        Private _tip As SuperToolTip
        Public Shadows ReadOnly Property Items As New CheckedListBoxItemCollection(Me)
        Public Property StyleController As Object

        Public Sub New()
            CheckOnClick = True
        End Sub

        Friend ReadOnly Property BaseItems As ObjectCollection
            Get
                Return MyBase.Items
            End Get
        End Property

        Public Property SuperTip As SuperToolTip
            Get
                Return _tip
            End Get
            Set(value As SuperToolTip)
                _tip = value
                Dim t As New ToolTip
                t.SetToolTip(Me, value.ToString)
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class CheckedListBoxItemCollection
        Private ReadOnly _owner As CheckedListBoxControl

        Friend Sub New(owner As CheckedListBoxControl)
            _owner = owner
        End Sub

        Public Sub AddRange(items As CheckedListBoxItem())
            For Each i In items
                i.Owner = _owner
                _owner.BaseItems.Add(i, i.StoredState)
            Next
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As CheckedListBoxItem
            Get
                Return CType(_owner.BaseItems(index), CheckedListBoxItem)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _owner.BaseItems.Count
            End Get
        End Property
    End Class

    Public Class GroupControl
        Inherits GroupBox
        Implements ISupportInitialize
        ''' <summary>Kept only: a GroupBox's font would pass on to the controls inside it.</summary>
        Public ReadOnly Property AppearanceCaption As New AppearanceObject

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class PanelControl
        Inherits Panel
        Implements ISupportInitialize

        Public Sub New()
            BorderStyle = BorderStyle.FixedSingle
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class ListBoxControl
        Inherits ListBox
    End Class

    ''' <summary>Two panels side by side; PanelVisibility shows one of them alone.</summary>
    Public Class SplitContainerControl
        Inherits SplitContainer
        Implements ISupportInitialize
        Private _pos As Integer = -1
        Private _vis As SplitPanelVisibility

        Public Shadows Property FixedPanel As SplitFixedPanel
            Get
                Return CType(MyBase.FixedPanel, SplitFixedPanel)
            End Get
            Set(value As SplitFixedPanel)
                MyBase.FixedPanel = CType(value, FixedPanel)
            End Set
        End Property

        Public Property SplitterPosition As Integer
            Get
                Return SplitterDistance
            End Get
            Set(value As Integer)
                _pos = value
                ApplyPosition()
            End Set
        End Property

        Public Property PanelVisibility As SplitPanelVisibility
            Get
                Return _vis
            End Get
            Set(value As SplitPanelVisibility)
                _vis = value
                Panel1Collapsed = value = SplitPanelVisibility.Panel2
                Panel2Collapsed = value = SplitPanelVisibility.Panel1
            End Set
        End Property

        Private Sub ApplyPosition()
            If _pos >= Panel1MinSize AndAlso _pos <= Width - Panel2MinSize - SplitterWidth Then SplitterDistance = _pos
        End Sub

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            ApplyPosition()
        End Sub

        Public Shadows Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Shadows Sub EndInit() Implements ISupportInitialize.EndInit
            ApplyPosition()
        End Sub
    End Class

    Public Class NavigatorButtonBase
        Public Property Tag As Object
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
        Public Property ImageIndex As Integer = -1
        Public Property Hint As String = ""
        Friend Caption As String
    End Class

    Public Class NavigatorButton
        Inherits NavigatorButtonBase
    End Class

    Public Class NavigatorCustomButton
        Inherits NavigatorButtonBase

        Public Sub New(index As Integer, imageIndex As Integer, enabled As Boolean, visible As Boolean, hint As String, tag As Object)
            Me.ImageIndex = imageIndex
            Me.Enabled = enabled
            Me.Visible = visible
            Me.Hint = hint
            Me.Tag = tag
            Caption = If(hint <> "", hint, CStr(tag))
        End Sub
    End Class

    Public Class NavigatorButtonClickEventArgs
        Inherits EventArgs
        Public ReadOnly Property Button As NavigatorButtonBase
        Public Property Handled As Boolean

        Public Sub New(button As NavigatorButtonBase)
            Me.Button = button
        End Sub
    End Class

    Public Class NavigatorButtons
        Public ReadOnly Property First As New NavigatorButton With {.Caption = "|<"}
        Public ReadOnly Property PrevPage As New NavigatorButton With {.Caption = "<<"}
        Public ReadOnly Property Prev As New NavigatorButton With {.Caption = "<"}
        Public ReadOnly Property [Next] As New NavigatorButton With {.Caption = ">"}
        Public ReadOnly Property NextPage As New NavigatorButton With {.Caption = ">>"}
        Public ReadOnly Property Last As New NavigatorButton With {.Caption = ">|"}
        Public ReadOnly Property Append As New NavigatorButton With {.Caption = "+"}
        Public ReadOnly Property Remove As New NavigatorButton With {.Caption = "-"}
        Public ReadOnly Property Edit As New NavigatorButton With {.Caption = "Edit"}
        Public ReadOnly Property EndEdit As New NavigatorButton With {.Caption = "OK"}
        Public ReadOnly Property CancelEdit As New NavigatorButton With {.Caption = "X"}
        Public Property ImageList As Object

        Friend Function All() As NavigatorButton()
            Return {First, PrevPage, Prev, [Next], NextPage, Last, Append, Remove, Edit, EndEdit, CancelEdit}
        End Function
    End Class

    ''' <summary>The record navigator under a grid: a tool strip of its buttons and "record n of m".</summary>
    Public Class ControlNavigator
        Inherits ToolStrip
        Private ReadOnly _grid As DataGridView
        Private ReadOnly _label As New ToolStripLabel
        Public ReadOnly Property Buttons As New NavigatorButtons
        Public ReadOnly Property CustomButtons As New NotifyList(Of NavigatorCustomButton)
        Public Property TextStringFormat As String = "Record {0} of {1}"
        Public Event ButtonClick(sender As Object, e As NavigatorButtonClickEventArgs)

        Friend Sub New(grid As DataGridView)
            MyBase.New()
            _grid = grid
            Dock = DockStyle.Bottom
            GripStyle = ToolStripGripStyle.Hidden
            AddHandler grid.CurrentCellChanged, AddressOf UpdateText
            AddHandler grid.RowsAdded, AddressOf UpdateText
            AddHandler grid.RowsRemoved, AddressOf UpdateText
        End Sub

        ''' <summary>Makes the strip's items from the buttons (called once the grid is shown).</summary>
        Friend Sub Build()
            Items.Clear()
            Dim imgs = TryCast(Buttons.ImageList, ImageCollection)
            For Each b In Buttons.All.Cast(Of NavigatorButtonBase).Concat(CustomButtons)
                If Not b.Visible Then Continue For
                Dim img = If(imgs Is Nothing, Nothing, imgs.Image(b.ImageIndex))
                Dim t As New ToolStripButton(If(img Is Nothing, b.Caption, ""), img) With {.Enabled = b.Enabled, .Tag = b, .ToolTipText = b.Hint}
                AddHandler t.Click, Sub(s, e) Press(CType(CType(s, ToolStripItem).Tag, NavigatorButtonBase))
                Items.Add(t)
            Next
            Items.Add(_label)
            UpdateText()
        End Sub

        Private Sub Press(b As NavigatorButtonBase)
            Dim e As New NavigatorButtonClickEventArgs(b)
            RaiseEvent ButtonClick(Me, e)
            If e.Handled OrElse TypeOf b Is NavigatorCustomButton OrElse _grid.DataSource Is Nothing Then Return
            Dim cm = CType(_grid.BindingContext(_grid.DataSource, _grid.DataMember), CurrencyManager)
            Dim page = Math.Max(1, _grid.DisplayedRowCount(False))
            With Buttons
                If b Is .First Then cm.Position = 0
                If b Is .PrevPage Then cm.Position -= page
                If b Is .Prev Then cm.Position -= 1
                If b Is .Next Then cm.Position += 1
                If b Is .NextPage Then cm.Position += page
                If b Is .Last Then cm.Position = cm.Count - 1
                If b Is .Append Then cm.AddNew()
                If b Is .Remove AndAlso cm.Position >= 0 Then cm.RemoveAt(cm.Position)
                If b Is .Edit Then _grid.BeginEdit(True)
                If b Is .EndEdit Then _grid.EndEdit() : cm.EndCurrentEdit()
                If b Is .CancelEdit Then _grid.CancelEdit() : cm.CancelCurrentEdit()
            End With
        End Sub

        Private Sub UpdateText()
            Dim pos = If(_grid.CurrentRow Is Nothing, 0, _grid.CurrentRow.Index + 1)
            _label.Text = String.Format(TextStringFormat, pos, _grid.RowCount)
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Controls

    Public Enum ButtonPredefines
        Ellipsis
        Combo
    End Enum

    Public Enum BestFitMode
        None
        BestFit
        BestFitResizePopup
    End Enum

    Public Class EditorButton
        Public ReadOnly Property Kind As ButtonPredefines

        Public Sub New()
        End Sub

        Public Sub New(kind As ButtonPredefines)
            Me.Kind = kind
        End Sub
    End Class

    Public Class ButtonPressedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Button As EditorButton

        Public Sub New(button As EditorButton)
            Me.Button = button
        End Sub
    End Class

    Public Class ChangingEventArgs
        Inherits CancelEventArgs
        Public ReadOnly Property OldValue As Object
        Public Property NewValue As Object

        Public Sub New(oldValue As Object, newValue As Object)
            Me.OldValue = oldValue
            Me.NewValue = newValue
        End Sub
    End Class

    Public Class CheckedListBoxItem
        Friend Owner As CheckedListBoxControl
        Friend StoredState As CheckState
        Public Property Value As Object
        Public Property Description As String

        Public Sub New(value As Object, description As String)
            Me.Value = value
            Me.Description = description
        End Sub

        Public Property CheckState As CheckState
            Get
                Return If(Owner Is Nothing, StoredState, Owner.GetItemCheckState(Owner.BaseItems.IndexOf(Me)))
            End Get
            Set(value As CheckState)
                StoredState = value
                If Owner IsNot Nothing Then Owner.SetItemCheckState(Owner.BaseItems.IndexOf(Me), value)
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return If(Description, CStr(Value))
        End Function
    End Class

    Public Class ImageComboBoxItem
        Public Property Description As String = ""
        Public Property Value As Object
        Public Property ImageIndex As Integer = -1

        Public Sub New()
        End Sub

        Public Sub New(description As String, value As Object, imageIndex As Integer)
            Me.Description = description
            Me.Value = value
            Me.ImageIndex = imageIndex
        End Sub

        Public Overrides Function ToString() As String
            Return Description
        End Function
    End Class

    Public Class RadioGroupItem
        Public Property Value As Object
        Public Property Description As String

        Public Sub New(value As Object, description As String)
            Me.Value = value
            Me.Description = description
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Repository

    ''' <summary>An editor's settings; what belongs to the control is passed on to it.</summary>
    Public Class RepositoryItem
        Implements ISupportInitialize
        Protected ReadOnly Owner As Control
        Public ReadOnly Property Appearance As AppearanceObject
        Public ReadOnly Property Buttons As New NotifyList(Of EditorButton)

        Public Sub New(owner As Control)
            Me.Owner = owner
            Appearance = New AppearanceObject(owner)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RepositoryItemTextEdit
        Inherits RepositoryItem
        Public Property NullValuePromptShowForEmptyValue As Boolean

        Public Sub New(owner As TextBox)
            MyBase.New(owner)
        End Sub

        Public Property PasswordChar As Char
            Get
                Return CType(Owner, TextBox).PasswordChar
            End Get
            Set(value As Char)
                CType(Owner, TextBox).PasswordChar = value
            End Set
        End Property
    End Class

    Public Class RepositoryItemComboBox
        Inherits RepositoryItem

        Public Sub New(owner As ComboBox)
            MyBase.New(owner)
        End Sub

        Public ReadOnly Property Items As ComboBox.ObjectCollection
            Get
                Return CType(Owner, ComboBox).Items
            End Get
        End Property
    End Class

    Public Class RepositoryItemImageComboBox
        Inherits RepositoryItemComboBox

        Public Sub New(owner As ComboBox)
            MyBase.New(owner)
        End Sub
    End Class

    Public Class RepositoryItemGridLookUpEdit
        Inherits RepositoryItem
        Public Property NullText As String
        Public Property View As XtraGrid.Views.Grid.GridView
        Public Property BestFitMode As BestFitMode
        Public ReadOnly Property AppearanceDropDown As New AppearanceObject

        Public Sub New(owner As ComboBox)
            MyBase.New(owner)
        End Sub

        Private ReadOnly Property Box As ComboBox
            Get
                Return CType(Owner, ComboBox)
            End Get
        End Property

        Public Property DataSource As Object
            Get
                Return Box.DataSource
            End Get
            Set(value As Object)
                Box.DataSource = value
            End Set
        End Property

        Public Property DisplayMember As String
            Get
                Return Box.DisplayMember
            End Get
            Set(value As String)
                Box.DisplayMember = value
            End Set
        End Property

        Public Property ValueMember As String
            Get
                Return Box.ValueMember
            End Get
            Set(value As String)
                Box.ValueMember = value
            End Set
        End Property
    End Class

    Public Class RepositoryItemCheckEdit
        Inherits RepositoryItem

        Public Sub New(owner As CheckBox)
            MyBase.New(owner)
        End Sub

        Public Property Caption As String
            Get
                Return Owner.Text
            End Get
            Set(value As String)
                Owner.Text = value
            End Set
        End Property
    End Class

    Public Class RepositoryItemRadioGroup
        Inherits RepositoryItem
        Public ReadOnly Property Items As New NotifyList(Of RadioGroupItem)

        Public Sub New(owner As Control)
            MyBase.New(owner)
        End Sub
    End Class

    Public Class RepositoryItemProgressBar
        Inherits RepositoryItem
        Public Property ShowTitle As Boolean

        Public Sub New(owner As ProgressBar)
            MyBase.New(owner)
        End Sub

        Public Property Maximum As Integer
            Get
                Return CType(Owner, ProgressBar).Maximum
            End Get
            Set(value As Integer)
                Dim p = CType(Owner, XtraEditors.ProgressBarControl)
                p.Value = Math.Min(p.Value, Math.Max(0, value))
                p.Maximum = Math.Max(0, value)
                p.EditValue = p.EditValue ' shows the kept position again within the new range
            End Set
        End Property
    End Class

End Namespace
