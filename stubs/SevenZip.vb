' Stands in for SevenZip (SevenZipSharp over 7-Zip): extracts zip archives (documents, updates)
' and .gz files, and packs a folder back into a zip, through System.IO.Compression.
Imports System.IO
Imports System.IO.Compression

Namespace SevenZip

    Public Enum CompressionLevel
        Normal
    End Enum

    Public Enum CompressionMethod
        Lzma
        Deflate
    End Enum

    Public Enum OutArchiveFormat
        SevenZip
        Zip
    End Enum

    Public Class SevenZipExtractor
        Implements IDisposable

        Private ReadOnly m_Archive As Stream
        Private ReadOnly m_FileName As String = ""
        Private ReadOnly m_OwnsArchive As Boolean

        Public Sub New(archiveStream As Stream)
            m_Archive = archiveStream
        End Sub

        Public Sub New(archiveFullName As String)
            Me.New(File.OpenRead(archiveFullName))
            m_FileName = archiveFullName
            m_OwnsArchive = True
        End Sub

        ''' <summary>
        ''' A .gz archive gives one file named after the archive less its extension; a zip gives
        ''' its entries with their folders. Existing files are overwritten.
        ''' </summary>
        Public Sub ExtractArchive(directory As String)
            IO.Directory.CreateDirectory(directory)
            m_Archive.Position = 0
            Dim isGzip = m_Archive.ReadByte() = &H1F AndAlso m_Archive.ReadByte() = &H8B
            m_Archive.Position = 0
            If isGzip Then
                Using gzip As New GZipStream(m_Archive, CompressionMode.Decompress, True),
                      output = File.Create(Path.Combine(directory, Path.GetFileNameWithoutExtension(m_FileName)))
                    gzip.CopyTo(output)
                End Using
                Return
            End If
            Using zip As New ZipArchive(m_Archive, ZipArchiveMode.Read, True)
                For Each entry In zip.Entries
                    Dim target = Path.Combine(directory, entry.FullName)
                    If entry.Name = "" Then
                        IO.Directory.CreateDirectory(target)
                    Else
                        IO.Directory.CreateDirectory(Path.GetDirectoryName(target))
                        entry.ExtractToFile(target, True)
                    End If
                Next
            End Using
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If m_OwnsArchive Then m_Archive.Dispose()
        End Sub
    End Class

    ''' <summary>Writes zip archives (deflate); a password is not applied.</summary>
    Public Class SevenZipCompressor
        Public Property CompressionLevel As CompressionLevel = CompressionLevel.Normal
        Public Property CompressionMethod As CompressionMethod = CompressionMethod.Lzma
        Public Property ArchiveFormat As OutArchiveFormat = OutArchiveFormat.SevenZip

        ''' <summary>Replaces archiveName with the files of directory that match searchPattern.</summary>
        Public Sub CompressDirectory(directory As String, archiveName As String, password As String, searchPattern As String, recursion As Boolean)
            Dim root = Path.GetFullPath(directory).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
            Dim scope = If(recursion, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly)
            Using output = File.Create(archiveName), zip As New ZipArchive(output, ZipArchiveMode.Create)
                For Each fileName In IO.Directory.GetFiles(root, searchPattern, scope)
                    Dim entryName = Path.GetFullPath(fileName).Substring(root.Length).Replace(Path.DirectorySeparatorChar, "/"c)
                    zip.CreateEntryFromFile(fileName, entryName, IO.Compression.CompressionLevel.Optimal)
                Next
            End Using
        End Sub
    End Class

End Namespace
