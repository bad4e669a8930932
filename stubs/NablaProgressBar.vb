' Stand-in for the NablaProgressBar control (progressBar.NablaProgressBar, a third-party progress bar not
' available here): the program only declares it; a Windows Forms ProgressBar.

Namespace progressBar

    Public Class NablaProgressBar
        Inherits System.Windows.Forms.ProgressBar
    End Class

End Namespace
