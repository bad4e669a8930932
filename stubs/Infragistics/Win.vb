' Stand-in for the Infragistics.Win shared types (Infragistics NetAdvantage for Windows Forms, a commercial
' control suite that cannot be had here): appearances, the defaultable booleans and styles the program
' sets, the UI elements that grid and tree hand to their callers, the tooltip images, and the keyed
' collection behind the explorer bar's groups and the tab control's tabs.
' Written from the program's calls only.

Namespace Infragistics.Win

    Public Enum DefaultableBoolean
        [Default] = 0
        [True] = 1
        [False] = 2
    End Enum

    Public Enum UIElementButtonStyle
        [Default] = 0
        FlatBorderless = 5
        WindowsVista = 15
        ItemButtonToolbar = 20
    End Enum

    Public Enum UIElementBorderStyle
        [Default] = 0
        Rounded1Etched = 11
        Rounded4 = 13
    End Enum

    Public Enum ToolTipImage
        [Default] = 0
        Info = 3
    End Enum

    ''' <summary>
    ''' The look of an element: image, colours and opacity. The control that owns it repaints on
    ''' every change (Changed).
    ''' </summary>
    Public Class Appearance
        Private _image As Image
        Private _backColor As Color = Color.Empty
        Private _backColorDisabled As Color = Color.Empty
        Private _borderColor As Color = Color.Empty
        Private _borderColor2 As Color = Color.Empty
        Private _alphaLevel As Short = 0
        Private _tag As Object

        Public Event Changed As EventHandler

        Public Sub New()
        End Sub

        Private Sub Notify()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Property Image() As Image
            Get
                Return _image
            End Get
            Set(ByVal value As Image)
                _image = value
                Notify()
            End Set
        End Property

        Public Property BackColor() As Color
            Get
                Return _backColor
            End Get
            Set(ByVal value As Color)
                _backColor = value
                Notify()
            End Set
        End Property

        Public Property BackColorDisabled() As Color
            Get
                Return _backColorDisabled
            End Get
            Set(ByVal value As Color)
                _backColorDisabled = value
                Notify()
            End Set
        End Property

        Public Property BorderColor() As Color
            Get
                Return _borderColor
            End Get
            Set(ByVal value As Color)
                _borderColor = value
                Notify()
            End Set
        End Property

        Public Property BorderColor2() As Color
            Get
                Return _borderColor2
            End Get
            Set(ByVal value As Color)
                _borderColor2 = value
                Notify()
            End Set
        End Property

        ''' <summary>Opacity 0..255; 0 means "not set" (fully opaque).</summary>
        Public Property AlphaLevel() As Short
            Get
                Return _alphaLevel
            End Get
            Set(ByVal value As Short)
                _alphaLevel = value
                Notify()
            End Set
        End Property

        Public Property Tag() As Object
            Get
                Return _tag
            End Get
            Set(ByVal value As Object)
                _tag = value
                Notify()
            End Set
        End Property

        ''' <summary>A copy with the same settings (the image itself is shared).</summary>
        Public Function Clone() As Appearance
            Dim copy As New Appearance
            copy._image = _image
            copy._backColor = _backColor
            copy._backColorDisabled = _backColorDisabled
            copy._borderColor = _borderColor
            copy._borderColor2 = _borderColor2
            copy._alphaLevel = _alphaLevel
            copy._tag = _tag
            Return copy
        End Function

        ''' <summary>Opacity as a 0..1 factor (AlphaLevel 0 = opaque).</summary>
        Friend ReadOnly Property Opacity() As Single
            Get
                If _alphaLevel <= 0 OrElse _alphaLevel >= 255 Then Return 1.0F
                Return _alphaLevel / 255.0F
            End Get
        End Property

        ''' <summary>Draws img into rect with this appearance's opacity.</summary>
        Friend Sub DrawImage(ByVal g As Graphics, ByVal img As Image, ByVal rect As Rectangle)
            If img Is Nothing Then Return
            If Opacity >= 1.0F Then
                g.DrawImage(img, rect)
                Return
            End If
            Dim matrix As New Imaging.ColorMatrix()
            matrix.Matrix33 = Opacity
            Using attributes As New Imaging.ImageAttributes()
                attributes.SetColorMatrix(matrix)
                g.DrawImage(img, rect, 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, attributes)
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' A piece of a control's surface (a row, a cell, a scrollbar). GetContext returns the
    ''' object of the asked type that the element or one of its parents stands for.
    ''' </summary>
    Public Class UIElement
        Private ReadOnly _parent As UIElement
        Private ReadOnly _context As Object
        Private ReadOnly _rect As Rectangle
        ''' <summary>Filled on demand by the elements that override PositionChildElements.</summary>
        Protected ReadOnly ChildElements As New List(Of UIElement)

        Public Sub New(ByVal parent As UIElement, ByVal context As Object, ByVal rect As Rectangle)
            _parent = parent
            _context = context
            _rect = rect
            If parent IsNot Nothing Then parent.ChildElements.Add(Me)
        End Sub

        ''' <summary>Overridden by elements that build their children on demand.</summary>
        Protected Overridable Sub PositionChildElements()
        End Sub

        ''' <summary>The innermost element under point (control client coordinates), Nothing when outside.</summary>
        Public Function ElementFromPoint(ByVal point As Point) As UIElement
            If Not _rect.Contains(point) Then Return Nothing
            PositionChildElements()
            For Each child As UIElement In ChildElements
                Dim hit As UIElement = child.ElementFromPoint(point)
                If hit IsNot Nothing Then Return hit
            Next
            Return Me
        End Function

        Public Function GetContext(ByVal type As Type) As Object
            Dim element As UIElement = Me
            While element IsNot Nothing
                If element._context IsNot Nothing AndAlso type.IsInstanceOfType(element._context) Then
                    Return element._context
                End If
                element = element._parent
            End While
            Return Nothing
        End Function
    End Class

    Public Class UIElementEventArgs
        Inherits EventArgs

        Public ReadOnly Element As UIElement

        Public Sub New(ByVal element As UIElement)
            Me.Element = element
        End Sub
    End Class

    Public Delegate Sub UIElementEventHandler(ByVal sender As Object, ByVal e As UIElementEventArgs)

    ''' <summary>
    ''' Items in order (For Each) and by key, a missing key throwing ArgumentException: the explorer
    ''' bar's groups and the tab control's tabs. AddRange hands each added item to its owner (attach).
    ''' </summary>
    Public Class KeyedItems(Of T)
        Implements IEnumerable

        Private ReadOnly _items As New List(Of T)
        Private ReadOnly _keyOf As Func(Of T, String)
        Private ReadOnly _attach As Action(Of T)

        Friend Sub New(ByVal keyOf As Func(Of T, String), ByVal attach As Action(Of T))
            _keyOf = keyOf
            _attach = attach
        End Sub

        Default Public ReadOnly Property Item(ByVal key As String) As T
            Get
                For Each i As T In _items
                    If String.Equals(_keyOf(i), key, StringComparison.OrdinalIgnoreCase) Then Return i
                Next
                Throw New ArgumentException("No item with key '" & key & "'.", "key")
            End Get
        End Property

        Public Sub AddRange(ByVal items As T())
            For Each i As T In items
                _items.Add(i)
                _attach(i)
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

End Namespace
