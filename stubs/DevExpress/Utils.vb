' Stand-in for DevExpress.Utils, DevExpress.Data and XtraReports.UI.LineDirection (DevExpress WinForms): the enums, appearance,
' image collection and super tooltip types the program's forms use, on plain System.Windows.Forms.
Imports System.Collections.ObjectModel

Namespace DevExpress.Utils

    Public Enum DefaultBoolean
        [True]
        [False]
        [Default]
    End Enum

    Public Enum FormatType
        None
        Numeric
        DateTime
        Custom
    End Enum

    Public Enum HorzAlignment
        [Default]
        Near
        Center
        Far
    End Enum

    ''' <summary>A list that tells its owner when it changes (editor items, buttons, columns).</summary>
    Public Class NotifyList(Of T)
        Inherits Collection(Of T)
        Friend Changed As Action

        Public Sub AddRange(range As IEnumerable(Of T))
            For Each i In range
                Items.Add(i)
            Next
            Changed?.Invoke()
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item)
            Changed?.Invoke()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            Changed?.Invoke()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            Changed?.Invoke()
        End Sub
    End Class

    Public Class FormatInfo
        Public Property FormatString As String = ""
        Public Property FormatType As FormatType
    End Class

    Public Class AppearanceOptions
        Public Property UseFont As Boolean
        Public Property UseForeColor As Boolean
        Public Property UseBackColor As Boolean
    End Class

    Public Class TextOptions
        Friend Owner As Control
        Private _h As HorzAlignment

        Public Property HAlignment As HorzAlignment
            Get
                Return _h
            End Get
            Set(value As HorzAlignment)
                _h = value
                Dim l = TryCast(Owner, Label)
                If l IsNot Nothing Then l.TextAlign = If(value = HorzAlignment.Center, ContentAlignment.TopCenter, If(value = HorzAlignment.Far, ContentAlignment.TopRight, ContentAlignment.TopLeft))
            End Set
        End Property
    End Class

    ''' <summary>Font and colours; when it belongs to a control, setting them sets the control's.</summary>
    Public Class AppearanceObject
        Private ReadOnly _owner As Control
        Private _font As Font
        Private _fore, _back As Color
        Public ReadOnly Property Options As New AppearanceOptions
        Public ReadOnly Property TextOptions As New TextOptions

        Public Sub New()
        End Sub

        Public Sub New(owner As Control)
            _owner = owner
            TextOptions.Owner = owner
        End Sub

        Public Property Font As Font
            Get
                Return _font
            End Get
            Set(value As Font)
                _font = value
                If _owner IsNot Nothing Then _owner.Font = value
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return _fore
            End Get
            Set(value As Color)
                _fore = value
                If _owner IsNot Nothing Then _owner.ForeColor = value
            End Set
        End Property

        Public Property BackColor As Color
            Get
                Return _back
            End Get
            Set(value As Color)
                _back = value
                If _owner IsNot Nothing Then _owner.BackColor = value
            End Set
        End Property
    End Class

    ''' <summary>What a form's resources hold for an image collection: its images.</summary>
    <Serializable>
    Public Class ImageCollectionStreamer
        Public Property Images As New List(Of Image)
    End Class

    Public Class ImageCollectionImages
        Inherits List(Of Image)
        Public ReadOnly Property Keys As New Dictionary(Of Integer, String)

        Public Sub SetKeyName(index As Integer, name As String)
            Keys(index) = name
        End Sub
    End Class

    Public Class ImageCollection
        Inherits Component
        Implements ISupportInitialize
        Private _stream As ImageCollectionStreamer
        Public ReadOnly Property Images As New ImageCollectionImages

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Property ImageStream As ImageCollectionStreamer
            Get
                Return _stream
            End Get
            Set(value As ImageCollectionStreamer)
                _stream = value
                Images.Clear()
                If value IsNot Nothing Then Images.AddRange(value.Images)
            End Set
        End Property

        ''' <summary>The image at index, or Nothing when there is none.</summary>
        Friend Function Image(index As Integer) As Image
            Return If(index >= 0 AndAlso index < Images.Count, Images(index), Nothing)
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class BaseToolTipItem
        Public Property Text As String = ""
        Public Property LeftIndent As Integer
    End Class

    Public Class ToolTipItem
        Inherits BaseToolTipItem
    End Class

    Public Class ToolTipTitleItem
        Inherits BaseToolTipItem
    End Class

    Public Class ToolTipSeparatorItem
        Inherits BaseToolTipItem
    End Class

    Public Class SuperToolTip
        Public ReadOnly Property Items As New List(Of BaseToolTipItem)

        Public Overrides Function ToString() As String
            Return String.Join(vbCrLf, Items.Select(Function(i) If(TypeOf i Is ToolTipSeparatorItem, "", Space(i.LeftIndent \ 3) & i.Text)))
        End Function
    End Class

End Namespace

Namespace DevExpress.Data
    Public Enum ColumnSortOrder
        None
        Ascending
        Descending
    End Enum
End Namespace

Namespace DevExpress.XtraReports.UI
    Public Enum LineDirection
        Horizontal
        Vertical
        Slant
        BackSlant
    End Enum
End Namespace
