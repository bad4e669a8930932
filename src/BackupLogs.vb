''' <summary>
''' Where the backup logs are kept (one file per run, named "yyyy-MM-dd HH-mm-ss.log"). The
''' log-support zip is built in the same folder.
''' </summary>
Module BackupLogs

    Public ReadOnly BACKUP_LOGS_FOLDER As String = APPDATAPATH & "BackupLogs\"

End Module
