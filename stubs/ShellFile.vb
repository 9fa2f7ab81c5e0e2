' Stands in for Microsoft.WindowsAPICodePack.Shell.ShellFile (the Windows shell's thumbnails): an image file gives
' itself scaled to 256 pixels, any other file its associated icon.
Namespace Microsoft.WindowsAPICodePack.Shell

    Public Class ShellFile
        Implements IDisposable
        Public ReadOnly Property Thumbnail As New ShellThumbnail

        Public Shared Function FromFilePath(ByVal path As String) As ShellFile
            Dim File As New ShellFile
            Try
                Using Stream As IO.Stream = IO.File.OpenRead(path), Picture As Drawing.Image = Drawing.Image.FromStream(Stream)
                    ' The longer side is scaled to 256 pixels (40x30 gives 256x192); the real
                    ' ExtraLargeBitmap goes up to 1024.
                    Dim Scale As Double = 256 / Math.Max(Picture.Width, Picture.Height)
                    File.Thumbnail.ExtraLargeBitmap = New Drawing.Bitmap(Picture, Math.Max(1, CInt(Picture.Width * Scale)), Math.Max(1, CInt(Picture.Height * Scale)))
                End Using
            Catch ex As ArgumentException
                File.Thumbnail.ExtraLargeBitmap = Drawing.Icon.ExtractAssociatedIcon(path).ToBitmap()
            End Try
            Return File
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ShellThumbnail
        Public Property ExtraLargeBitmap As Drawing.Bitmap
    End Class
End Namespace
