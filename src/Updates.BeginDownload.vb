Partial Module Updates

  ''' <summary>
  ''' Opens the status window, starts its refresh timer and runs updManager.DownloadUpdate on a
  ''' thread-pool thread. EndDownloadUpdates stores the result and clears InProgress. FAILURE when
  ''' the download could not be started.
  ''' </summary>
  Private Function BeginDownloadUpdates() As ReturnCodes
    Try
      OpenStatusWindow()
      downloadTimer.Interval = 500
      downloadTimer.Start()

      Dim dd As New DownloadUpdatesDlgt(AddressOf updManager.DownloadUpdate)
      dd.BeginInvoke(AddressOf EndDownloadUpdates, dd)
      Return ReturnCodes.SUCCESS

    Catch ex As Exception
      WriteToLog("Error starting the download of updates: " & ex.ToString)
      InProgress = False
      Return ReturnCodes.FAILURE
    End Try
  End Function

End Module
