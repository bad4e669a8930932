' Stand-in for Infragistics.Win.UltraWinProgressBar (Infragistics NetAdvantage, commercial, not available
' here): UltraProgressBar on System.Windows.Forms.ProgressBar (Value 0..100), a continuous bar coloured
' from its appearances; the theme, style and border settings the program sets are kept only.

Namespace Infragistics.Win.UltraWinProgressBar

    Public Enum ProgressBarStyle
        [Default] = 0
        Continuous = 1
    End Enum

    Public Class UltraProgressBar
        Inherits System.Windows.Forms.ProgressBar

        Private _appearance As New Infragistics.Win.Appearance
        Private _fillAppearance As New Infragistics.Win.Appearance

        Public Sub New()
            MyBase.New()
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
        Public Shadows Property Style() As ProgressBarStyle
        Public Property BorderStyle() As Infragistics.Win.UIElementBorderStyle
    End Class

End Namespace
