' Stand-in do objeto COM Scripting.FileSystemObject (não há COM no Mono): CreateObject acha
' esta classe pelo ProgId. Só CopyFolder, que copia de verdade o conteúdo da pasta.
Imports System.IO
Imports System.Runtime.InteropServices

<ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject

    ' Os caminhos vêm com separadores "\". Como o objeto do Windows quando destination é uma
    ' pasta: o conteúdo de source (arquivos e subpastas) vai para destination, criada se faltar.
    Public Sub CopyFolder(ByVal source As String, ByVal destination As String, Optional ByVal OverWriteFiles As Boolean = True)
        Dim origem As New DirectoryInfo(source.Replace("\"c, Path.DirectorySeparatorChar))
        If Not origem.Exists Then Throw New DirectoryNotFoundException("Caminho não encontrado: " & source)
        Dim destino As String = destination.Replace("\"c, Path.DirectorySeparatorChar)
        Directory.CreateDirectory(destino)
        For Each arquivo As FileInfo In origem.GetFiles()
            arquivo.CopyTo(Path.Combine(destino, arquivo.Name), OverWriteFiles)
        Next
        For Each subpasta As DirectoryInfo In origem.GetDirectories()
            CopyFolder(subpasta.FullName, Path.Combine(destino, subpasta.Name), OverWriteFiles)
        Next
    End Sub

End Class
