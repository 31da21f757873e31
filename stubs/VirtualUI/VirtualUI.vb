' Stand-in for Cybele.Thinfinity.VirtualUI (Thinfinity VirtualUI), not its code: the program counts as
' running under the browser session only when the environment variable VIRTUALUI_DESCARGAS names a
' folder, which receives the downloads.
Imports System.IO

Namespace Cybele.Thinfinity

    Public Class VirtualUI
        Private ReadOnly carpeta As String = Environment.GetEnvironmentVariable("VIRTUALUI_DESCARGAS")

        Public ReadOnly Property Active As Boolean
            Get
                Return Not String.IsNullOrEmpty(carpeta)
            End Get
        End Property

        ''' <summary>Delivers the local file to the browser session's downloads folder under remoteFilename.</summary>
        Public Sub DownloadFile(localFilename As String, remoteFilename As String)
            Directory.CreateDirectory(carpeta)
            File.Copy(localFilename, Path.Combine(carpeta, Path.GetFileName(remoteFilename)), True)
        End Sub
    End Class

End Namespace
