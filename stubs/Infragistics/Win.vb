' Stand-in for the Infragistics.Win shared types (Infragistics NetAdvantage for Windows Forms, a commercial
' control suite that cannot be had here): appearances, the defaultable booleans and styles the program
' sets, the UI elements that grid and tree hand to their callers, and the tooltip images.
' Written from the program's calls only.

Imports System.ComponentModel

Namespace Infragistics.Win

    Public Enum DefaultableBoolean
        [Default] = 0
        [True] = 1
        [False] = 2
    End Enum

    Public Enum UIElementButtonStyle
        [Default] = 0
        Borderless = 1
        Button = 2
        Button3D = 3
        Flat = 4
        FlatBorderless = 5
        PopupBorderless = 6
        PopupSoft = 7
        Office2003ToolbarButton = 8
        ButtonSoft = 9
        WindowsXPCommandButton = 10
        VisualStudio2005Button = 11
        Office2007RibbonButton = 12
        ScenicRibbonButton = 13
        Office2010Button = 14
        WindowsVista = 15
        ButtonSoftExtended = 16
        Office2007ScrollbarButton = 17
        Office2003ToolbarButtonEx = 18
        Button3DOld = 19
        ItemButtonToolbar = 20
    End Enum

    Public Enum UIElementBorderStyle
        [Default] = 0
        None = 1
        Dotted = 2
        Dashed = 3
        Solid = 4
        Inset = 5
        Raised = 6
        InsetSoft = 7
        RaisedSoft = 8
        Etched = 9
        Rounded1 = 10
        Rounded1Etched = 11
        Rounded3 = 12
        Rounded4 = 13
        TwoColor = 14
        WindowsVista = 15
    End Enum

    Public Enum ToolTipImage
        [Default] = 0
        None = 1
        [Error] = 2
        Info = 3
        Warning = 4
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
    ''' A piece of a control's surface (a row, a cell, a header, a scrollbar). GetContext returns the
    ''' object of the asked type that the element or one of its parents stands for.
    ''' </summary>
    Public Class UIElement
        Private ReadOnly _parent As UIElement
        Private ReadOnly _context As Object
        Private ReadOnly _rect As Rectangle
        Private ReadOnly _children As New List(Of UIElement)

        Public Sub New(ByVal parent As UIElement, ByVal context As Object, ByVal rect As Rectangle)
            _parent = parent
            _context = context
            _rect = rect
            If parent IsNot Nothing Then parent._children.Add(Me)
        End Sub

        Public ReadOnly Property Parent() As UIElement
            Get
                Return _parent
            End Get
        End Property

        Public ReadOnly Property Rect() As Rectangle
            Get
                Return _rect
            End Get
        End Property

        Public ReadOnly Property ChildElements() As List(Of UIElement)
            Get
                Return _children
            End Get
        End Property

        ''' <summary>Overridden by elements that build their children on demand.</summary>
        Protected Overridable Sub PositionChildElements()
        End Sub

        ''' <summary>The innermost element under point (control client coordinates), Nothing when outside.</summary>
        Public Function ElementFromPoint(ByVal point As Point) As UIElement
            If Not _rect.Contains(point) Then Return Nothing
            PositionChildElements()
            For Each child As UIElement In _children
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

        Private ReadOnly _element As UIElement

        Public Sub New(ByVal element As UIElement)
            _element = element
        End Sub

        Public ReadOnly Property Element() As UIElement
            Get
                Return _element
            End Get
        End Property
    End Class

    Public Delegate Sub UIElementEventHandler(ByVal sender As Object, ByVal e As UIElementEventArgs)

End Namespace
