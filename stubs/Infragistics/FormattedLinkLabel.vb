' Stand-in for Infragistics.Win.FormattedLinkLabel (Infragistics NetAdvantage, commercial, not available
' here): the formatted-text editor, declared by the program but never filled; a read-only rich text box.

Namespace Infragistics.Win.FormattedLinkLabel

    Public Class UltraFormattedTextEditor
        Inherits System.Windows.Forms.RichTextBox

        Public Sub New()
            MyBase.New()
            [ReadOnly] = True
            BorderStyle = System.Windows.Forms.BorderStyle.None
        End Sub
    End Class

End Namespace
