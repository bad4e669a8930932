' Stand-in for Infragistics.Win.UltraWinEditors.UltraPictureBox (Infragistics NetAdvantage, commercial,
' not available here): a PictureBox that draws its image with its Appearance's AlphaLevel (see-through).

Namespace Infragistics.Win.UltraWinEditors

    Public Class UltraPictureBox
        Inherits System.Windows.Forms.PictureBox

        Private WithEvents _appearance As New Infragistics.Win.Appearance
        Private _image As Image

        Public ReadOnly Property Appearance() As Infragistics.Win.Appearance
            Get
                Return _appearance
            End Get
        End Property

        ''' <summary>Drawn centred, shrunk to fit, with the appearance's opacity.</summary>
        Public Shadows Property Image() As Image
            Get
                Return _image
            End Get
            Set(ByVal value As Image)
                _image = value
                Invalidate()
            End Set
        End Property

        Private Sub Appearance_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles _appearance.Changed
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal pe As PaintEventArgs)
            MyBase.OnPaint(pe)
            Dim img As Image = If(_image, _appearance.Image)
            If img Is Nothing Then Return
            Dim sz As Size = img.Size
            If sz.Width > Width OrElse sz.Height > Height Then
                Dim scale As Double = Math.Min(Width / sz.Width, Height / sz.Height)
                sz = New Size(Math.Max(1, CInt(sz.Width * scale)), Math.Max(1, CInt(sz.Height * scale)))
            End If
            _appearance.DrawImage(pe.Graphics, img, New Rectangle((Width - sz.Width) \ 2, (Height - sz.Height) \ 2, sz.Width, sz.Height))
        End Sub
    End Class

End Namespace
