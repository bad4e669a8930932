' Stand-in for Infragistics.Win.UltraWinProgressBar (Infragistics NetAdvantage, commercial, not available
' here): UltraProgressBar on System.Windows.Forms.ProgressBar (Value 0..100), keeping the appearance,
' theme, style and border settings the program copies from one bar to another.

Namespace Infragistics.Win.UltraWinProgressBar

    Public Enum ProgressBarStyle
        [Default] = 0
        Continuous = 1
        Segmented = 2
        SegmentedPartial = 3
    End Enum

    Public Class UltraProgressBar
        Inherits System.Windows.Forms.ProgressBar

        Private _appearance As New Infragistics.Win.Appearance
        Private _fillAppearance As New Infragistics.Win.Appearance
        Private _useOsThemes As Infragistics.Win.DefaultableBoolean = Infragistics.Win.DefaultableBoolean.Default
        Private _style As ProgressBarStyle = ProgressBarStyle.Default
        Private _borderStyle As Infragistics.Win.UIElementBorderStyle = Infragistics.Win.UIElementBorderStyle.Default

        Public Sub New()
            MyBase.New()
            Minimum = 0
            Maximum = 100
            MyBase.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        End Sub

        Public Property Appearance() As Infragistics.Win.Appearance
            Get
                Return _appearance
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                _appearance = If(value, New Infragistics.Win.Appearance)
                If Not _appearance.BackColor.IsEmpty Then BackColor = _appearance.BackColor
            End Set
        End Property

        ''' <summary>Look of the filled part; its BackColor colours the bar.</summary>
        Public Property FillAppearance() As Infragistics.Win.Appearance
            Get
                Return _fillAppearance
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                _fillAppearance = If(value, New Infragistics.Win.Appearance)
                If Not _fillAppearance.BackColor.IsEmpty Then ForeColor = _fillAppearance.BackColor
            End Set
        End Property

        Public Property UseOsThemes() As Infragistics.Win.DefaultableBoolean
            Get
                Return _useOsThemes
            End Get
            Set(ByVal value As Infragistics.Win.DefaultableBoolean)
                _useOsThemes = value
            End Set
        End Property

        ''' <summary>Segmented styles draw blocks, the others a continuous bar.</summary>
        Public Shadows Property Style() As ProgressBarStyle
            Get
                Return _style
            End Get
            Set(ByVal value As ProgressBarStyle)
                _style = value
                If value = ProgressBarStyle.Segmented OrElse value = ProgressBarStyle.SegmentedPartial Then
                    MyBase.Style = System.Windows.Forms.ProgressBarStyle.Blocks
                Else
                    MyBase.Style = System.Windows.Forms.ProgressBarStyle.Continuous
                End If
            End Set
        End Property

        Public Property BorderStyle() As Infragistics.Win.UIElementBorderStyle
            Get
                Return _borderStyle
            End Get
            Set(ByVal value As Infragistics.Win.UIElementBorderStyle)
                _borderStyle = value
            End Set
        End Property
    End Class

End Namespace
