''' <summary>
''' The forms are laid out for 96 DPI; on a screen with another DPI the fonts are scaled back so the
''' text keeps fitting its controls.
''' </summary>
Public Class SystemDPI

    Private Const DesignDpi As Single = 96

    Public Sub FontAdjustSize(ByVal frm As Form)
        Dim dpi As Single
        Using g As Graphics = frm.CreateGraphics()
            dpi = g.DpiX
        End Using
        If dpi = DesignDpi OrElse dpi = 0 Then Return
        frm.Font = New Font(frm.Font.FontFamily, frm.Font.Size * DesignDpi / dpi, frm.Font.Style)
    End Sub

End Class
