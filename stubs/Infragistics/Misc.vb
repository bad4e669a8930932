' Stand-in for Infragistics.Win.Misc (Infragistics NetAdvantage, commercial, not available here):
' UltraButton drawn from its Appearance (image, colours, hot-track and pressed colours) on a Windows
' Forms Button; UltraLabel, UltraGroupBox on their Windows Forms twins; UltraGridBagLayoutPanel lays
' the controls added to it out in rows.

Namespace Infragistics.Win.Misc

    Public Class UltraButton
        Inherits System.Windows.Forms.Button

        Private WithEvents _appearance As New Infragistics.Win.Appearance
        Private WithEvents _hotTrackAppearance As New Infragistics.Win.Appearance
        Private WithEvents _pressedAppearance As New Infragistics.Win.Appearance
        Private _buttonStyle As Infragistics.Win.UIElementButtonStyle = Infragistics.Win.UIElementButtonStyle.Default
        Private _imageSize As Size = Size.Empty
        Private _acceptsFocus As Boolean = True
        Private _hot As Boolean
        Private _pressed As Boolean

        Public Sub New()
            MyBase.New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public Property Appearance() As Infragistics.Win.Appearance
            Get
                Return _appearance
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                If value Is Nothing Then value = New Infragistics.Win.Appearance
                _appearance = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Read-only here, while Infragistics lets HotTrackAppearance and PressedAppearance be
        ''' replaced; of them, painting reads only BackColor and BorderColor.
        ''' </summary>
        Public ReadOnly Property HotTrackAppearance() As Infragistics.Win.Appearance
            Get
                Return _hotTrackAppearance
            End Get
        End Property

        Public ReadOnly Property PressedAppearance() As Infragistics.Win.Appearance
            Get
                Return _pressedAppearance
            End Get
        End Property

        ''' <summary>Stored only: the button is always drawn from its appearances.</summary>
        Public Property UseOsThemes() As Infragistics.Win.DefaultableBoolean

        ''' <summary>
        ''' Of the styles, only FlatBorderless changes the drawing here, by dropping the default
        ''' ControlDark border; Infragistics draws each button style with its own look.
        ''' </summary>
        Public Property ButtonStyle() As Infragistics.Win.UIElementButtonStyle
            Get
                Return _buttonStyle
            End Get
            Set(ByVal value As Infragistics.Win.UIElementButtonStyle)
                _buttonStyle = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Size the image is drawn at; Empty = the image's own size.</summary>
        Public Property ImageSize() As Size
            Get
                Return _imageSize
            End Get
            Set(ByVal value As Size)
                _imageSize = value
                Invalidate()
            End Set
        End Property

        ''' <summary>False: clicking the button does not take the focus.</summary>
        Public Property AcceptsFocus() As Boolean
            Get
                Return _acceptsFocus
            End Get
            Set(ByVal value As Boolean)
                _acceptsFocus = value
                SetStyle(ControlStyles.Selectable, value)
                TabStop = value
            End Set
        End Property

        Private Sub Appearance_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles _appearance.Changed, _hotTrackAppearance.Changed, _pressedAppearance.Changed
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
            _hot = True
            Invalidate()
            MyBase.OnMouseEnter(e)
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            _hot = False
            _pressed = False
            Invalidate()
            MyBase.OnMouseLeave(e)
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            If e.Button = MouseButtons.Left Then
                _pressed = True
                Invalidate()
            End If
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            _pressed = False
            Invalidate()
            MyBase.OnMouseUp(e)
        End Sub

        Private Function PickColor(ByVal ParamArray colors As Color()) As Color
            For Each c As Color In colors
                If Not c.IsEmpty Then Return c
            Next
            Return Color.Empty
        End Function

        ''' <summary>
        ''' Of the Appearance, only the back, disabled back and border colours and the image are
        ''' used; the image is always centred above the text, and the text takes the control's
        ''' ForeColor, whereas Infragistics also applies alignments, gradients and the appearance's
        ''' ForeColor.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            Dim bounds As New Rectangle(0, 0, Width, Height)

            ' Background: pressed, then hot-track, then the normal (or disabled) colour.
            Dim back As Color
            If Not Enabled Then
                back = PickColor(_appearance.BackColorDisabled, _appearance.BackColor, BackColor)
            ElseIf _pressed Then
                back = PickColor(_pressedAppearance.BackColor, _hotTrackAppearance.BackColor, _appearance.BackColor, BackColor)
            ElseIf _hot Then
                back = PickColor(_hotTrackAppearance.BackColor, _appearance.BackColor, BackColor)
            Else
                back = PickColor(_appearance.BackColor, BackColor)
            End If
            If Parent IsNot Nothing Then
                Using parentBrush As New SolidBrush(Parent.BackColor)
                    g.FillRectangle(parentBrush, bounds)
                End Using
            End If
            If back.A > 0 Then
                Using brush As New SolidBrush(back)
                    g.FillRectangle(brush, bounds)
                End Using
            End If

            ' Image centred, above the text when there is text.
            Dim img As Image = _appearance.Image
            Dim textHeight As Integer = 0
            If Text <> "" Then
                textHeight = TextRenderer.MeasureText(g, Text, Font, New Size(Math.Max(1, Width - 4), Height), TextFormatFlags.WordBreak Or TextFormatFlags.HorizontalCenter).Height
            End If
            If img IsNot Nothing Then
                Dim sz As Size = If(_imageSize.IsEmpty, img.Size, _imageSize)
                Dim room As New Size(Math.Max(1, Width - 4), Math.Max(1, Height - 4 - textHeight))
                If sz.Width > room.Width OrElse sz.Height > room.Height Then
                    Dim scale As Double = Math.Min(room.Width / sz.Width, room.Height / sz.Height)
                    sz = New Size(Math.Max(1, CInt(sz.Width * scale)), Math.Max(1, CInt(sz.Height * scale)))
                End If
                Dim top As Integer = Math.Max(2, (Height - sz.Height - textHeight) \ 2)
                Dim imgRect As New Rectangle((Width - sz.Width) \ 2, top, sz.Width, sz.Height)
                _appearance.DrawImage(g, img, imgRect)
                If Text <> "" Then
                    Dim textRect As New Rectangle(2, imgRect.Bottom, Width - 4, Math.Max(textHeight, Height - imgRect.Bottom))
                    TextRenderer.DrawText(g, Text, Font, textRect, If(Enabled, ForeColor, SystemColors.GrayText), TextFormatFlags.WordBreak Or TextFormatFlags.HorizontalCenter)
                End If
            ElseIf Text <> "" Then
                TextRenderer.DrawText(g, Text, Font, bounds, If(Enabled, ForeColor, SystemColors.GrayText), TextFormatFlags.WordBreak Or TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            End If

            ' Border: two colours (outer, inner) when given; the flat borderless style draws none unless a colour is set.
            Dim border As Color
            If Enabled AndAlso _pressed Then
                border = PickColor(_pressedAppearance.BorderColor, _appearance.BorderColor)
            ElseIf Enabled AndAlso _hot Then
                border = PickColor(_hotTrackAppearance.BorderColor, _appearance.BorderColor)
            Else
                border = _appearance.BorderColor
            End If
            If border.IsEmpty AndAlso _buttonStyle <> Infragistics.Win.UIElementButtonStyle.FlatBorderless Then
                border = SystemColors.ControlDark
            End If
            If Not border.IsEmpty AndAlso border.A > 0 Then
                Using pen As New Pen(border)
                    g.DrawRectangle(pen, 0, 0, Width - 1, Height - 1)
                End Using
                Dim border2 As Color = _appearance.BorderColor2
                If Not border2.IsEmpty AndAlso border2.A > 0 Then
                    Using pen As New Pen(border2)
                        g.DrawRectangle(pen, 1, 1, Width - 3, Height - 3)
                    End Using
                End If
            End If
            If Focused AndAlso ShowFocusCues AndAlso _acceptsFocus Then
                ControlPaint.DrawFocusRectangle(g, New Rectangle(3, 3, Width - 6, Height - 6))
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Adds nothing to the Windows Forms Label, so it lacks the Appearance and other settings of
    ''' the Infragistics UltraLabel.
    ''' </summary>
    Public Class UltraLabel
        Inherits System.Windows.Forms.Label
    End Class

    Public Class UltraGroupBox
        Inherits System.Windows.Forms.GroupBox
    End Class

    ''' <summary>
    ''' The program adds its device panels and disk buttons without positions; this panel lays them out
    ''' one after another, wrapping into rows, and scrolls when they do not fit.
    ''' </summary>
    Public Class UltraGridBagLayoutPanel
        Inherits System.Windows.Forms.FlowLayoutPanel

        ''' <summary>
        ''' Controls simply flow left to right and wrap here, whereas Infragistics'
        ''' UltraGridBagLayoutPanel places each control by its grid-bag constraints.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            WrapContents = True
            AutoScroll = True
        End Sub
    End Class

End Namespace
