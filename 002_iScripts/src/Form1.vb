''' <summary>
''' Installs a script folder into a per-user settings folder for the program version named on the
''' command line. Load reads the version folder from the command line and derives the script name
''' from the executable's own file name. It then finds which language marker file exists in that
''' version's Program Files folder and copies the folder named after the executable into the
''' matching settings subfolder. If no marker file is found, FechaPrincipal warns and exits. The
''' Finally block's End terminates the process on every path, so the form is never shown.
''' </summary>
Public Class Form1

    '--------------------------------------------------------------------------
    Private scriptName As String

    '--------------------------------------------------------------------------
    Private Sub Form1_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        Try

            ' Hiding the form keeps any window from appearing during the short run before End.
            Me.Visible = False

            'Eu exijo que o nome do executável seja o mesmo que o do script - para poder trabalhar com o caminho como referência
            Dim scriptExecutableName() As String = Application.ExecutablePath.Split(IO.Path.DirectorySeparatorChar)
            ' Example: a path ending in \MyScripts.exe splits to "MyScripts.exe", which becomes
            ' "MYSCRIPTS". This name is both the source folder name and part of the error caption.
            scriptName = scriptExecutableName(scriptExecutableName.Length - 1).ToUpper.Replace(".EXE", String.Empty)

            'Recupera o caminho dos programas
            Dim rootDir As String = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles).ToUpper.Replace(" (X86)", String.Empty)

            ' This stays empty when no marker file matches, which triggers FechaPrincipal below.
            Dim versaoJaws As String = String.Empty
            Dim jawsWS As String

            'Localiza a versão do Jaws em uso
            jawsWS = Command()

            ' Command() returns the raw command-line argument text; with no argument nothing is
            ' copied and the program just ends.
            If jawsWS <> String.Empty Then

                'Localiza o arquivo principal da versão do Jaws
                If IO.File.Exists(rootDir & "\Freedom Scientific\Jaws\" & jawsWS & "\jfw.ptb") Then
                    ' The nesting sets priority: ptb is checked first, then ptg, then enu, and the
                    ' first match wins.
                    versaoJaws = "ptb"
                Else
                    If IO.File.Exists(rootDir & "\Freedom Scientific\Jaws\" & jawsWS & "\jfw.ptg") Then
                        versaoJaws = "ptg"
                    Else
                        If IO.File.Exists(rootDir & "\Freedom Scientific\Jaws\" & jawsWS & "\jfw.enu") Then
                            versaoJaws = "enu"
                        End If
                    End If
                End If

                If versaoJaws <> String.Empty Then

                    ' The source is the folder named after the executable, found beside it.
                    Dim scriptOrigin As String = Application.StartupPath & "\" & scriptName
                    ' This collapses the doubled separator produced when StartupPath already ends
                    ' in a backslash, as at a drive root.
                    scriptOrigin = scriptOrigin.Replace("\\", "\")

                    ' Example destination: <roaming AppData>\...\<version>\settings\enu.
                    Dim scriptDestiny As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\Freedom Scientific\Jaws\" & jawsWS & "\settings\" & versaoJaws
                    scriptDestiny = scriptDestiny.Replace("\\", "\")

                    ' This late-bound COM call uses CopyFolder with True, so files already in the
                    ' destination are overwritten.
                    Dim fs = CreateObject("Scripting.FileSystemObject")
                    fs.copyFolder(scriptOrigin, scriptDestiny, True)

                    'Limpa as referências aos objetos
                    fs = Nothing

                Else
                    FechaPrincipal()
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Instalador Scripts " & scriptName, MessageBoxButtons.OK)
        Finally
            End
        End Try

    End Sub

    '--------------------------------------------------------------------------
    Private Sub FechaPrincipal()

        ' By name: under Mono, ProcessName throws for a listed process that has ended since.
        Dim procs() As Process = System.Diagnostics.Process.GetProcessesByName("pacotinhoscripts")
        Dim Prcs As Process

        For Each Prcs In procs
            ' This repeats the name filter of GetProcessesByName, comparing it case-insensitively.
            If Prcs.ProcessName.ToLower() = "pacotinhoscripts" Then
                MessageBox.Show("Não foi encontrada nenhuma versão do Jaws em execução." + Chr(13) + Chr(10) + "É preciso que esteja utilizando o Jaws para efetivar a instalação." + Chr(13) + Chr(10) + "O aplicativo será fechado", "Instalador de Scripts para o Jaws", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' The message is shown before the matching process is killed; End then stops this
                ' application.
                Prcs.Kill()
                End
            End If
        Next

    End Sub

    '--------------------------------------------------------------------------
    Private Sub DirectoryCopy(ByVal sourceDirName As String, ByVal destDirName As String, ByVal copySubDirs As Boolean)

        ' Get the subdirectories for the specified directory.
        Dim dir As New System.IO.DirectoryInfo(sourceDirName)
        Dim dirs() As System.IO.DirectoryInfo = dir.GetDirectories()

        If Not dir.Exists Then
            Throw New System.IO.DirectoryNotFoundException( _
                "O diretório fonte não existe ou não pôde ser encontrado: " & _
                 sourceDirName)
        End If

        ' Files are copied only when the destination folder already exists; nothing is created
        ' here.
        If Not System.IO.Directory.Exists(destDirName) Then

        Else

            ' Get the file contents of the directory to copy.
            Dim files() As System.IO.FileInfo = dir.GetFiles()

            For Each file As System.IO.FileInfo In files
                ' Create the path to the new copy of the file.
                Dim temppath As String = System.IO.Path.Combine(destDirName, file.Name)

                ' Copy the file.
                file.CopyTo(temppath, True)
            Next

            ' If copySubDirs is true, copy the subdirectories.
            If copySubDirs Then

                ' Each recursive call needs its own destination subfolder to exist, because of the
                ' check above.
                For Each subdir As System.IO.DirectoryInfo In dirs
                    Dim temppath As String = System.IO.Path.Combine(destDirName, subdir.Name)

                    ' Copy the subdirectories.
                    DirectoryCopy(subdir.FullName, temppath, copySubDirs)
                Next

            End If

        End If

    End Sub

    '--------------------------------------------------------------------------
    Private Function JawsPath() As String

        ' This value is returned unchanged when no process matches.
        Dim sDef As String = String.Empty

        Try
            Dim ComputerName As String = "."
            Dim JawsWmi, CurrentJaws, Prcs As Object

            ' The WMI moniker targets the local machine (".") with impersonation.
            JawsWmi = GetObject("winmgmts:" & "{impersonationLevel=impersonate}!\\" & ComputerName & "\root\cimv2")
            CurrentJaws = JawsWmi.ExecQuery("Select * from Win32_Process")

            For Each Prcs In CurrentJaws
                If UCase(Prcs.name) = "JFW.EXE" Then
                    sDef = Prcs.ExecutablePath.ToString
                    ' InStr is 1-based but Substring is 0-based, so +2 starts just past the
                    ' backslash. For example, in "c:\x\ws\1234\a.exe" InStr gives 6, and
                    ' Substring(8, 4) returns "1234".
                    sDef = sDef.Substring(InStr(sDef.ToLower, "ws\") + 2, 4)
                    Exit For
                End If
            Next

            Return sDef

        Catch ex As Exception
            ' After the message the function ends without a Return, so it yields Nothing.
            MessageBox.Show(ex.ToString)
        End Try

    End Function

End Class
