' Stand-in for the ZipForge.NET component (ComponentAce.Compression.ZipForge.ZipForge), which is
' not available here. It hands the work on to System.IO.Compression. AddFiles takes a file mask
' (a path or a name with * and ?), relative to BaseDir unless rooted, and adds the matching files
' of that folder and its subfolders; entries are named relative to BaseDir.

Imports System.IO
Imports System.IO.Compression

Namespace ComponentAce.Compression.ZipForge

    Public Class ZipForge

        Private m_Stream As FileStream
        Private m_Archive As ZipArchive

        Public Property FileName() As String = ""
        Public Property BaseDir() As String = ""

        ''' <summary>
        ''' FileMode.Create starts a new archive; Open / OpenOrCreate add to an existing one.
        ''' </summary>
        Public Sub OpenArchive(ByVal mode As FileMode)
            If m_Archive IsNot Nothing Then CloseArchive()
            m_Stream = New FileStream(LocalPath(FileName), mode, FileAccess.ReadWrite)
            m_Archive = New ZipArchive(m_Stream, ZipArchiveMode.Update)
        End Sub

        Public Sub AddFiles(ByVal fileMask As String)
            If m_Archive Is Nothing Then
                Throw New InvalidOperationException("The archive is not open.")
            End If

            Dim mask As String = LocalPath(fileMask)
            Dim baseDir As String = LocalPath(Me.BaseDir)
            If Not Path.IsPathRooted(mask) Then mask = Path.Combine(baseDir, mask)
            Dim folder As String = Path.GetDirectoryName(mask)
            If Not Directory.Exists(folder) Then Return

            Dim archivePath As String = Path.GetFullPath(LocalPath(FileName))
            For Each found As String In Directory.GetFiles(folder, Path.GetFileName(mask), SearchOption.AllDirectories)
                If String.Equals(Path.GetFullPath(found), archivePath, StringComparison.OrdinalIgnoreCase) Then Continue For

                Dim entryName As String = EntryNameOf(found, baseDir)
                Dim existing As ZipArchiveEntry = m_Archive.GetEntry(entryName)
                If existing IsNot Nothing Then existing.Delete()
                m_Archive.CreateEntryFromFile(found, entryName, CompressionLevel.Optimal)
            Next
        End Sub

        Public Sub CloseArchive()
            If m_Archive IsNot Nothing Then m_Archive.Dispose()
            If m_Stream IsNot Nothing Then m_Stream.Dispose()
            m_Archive = Nothing
            m_Stream = Nothing
        End Sub

        Private Shared Function EntryNameOf(ByVal file As String, ByVal baseDir As String) As String
            Dim full As String = Path.GetFullPath(file)
            If baseDir <> "" Then
                Dim root As String = Path.GetFullPath(baseDir).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
                If full.StartsWith(root, StringComparison.OrdinalIgnoreCase) Then
                    Return full.Substring(root.Length).Replace(Path.DirectorySeparatorChar, "/"c)
                End If
            End If
            Return Path.GetFileName(full)
        End Function

        Private Shared Function LocalPath(ByVal p As String) As String
            Return p.Replace("\"c, Path.DirectorySeparatorChar)
        End Function

    End Class

End Namespace
