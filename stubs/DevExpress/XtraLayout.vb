' Stand-in for DevExpress.XtraLayout (+ .Utils) of the DevExpress WinForms suite: LayoutControl is a
' Panel that keeps the locations the designer gave its controls. Each item with a visible text gets
' a label left of its control; groups with borders are drawn as a frame with their caption around
' their items. Item.Visibility shows or hides the control and its label, Group.Enabled enables or
' disables the controls in the group.
Imports DevExpress.Utils
Imports DevExpress.XtraLayout.Utils

Namespace DevExpress.XtraLayout.Utils
    Public Enum LayoutVisibility
        Always
        Never
    End Enum
End Namespace

Namespace DevExpress.XtraLayout

    Public Enum SizeConstraintsType
        [Default]
        SupportHorzAlignment
        Custom
    End Enum

    Public MustInherit Class BaseLayoutItem
        Implements ISupportInitialize
        Protected _text As String = ""
        Public Property Name As String = ""
        Public Property CustomizationFormText As String = ""
        Public Property Location As Point
        Public Property Size As Size
        Public Property TextVisible As Boolean = True

        Public Overridable Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
            End Set
        End Property

        ''' <summary>Where the item shows on the layout control, or Empty when nothing of it shows.</summary>
        Friend MustOverride Function Bounds() As Rectangle
        Friend MustOverride Sub Arrange(owner As LayoutControl)
        Friend MustOverride Sub SetEnabled(value As Boolean)

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class LayoutControlItem
        Inherits BaseLayoutItem
        Private _control As Control
        Private _label As Label
        Private _vis As LayoutVisibility
        Public Property MaxSize As Size
        Public Property MinSize As Size
        Public Property SizeConstraintsType As SizeConstraintsType
        Public Property TextSize As Size
        Public Property TextToControlDistance As Integer = 5

        Public Property Control As Control
            Get
                Return _control
            End Get
            Set(value As Control)
                _control = value
                Visibility = _vis
            End Set
        End Property

        Public Overrides Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                If _label IsNot Nothing Then _label.Text = value
            End Set
        End Property

        Public Property Visibility As LayoutVisibility
            Get
                Return _vis
            End Get
            Set(value As LayoutVisibility)
                _vis = value
                If _control IsNot Nothing Then _control.Visible = value = LayoutVisibility.Always
                If _label IsNot Nothing Then _label.Visible = value = LayoutVisibility.Always
                If _control IsNot Nothing Then _control.Parent?.Invalidate() ' the group frames follow
            End Set
        End Property

        Friend Overrides Sub Arrange(owner As LayoutControl)
            If _control Is Nothing OrElse Not TextVisible OrElse _label IsNot Nothing Then Return
            Dim w = If(TextSize.Width > 0, TextSize.Width, TextRenderer.MeasureText(_text, owner.Font).Width)
            _label = New Label With {.Text = _text, .AutoEllipsis = True, .Visible = _vis = LayoutVisibility.Always,
                .Bounds = New Rectangle(_control.Left - w - TextToControlDistance, _control.Top, w + 2, _control.Height), .TextAlign = ContentAlignment.MiddleLeft}
            owner.Controls.Add(_label)
        End Sub

        Friend Overrides Function Bounds() As Rectangle
            If _control Is Nothing OrElse _vis = LayoutVisibility.Never Then Return Rectangle.Empty
            Return If(_label Is Nothing, _control.Bounds, Rectangle.Union(_control.Bounds, _label.Bounds))
        End Function

        Friend Overrides Sub SetEnabled(value As Boolean)
            If _control IsNot Nothing Then _control.Enabled = value
        End Sub
    End Class

    Public Class LayoutControlGroup
        Inherits BaseLayoutItem
        Private _enabled As Boolean = True
        Public ReadOnly Property Items As New List(Of BaseLayoutItem)
        Public Property GroupBordersVisible As Boolean = True
        Public Property EnableIndentsWithoutBorders As DefaultBoolean = DefaultBoolean.Default

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                SetEnabled(value)
            End Set
        End Property

        Friend Overrides Sub SetEnabled(value As Boolean)
            For Each i In Items
                i.SetEnabled(value)
            Next
        End Sub

        Friend Overrides Sub Arrange(owner As LayoutControl)
            For Each i In Items
                i.Arrange(owner)
            Next
        End Sub

        ''' <summary>Its items' area, with room for frame and caption when it has borders.</summary>
        Friend Overrides Function Bounds() As Rectangle
            Dim r = Rectangle.Empty
            For Each i In Items
                Dim b = i.Bounds
                If Not b.IsEmpty Then r = If(r.IsEmpty, b, Rectangle.Union(r, b))
            Next
            If r.IsEmpty OrElse Not GroupBordersVisible Then Return r
            Return Rectangle.FromLTRB(r.Left - 8, r.Top - If(TextVisible, 22, 8), r.Right + 8, r.Bottom + 8)
        End Function

        Friend Sub Paint(g As Graphics, font As Font)
            Dim r = Bounds()
            If GroupBordersVisible AndAlso Not r.IsEmpty Then
                g.DrawRectangle(SystemPens.ControlDark, r)
                If TextVisible Then
                    g.FillRectangle(SystemBrushes.ControlLight, r.Left + 1, r.Top + 1, r.Width - 1, 18)
                    TextRenderer.DrawText(g, _text, font, New Point(r.Left + 6, r.Top + 3), SystemColors.ControlText)
                End If
            End If
            For Each grp In Items.OfType(Of LayoutControlGroup)
                grp.Paint(g, font)
            Next
        End Sub
    End Class

    Public Class OptionsView
        Public Property UseDefaultDragAndDropRendering As Boolean = True
    End Class

    Public Class OptionsCustomizationForm
        Public Property DesignTimeCustomizationFormPositionAndSize As Rectangle
    End Class

    Public Class LayoutControl
        Inherits Panel
        Implements ISupportInitialize
        Public Property Root As LayoutControlGroup
        Public ReadOnly Property OptionsView As New OptionsView
        Public ReadOnly Property OptionsCustomizationForm As New OptionsCustomizationForm

        Public Sub New()
            DoubleBuffered = True
            AutoScroll = True
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        ''' <summary>Adds the item labels (also done when shown, for forms that never call EndInit).</summary>
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If Root IsNot Nothing Then Root.Arrange(Me)
        End Sub

        Protected Overrides Sub OnCreateControl()
            EndInit()
            MyBase.OnCreateControl()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Root Is Nothing Then Return
            Using f As New Font(Font, FontStyle.Bold)
                Root.Paint(e.Graphics, f)
            End Using
        End Sub
    End Class

End Namespace
