''' <summary>
''' Responds to the archive menu click by clearing the panels, setting the arrows and title, showing
''' the Dummy navigation group renamed "Archive", and then displaying the archive panel.
''' </summary>
Module Archive

    Public Sub mnuArchiveSnap_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        DisabllAllPanels()
        SetArrows("True", "False", "True", "Archiving Features Select")
        ' The Dummy group is made visible before it is selected and activated.
        MainForm.uxplbarNavigationBar.Groups.Item("Dummy").Visible = True
        MainForm.uxplbarNavigationBar.SelectedGroup = MainForm.uxplbarNavigationBar.Groups.Item("Dummy")
        MainForm.uxplbarNavigationBar.ActiveGroup = MainForm.uxplbarNavigationBar.Groups.Item("Dummy")
        MainForm.uxplbarNavigationBar.Groups.Item("Dummy").Text = "Archive"
        MainForm.ViewPanel(MainForm.PanelArchive)
    End Sub

End Module
