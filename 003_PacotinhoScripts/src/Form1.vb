' Installs a set of add-on programs and script folders kept beside the executable, driven by a Jet
' database file, Config.tal, in the same folder. On load the form creates that database if it is
' absent, reads its Config row for captions and mode flags, finds the running jfw process to learn
' its folder name, and fills the list from the Aplicativos table plus matching subfolders. The
' shared list lista holds one "name|file|argument" string per entry, and the install handler looks
' entries up in it by list position. Checkbox mode runs each checked installer in turn and then
' quits; single mode launches the selected one and may drop it from the list.
Imports System.IO
Imports System.Data.OleDb
Imports System.Collections.Generic
Imports Microsoft.Win32
Imports ADOX
Partial Public Class Form1


    ''' <summary>
    ''' Four-character folder name cut from the running jfw.exe path by JawsPath; an empty value
    ''' means no such process was found.
    ''' </summary>
    Dim jfw As String
    ''' <summary>
    ''' Caches the access code for the session, so once the right code has been typed a later Ctrl+O
    ''' skips the prompt.
    ''' </summary>
    Dim senha As String = String.Empty


    Private Sub btnSair_Click(sender As System.Object, e As System.EventArgs) Handles btnSair.Click
        End
    End Sub

    Private Sub Form1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Ctrl+O opens the settings dialog after checking a fixed access code.
        If e.Control = True And e.KeyCode = Keys.O Then
            e.Handled = True
            'inserido para acessar as configurações mais rapidamente
            If senha <> "batatafrita248" Then senha = InputBox("Digite o código de acesso para entrar nas configurações.", Me.Text & " - Código de acesso")
            ' Cancelling the prompt returns an empty string, so the handler leaves quietly without
            ' the denial message.
            If senha = String.Empty Then Exit Sub
            If senha <> "batatafrita248" Then
                MessageBox.Show("Acesso negado", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' The tab pages are emptied before each modal display, so the dialog starts from blank
            ' pages on page 0.
            Config.TabPage1.Controls.Clear()
            Config.TabPage2.Controls.Clear()
            Config.TabConfig.SelectedIndex = 0
            Config.ShowDialog()
        End If
    End Sub

    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' The program quits at once, without any message, unless its command line equals a fixed
        ' value.
        If Command() <> "usuario@correio.example2505" Then End
        Try
            ' verifica a existência do arquivo de configurações,
            ' se não existir, cria um arquivo novo

            arquivoIni = Application.StartupPath & "\Config.tal"
            ' The shared connection must exist before CriarNovoArquivo runs, because that method
            ' reads its State and reuses it for the new file.
            conn = criarConexao(arquivoIni)

            If Not File.Exists(arquivoIni) Then
                CriarNovoArquivo(arquivoIni)
            End If
            If conn.State <> ConnectionState.Open Then conn.Open()
            Dim comm As OleDbCommand = conn.CreateCommand
            'carrega as configurações gerais
            comm.CommandText = "Select * from Config"
            Dim reader As OleDbDataReader = comm.ExecuteReader
            ' Config holds a single row, and its values are read by column position: 0 title, 1
            ' label, 2 button caption, 4 Caixas (checkbox mode), 6 Pasta (apps subfolder). If
            ' several rows existed, the last one would win.
            While reader.Read
                Me.Text = reader(0)
                lbLista.Text = reader(1)
                btnInstalar.Text = reader(2)
                chk = reader(4).ToString = "1"
                chkP = reader(6).ToString = "1"
            End While


            JawsPath()
            ' Without a running jfw process there is no folder name to pass to script installers,
            ' so the program closes its connection and ends.
            If jfw = String.Empty Then
                MessageBox.Show("Não foi encontrada nenhuma versão do Jaws em execução." & vbCrLf & _
                                "Inicie uma versão do aplicativo para poder instalar os scripts!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                conn.Close()
                End
            End If
            PastaAplicativos = String.Empty

            ' With Pasta = "1" the installers are expected in an "Aplicativos" subfolder;
            ' otherwise the folder tested is the startup folder itself.
            If chkP Then PastaAplicativos = "Aplicativos"
            If Not Directory.Exists(Application.StartupPath & "\" & PastaAplicativos) Then
                Directory.CreateDirectory(Application.StartupPath & "\" & PastaAplicativos)
            End If

            With lv1
                .Columns.Add("Nome do aplicativo", 400, HorizontalAlignment.Left)
                .CheckBoxes = chk
                Dim comand As OleDbCommand = conn.CreateCommand()
                comand.CommandText = "Select * from Aplicativos order by nome"
                reader = comand.ExecuteReader
                While reader.Read()
                    Dim item As New ListViewItem
                    ' The stored Path is relative to the startup folder. Rows whose file is
                    ' missing are deleted from the table instead of listed, so the database prunes
                    ' itself on every start.
                    If File.Exists(Application.StartupPath & "\" & reader(1)) Then
                        item.Text = reader(0)
                        .Items.Add(item)
                        ' An entry reads "Nome|Path", with "|Parametro" appended only when a
                        ' parameter is stored, e.g. "Editor|Aplicativos\ed.exe|/s".
                        Dim x As String = reader(0) & "|" & reader(1)
                        If reader(2) <> String.Empty Then x &= "|" & reader(2)
                        lista.Add(x)
                    Else
                        Dim c As OleDbCommand = conn.CreateCommand
                        c.CommandText = "Delete From Aplicativos where Nome=?"
                        c.Parameters.AddWithValue("@Nome", reader(0))
                        c.ExecuteNonQuery()
                        c = Nothing
                    End If
                End While

                Dim DirPrincipal As New DirectoryInfo(Application.StartupPath)
                Dim DDirs() As DirectoryInfo = DirPrincipal.GetDirectories()

                Dim Subdir As DirectoryInfo
                For Each Subdir In DDirs
                    ' Any subfolder whose lowercase name contains "scripts" followed by Chr(160)
                    ' becomes an entry whose installer is "<folder>.exe" inside the startup
                    ' folder, with the jfw folder name as its argument.
                    If Subdir.Name.ToLower.Contains("scripts" & Chr(160)) = True Then
                        lv1.Items.Add(Subdir.Name)
                        lista.Add(Subdir.Name & "|" & Subdir.Name & ".exe|" & jfw)
                    End If
                Next

                If .Items.Count > 0 Then
                    .Items(0).Selected = True
                    ' In checkbox mode the button stays disabled until lv1_ItemChecked sees a
                    ' checked item; in single mode it is enabled as soon as the list has entries.
                    btnInstalar.Enabled = Not chk And (lv1.Items.Count > 0)
                Else
                    btnInstalar.Enabled = False
                End If
                comand = Nothing
            End With
            comm = Nothing
            reader = Nothing
            conn.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            End
        End Try
    End Sub

    ''' <summary>
    ''' Enables the install button exactly when at least one item is checked, stopping at the first
    ''' checked one found.
    ''' </summary>
    Private Sub lv1_ItemChecked(sender As System.Object, e As System.Windows.Forms.ItemCheckedEventArgs) Handles lv1.ItemChecked
        btnInstalar.Enabled = False
        For i As Integer = 0 To lv1.Items.Count - 1
            If lv1.Items(i).Checked Then
                btnInstalar.Enabled = True
                Exit Sub
            End If
        Next
    End Sub

    Private Sub lv1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles lv1.KeyDown
        ' Enter acts as the install button only in single-selection mode, where the selected item
        ' is the target.
        If e.KeyCode = Keys.Enter And Not chk Then btnInstalar.PerformClick()
    End Sub


    Private Sub lv1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lv1.SelectedIndexChanged
    End Sub

    Private Sub btnInstalar_Click(sender As System.Object, e As System.EventArgs) Handles btnInstalar.Click
        ' Column 3 is msgFinal. An empty value shows nothing, "*" offers to restart jfw, and any
        ' other text is shown with each "#" turned into a line break, e.g. "Done#Restart" shows
        ' two lines.
        Dim MsgFinal As String = RetornaDadoConfig(3)
        lista.Sort()
        Try
            If chk Then
                'faz uma leitura de todos os itens da lista de aplicativos
                Me.Visible = False
                ' The list entries are matched to lista by the same index i.
                For i = 0 To lv1.Items.Count - 1
                    'pesquisa à procura de itens selecionados dentro da ListView

                    If lv1.Items(i).Checked = True Then
                        Dim nomeApp As String = lv1.Items(i).Text.ToLower
                        Dim itemLista() As String = lista(i).ToString.Split("|")
                        Dim P As String = Application.StartupPath & "\" & itemLista(1)
                        Dim InstProc As New ProcessStartInfo
                        InstProc.FileName = P
                        'caso seja um script, contém em si um parâmetro que precisa ser informado
                        If nomeApp.StartsWith("scripts", StringComparison.Ordinal) Then
                            InstProc.Arguments = jfw
                        Else
                            If itemLista.Length = 3 Then InstProc.Arguments = itemLista(2)
                        End If
                        Dim Instalar As Process = Process.Start(InstProc)
                        If Instalar IsNot Nothing Then
                            Try
                                ' Waiting for input idle and then for exit runs the installers one
                                ' after another instead of all at once. Programs without a message
                                ' loop throw InvalidOperationException here, which is ignored so
                                ' the exit wait still happens.
                                Instalar.WaitForInputIdle()
                            Catch ex As InvalidOperationException
                                ' No window to wait for (a console program, or one that already ended).
                            End Try
                            Instalar.WaitForExit()
                        End If
                    End If
                Next
                If MsgFinal <> String.Empty Then
                    If MsgFinal = "*" Then
                        DesligaJaws()
                    Else
                        MsgFinal = MsgFinal.Replace("#", vbCrLf)
                        MessageBox.Show(MsgFinal, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
                End
            Else
                Dim fechar As Boolean
                ' With no selection, SelectedIndices(0) throws, and the catch below shows the
                ' message and ends the program.
                Dim index As Integer = lv1.SelectedIndices(0)
                ' Column 5 (Remover) set to "1" removes the launched entry from the list. Unlike
                ' checkbox mode, this process is started without waiting for it.
                fechar = RetornaDadoConfig(5) = "1"
                Dim quantidade As Integer = lv1.Items.Count
                Dim itemLista() As String = lista(index).ToString.Split("|")
                Dim P As String = Application.StartupPath & "\" & itemLista(1)
                Dim InstProc As New ProcessStartInfo
                InstProc.FileName = P
                'caso seja um script, contém em si um parâmetro que precisa ser informado
                If itemLista.Length = 3 Then InstProc.Arguments = itemLista(2)
                Dim Instalar As Process = Process.Start(InstProc)

                If fechar Then
                    'remove o item da lista
                    lista.RemoveAt(index)
                    lv1.Items(index).Remove()
                    ' After removal the selection moves to the entry that took the removed one's
                    ' place, or to the new last entry. With 3 entries, removing index 2 selects
                    ' index 1, and removing index 0 selects the new index 0. Removing the only
                    ' entry ends the program.
                    If quantidade > 1 Then
                        If index = quantidade - 1 Then
                            lv1.Items(lv1.Items.Count - 1).Selected = True
                        Else
                            lv1.Items(index).Selected = True
                        End If
                    Else
                        End
                    End If
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            End
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the ListView from lista, showing only entries whose file still exists under the
    ''' startup folder.
    ''' </summary>
    Public Sub Atualiza()
        'atualiza a ListView e mantém o foco na opção selecionada antes de chamar a rotina
        Dim nome As String
        Dim total As Integer = lista.Count
        If lv1.SelectedItems.Count > 0 And lv1.Items.Count > 0 Then nome = lv1.Items.Item(lv1.SelectedIndices(0)).Text
        With lv1
            .Items.Clear()
            For j As Integer = 0 To total - 1
                Dim item As New ListViewItem
                Dim selecao As String = lista(j)
                Dim spl() As String = selecao.Split("|")
                If File.Exists(Application.StartupPath & "\" & spl(1)) Then
                    item.Text = spl(0)
                    .Items.Add(item)
                End If
            Next
            ' The first item is selected whenever an item remains.
            If .Items.Count > 0 Then
                .Items(0).Focused = True
                .Items(0).Selected = True
            End If
            lista.Sort()
        End With
        ' Same enabling rule as on load: checkbox mode waits for a check, single mode needs at
        ' least one item.
        btnInstalar.Enabled = Not chk And (lv1.Items.Count > 0)
    End Sub
    ''' <summary>
    ''' Only builds the Jet connection object; the caller opens it.
    ''' </summary>
    Public Function criarConexao(ByVal arquivo As String) As OleDbConnection
        Dim s As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & arquivo
        Dim conn As New OleDbConnection
        conn.ConnectionString = s
        Return conn
    End Function
    ''' <summary>
    ''' Creates an empty Jet database with ADOX, then builds Config and Aplicativos one column at a
    ''' time, and inserts the default row. That row sets checkbox mode and removal on and the apps
    ''' subfolder off. Column order matters, since Form1_Load and RetornaDadoConfig read Config by
    ''' position. Returns False after showing the error if any statement fails.
    ''' </summary>
    Public Function CriarNovoArquivo(ByVal arq As String) As Boolean
        Dim strConexao As String
        strConexao = "Provider=Microsoft.Jet.Oledb.4.0;Data Source=" & arq

        ' The shared connection is closed before its connection string is replaced to point at the
        ' new file.
        If conn.State = ConnectionState.Open Then
            conn.Close()
        End If

        Dim catalogo As ADOX.Catalog
        catalogo = New ADOX.Catalog

        ' Usa o método Create da classe catalog
        ' enviando a string de conexão para a criação do arquivo
        catalogo.Create(strConexao)
        conn.ConnectionString = strConexao
        Dim cmd As New OleDbCommand("CREATE TABLE Config (Titulo varchar(255 ))", conn)

        Try
            conn.Open()
            cmd.ExecuteNonQuery()

            Dim s As String = "ALTER TABLE Config ADD COLUMN Rotulo TEXT(255), NomeBotao text (30), msgFinal text (255), Caixas text (1), Remover text (1), Pasta text(1)"
            cmd.CommandText = s
            cmd.ExecuteNonQuery()

            cmd.CommandText = "CREATE TABLE Aplicativos (Nome varchar(100))"
            cmd.ExecuteNonQuery()

            s = "ALTER TABLE Aplicativos ADD COLUMN Path text (255), Parametro text (50)"
            cmd.CommandText = s
            cmd.ExecuteNonQuery()

            s = "Insert into Config (Titulo,Rotulo,NomeBotao,msgFinal,Caixas, Remover, pasta) Values" & _
                " ('Instalador de aplicativos','Selecione um aplicativo','&Instalar'," & _
                "'Processo concluído com êxito','1','1', '0')"
            cmd.CommandText = s
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False

        End Try
    End Function
    ''' <summary>
    ''' Opens a fresh connection into the shared conn field and returns the value in column item of
    ''' the Config row, or an empty string when the table has no rows.
    ''' </summary>
    Public Function RetornaDadoConfig(ByVal item As Integer) As String
        'para resgatar configurações
        Dim valor As String = String.Empty
        conn = criarConexao(arquivoIni)
        conn.Open()
        Dim cmd As OleDbCommand = conn.CreateCommand
        cmd.CommandText = "Select * From Config"
        Dim reader As OleDbDataReader = cmd.ExecuteReader

        While reader.Read
            valor = reader(item)
        End While
        conn.Close()
        Return valor
    End Function

    ''' <summary>
    ''' Queries WMI for all processes and takes the first one named JFW.EXE, compared
    ''' case-insensitively. From its lowercased path, with "\run" removed, it keeps the four
    ''' characters right after the first "ws\". InStr is 1-based, so adding 2 gives the 0-based
    ''' index after "ws\", e.g. "c:\x\jaws\1234\jfw.exe" yields "1234".
    ''' </summary>
    Private Sub JawsPath()
        Dim path As String = String.Empty
        Try
            'procura o caminho do JFW
            Dim strComputer As String = "."
            Dim objWMIService As Object = GetObject("winmgmts:{impersonationLevel=impersonate}!\\" & strComputer & "\root\cimv2")
            Dim processos As Object = objWMIService.ExecQuery("Select * from Win32_Process")

            For Each it As Object In processos
                If UCase(it.name) = "JFW.EXE" Then
                    path = it.ExecutablePath.ToString
                    path = path.ToLower.Replace("\run", String.Empty)
                    path = path.Substring(InStr(path.ToLower, "ws\") + 2, 4)
                    Exit For
                End If
            Next
            jfw = path
        Catch ex As Exception  'caso o processo não esteja em execução, pára.

            ' An ArgumentOutOfRangeException raised anywhere in the block leads to the
            ' administrator prompt; any other error shows a generic message. Both paths end the
            ' program.
            If ex.ToString.ToLower.Contains("system.argumentoutofrangeexception:") Then
                MessageBox.Show("Por favor, execute este aplicativo como administrador.", _
                                "Instalador de scripts", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                MessageBox.Show("Ocorreu um erro durante a execução do pacote de scripts." & vbCrLf & _
                                 "Este aplicativo será fechado!", "Instalador de scripts", _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If

            End
        End Try
    End Sub

    ''' <summary>
    ''' Offers to restart jfw after the installs; only Yes proceeds, while No and Cancel both leave
    ''' it running.
    ''' </summary>
    Private Sub DesligaJaws()
        'verifica se está ativado, se sim, desliga, caso contrário, apenas reinicia o JFW
        ' reinicia JAWS após instalação do script para que este seja refletido na aplicação
        Dim versao As String = jfw
        If versao <> String.Empty Then
            If MessageBox.Show("Os Scripts foram instalados com êxito para  o Jaws " & versao & "." & vbCrLf & _
                               "Deseja reiniciá-lo agora para que as mudanças sejam efetivadas?", _
                               Me.Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information, _
                               MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                Try

                    ' By name: under Mono, ProcessName throws for a listed process that has ended since.
                    For Each Proc As Process In Process.GetProcessesByName("jfw")
                        ' Only the first matching process is ended. The short pause separates that
                        ' from starting the new instance from the 64-bit-style Program Files path,
                        ' with " (x86)" removed.
                        If Proc.ProcessName.ToLower = "jfw" Then
                            Proc.Kill()
                            Exit For
                        End If
                    Next
                    Threading.Thread.Sleep(300)
                    Process.Start(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles).ToLower.Replace(" (x86)", String.Empty) & _
                          "\Freedom Scientific\jaws\" & versao & "\jfw.exe")
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Picks a language folder by probing for jfw.ptb, then jfw.ptg, then jfw.enu in the program
    ''' folder; the first match wins. It then copies the named folder from the startup folder into
    ''' the per-user settings folder for that language, overwriting existing files. Returns False
    ''' when no language file exists or the copy fails.
    ''' </summary>
    Private Function InstalaScripts(ByVal nome As String) As Boolean
        Dim instalado As Boolean = False
        Try
            'cria um objeto Shell cujo método ao invés de abrir a pasta compactada, irá descompactar para uma pasta no diretório do jaws
            'se o arquivo oculto desse parâmetro não for excluído erros poderão acontecer, como exemplo, o não aprendizado correto dos 
            'comandos. Pode ocorrer de o script ser executado várias vezes em um único item de tela por uma repetição no início de letra
            Dim PastaJaws As String = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles).ToUpper.Replace(" (X86)", String.Empty)
            Dim prefixoIdioma As String = String.Empty

            If File.Exists(PastaJaws & "\Freedom Scientific\Jaws\" & jfw & "\jfw.ptb") Then
                prefixoIdioma = "ptb"
            Else
                If File.Exists(PastaJaws & "\Freedom Scientific\Jaws\" & jfw & "\jfw.ptg") Then
                    prefixoIdioma = "ptg"
                Else
                    If File.Exists(PastaJaws & "\Freedom Scientific\Jaws\" & jfw & "\jfw.enu") Then prefixoIdioma = "enu"
                End If

            End If

            If prefixoIdioma <> String.Empty Then
                Dim comando As String = Application.StartupPath & "\" & nome
                comando = comando.Replace("\\", String.Empty)
                Dim destino As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Freedom Scientific\Jaws\" & jfw & "\settings\" & prefixoIdioma
                destino = destino.Replace("\\", "\")

                Dim oShellLink As Object = CreateObject("scripting.filesystemobject")
                oShellLink.copyfolder(comando, destino, True)
                instalado = True
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Return instalado
    End Function
    ''' <summary>
    ''' Copies the files of sourceDirName into destDirName, overwriting existing ones, and recurses
    ''' into subfolders when copySubDirs is set. Each level copies only if its destination folder
    ''' already exists, and the results of the recursive calls are ignored, so the return value
    ''' reflects the top level only.
    ''' </summary>
    Private Function DirectoryCopy(ByVal sourceDirName As String, ByVal destDirName As String, _
                                   ByVal copySubDirs As Boolean) As Boolean
        Dim copiaDirectory As Boolean = False
        Try
            Dim dir As DirectoryInfo = New DirectoryInfo(sourceDirName)
            Dim dirs As DirectoryInfo() = dir.GetDirectories()
            If dir.Exists And Directory.Exists(destDirName) Then
                Dim files As FileInfo() = dir.GetFiles()
                For Each arquivo As FileInfo In files
                    Dim temppath As String = Path.Combine(destDirName, arquivo.Name)
                    arquivo.CopyTo(temppath, True)
                Next
                If copySubDirs Then
                    For Each subdir As DirectoryInfo In dirs
                        Dim temppath As String = Path.Combine(destDirName, subdir.Name)
                        DirectoryCopy(subdir.FullName, temppath, copySubDirs)
                    Next
                End If
                copiaDirectory = True
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Return copiaDirectory
    End Function


End Class
