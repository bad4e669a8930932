''' <summary>
''' Asks whether the user wants to learn about an available upgrade. Yes opens the upgrade page
''' (Updates.ShowUpgradeWebPage).
''' </summary>
Public Class UpgradeForm

    Public Enum UpgradeOptions
        Yes
        No
    End Enum

    Public Shared Function ShowUpgradeDialog(ByVal version As String) As UpgradeOptions
        Using dlg As New UpgradeForm
            dlg.lblMessage.Text = FeatureSets.AppName & " " & version & " is now available." & vbCrLf & vbCrLf & _
                                  "Would you like to learn more about the new features in this release?"
            If dlg.ShowDialog() = DialogResult.Yes Then
                Return UpgradeOptions.Yes
            End If
        End Using
        Return UpgradeOptions.No
    End Function

End Class
