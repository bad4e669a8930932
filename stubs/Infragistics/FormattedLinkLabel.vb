' Stand-in for Infragistics.Win.FormattedLinkLabel (Infragistics NetAdvantage, commercial, not available
' here): the formatted-text editor, declared by the program but never created; a rich text box.

Namespace Infragistics.Win.FormattedLinkLabel

    Public Class UltraFormattedTextEditor
        Inherits System.Windows.Forms.RichTextBox
    End Class

End Namespace
