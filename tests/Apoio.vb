Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.IO
Imports System.Threading
Imports Mono.Data.Sqlite
Imports Xunit

' Os testes dividem o X, o JAWS stand-in e "/Freedom Scientific": um de cada vez.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Cada teste roda os programas como os usuários: uma cópia do exe numa pasta nova, iniciada com
''' mono na própria pasta, com MONO_IOMAP=all, sob o X de testar.sh (com o openbox); o xdotool faz
''' as vezes do teclado. Ao fim, o JAWS stand-in e os processos iniciados são encerrados.
''' </summary>
Public MustInherit Class Teste
    Implements IDisposable

    Public Shared ReadOnly Raiz As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))
    Protected ReadOnly Pasta As String = PastaNova()
    ' ApplicationData e a área de trabalho dos programas ficam nesta pasta.
    Protected ReadOnly Casa As String = PastaNova()
    Private ReadOnly iniciados As New List(Of Process)

    Protected Shared Function PastaNova() As String
        Dim p As String = Path.Combine(Path.GetTempPath(), "testes-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(p)
        Return p
    End Function

    ''' <summary>Copia o exe do programa para Pasta, com o nome dado.</summary>
    Protected Function Copiar(ByVal parte As String, ByVal programa As String, Optional ByVal nome As String = Nothing) As String
        Dim exe As String = Path.Combine(Pasta, If(nome, programa) & ".exe")
        File.Copy(Path.Combine(Raiz, parte, "src", "bin", "Debug", "net48", programa & ".exe"), exe)
        Return exe
    End Function

    Protected Function Iniciar(ByVal arquivo As String, ByVal argumentos As String, Optional ByVal ambiente As Dictionary(Of String, String) = Nothing, Optional ByVal pastaDeTrabalho As String = Nothing) As Process
        Dim info As New ProcessStartInfo(arquivo, argumentos) With {.UseShellExecute = False, .WorkingDirectory = If(pastaDeTrabalho, Pasta)}
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        info.EnvironmentVariables("XDG_CONFIG_HOME") = Casa
        info.EnvironmentVariables("HOME") = Casa
        If ambiente IsNot Nothing Then
            For Each par In ambiente
                info.EnvironmentVariables(par.Key) = par.Value
            Next
        End If
        Dim p As Process = Process.Start(info)
        iniciados.Add(p)
        Return p
    End Function

    Protected Function IniciarExe(ByVal exe As String, ByVal argumentos As String, Optional ByVal pastaDeTrabalho As String = Nothing) As Process
        Return Iniciar("mono", Aspas(exe) & " " & argumentos, pastaDeTrabalho:=pastaDeTrabalho)
    End Function

    Protected Shared Function Aspas(ByVal texto As String) As String
        Return """" & texto & """"
    End Function

    ''' <summary>Espera o processo terminar e devolve o código de saída.</summary>
    Protected Shared Function Fim(ByVal p As Process, Optional ByVal segundos As Integer = 60) As Integer
        Assert.True(p.WaitForExit(segundos * 1000), "o programa não terminou")
        Return p.ExitCode
    End Function

    Protected Shared Function Esperar(ByVal condicao As Func(Of Boolean), Optional ByVal segundos As Integer = 30) As Boolean
        Dim limite As DateTime = DateTime.Now.AddSeconds(segundos)
        While DateTime.Now < limite
            If condicao() Then Return True
            Thread.Sleep(200)
        End While
        Return condicao()
    End Function

    ''' <summary>Roda um comando até o fim e devolve o que ele escreveu.</summary>
    Protected Shared Function Executar(ByVal arquivo As String, ByVal ParamArray argumentos() As String) As String
        Dim info As New ProcessStartInfo(arquivo, String.Join(" ", Array.ConvertAll(argumentos, Function(a) Aspas(a.Replace("""", "\"""))))) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(info)
            Dim saida As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return saida
        End Using
    End Function

    Protected Shared Function Xdotool(ByVal ParamArray argumentos() As String) As String
        Return Executar("xdotool", argumentos)
    End Function

    ''' <summary>As janelas (ids do xdotool) cujo nome casa com a expressão dada.</summary>
    Private Shared Function Janelas(ByVal nome As String) As String()
        Return Xdotool("search", "--name", nome).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ''' <summary>Espera o foco numa janela cujo nome casa com a expressão (ASCII) dada: a janela com o
    ''' foco, que é também a ativa do openbox (o Mono só ativa um form quando ela muda), é ela ou a
    ''' contém (xwininfo -tree lista a janela e as de dentro). Só então o teclado chega a ela.</summary>
    Protected Shared Function Janela(ByVal nome As String, Optional ByVal segundos As Integer = 30) As Boolean
        Return Esperar(Function()
                           Dim foco As String = Xdotool("getwindowfocus").Trim()
                           If foco <> Xdotool("getactivewindow").Trim() Then Return False
                           Dim arvore As String = Executar("xwininfo", "-tree", "-id", foco)
                           Return Janelas(nome).Any(Function(id) arvore.Contains("0x" & Convert.ToString(CLng(id), 16) & " "))
                       End Function, segundos)
    End Function

    ''' <summary>Espera uma janela cujo nome casa com a expressão existir, com o foco ou sem ele.</summary>
    Protected Shared Function Existe(ByVal nome As String, Optional ByVal segundos As Integer = 30) As Boolean
        Return Esperar(Function() Janelas(nome).Length > 0, segundos)
    End Function

    ''' <summary>Depois de um diálogo fechar, espera ficar uma só janela com o título dado (a de baixo;
    ''' as caixas de mensagem levam o mesmo título) e a ativa, como o usuário que clica nela: o Mono
    ''' só devolve o foco ao dono do diálogo, e o das configurações às vezes não tem. Então espera o
    ''' foco nela.</summary>
    Protected Shared Function Voltar(ByVal titulo As String) As Boolean
        Dim ids() As String = Nothing
        If Not Esperar(Function()
                           ids = Janelas(titulo)
                           Return ids.Length = 1
                       End Function) Then Return False
        Xdotool("windowactivate", ids(0))
        Return Janela(titulo)
    End Function

    ''' <summary>Espera a janela cujo nome casa com a expressão sumir.</summary>
    Protected Shared Function SemJanela(ByVal nome As String) As Boolean
        Return Esperar(Function() Janelas(nome).Length = 0)
    End Function

    Protected Shared Sub Teclas(ByVal ParamArray teclas() As String)
        Xdotool(New String() {"key", "--delay", "150"}.Concat(teclas).ToArray())
    End Sub

    ''' <summary>Clica no ponto (x, y) da janela (um controle) cujo nome casa com a expressão.</summary>
    Protected Shared Sub Clicar(ByVal nome As String, Optional ByVal x As Integer = 5, Optional ByVal y As Integer = 5)
        Xdotool("mousemove", "--window", Janelas(nome).Single(), "--", x.ToString(), y.ToString(), "click", "1")
    End Sub

    Protected Shared Sub Digitar(ByVal texto As String)
        Xdotool("type", "--delay", "30", "--", texto)
    End Sub

    ''' <summary>Monta e inicia o JAWS stand-in de stubs/jaws para a versão e os idiomas dados.</summary>
    Protected Shared Function Jaws(ByVal versao As String, ByVal ParamArray idiomas() As String) As Process
        Dim pid As String = Executar("sh", New String() {Path.Combine(Raiz, "stubs", "jaws", "jaws.sh"), versao}.Concat(idiomas).ToArray())
        Return Process.GetProcessById(CInt(pid.Trim()))
    End Function

    ''' <summary>Vivo e não zumbi: o jfw stand-in é filho do init, que o recolhe quando pode.</summary>
    Protected Shared Function Vivo(ByVal pid As Integer) As Boolean
        Try
            Return Not File.ReadAllText("/proc/" & pid & "/stat").Split(")"c)(1).Trim().StartsWith("Z")
        Catch ex As IOException
            Return False
        End Try
    End Function

    Protected Shared Function Consultar(ByVal banco As String, ByVal sql As String, ByVal ParamArray valores() As Object) As List(Of String)
        Dim linhas As New List(Of String)
        Using conexao As New SqliteConnection("Data Source=" & banco), cmd As SqliteCommand = conexao.CreateCommand()
            conexao.Open()
            cmd.CommandText = sql
            For Each valor In valores
                cmd.Parameters.Add(New SqliteParameter() With {.Value = valor})
            Next
            Using leitor = cmd.ExecuteReader()
                While leitor.Read()
                    Dim campos(leitor.FieldCount - 1) As Object
                    leitor.GetValues(campos)
                    linhas.Add(String.Join("|", campos))
                End While
            End Using
        End Using
        Return linhas
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p As Process In iniciados.Concat(Process.GetProcessesByName("jfw")).Concat(Process.GetProcessesByName("pacotinhoscripts"))
            Try
                If Not p.HasExited Then p.Kill()
                p.WaitForExit(5000)
            Catch ex As InvalidOperationException
            End Try
        Next
        ' Espera o init recolher os mortos, para o próximo teste não achar um jfw zumbi.
        Esperar(Function() Process.GetProcessesByName("jfw").Length = 0, 10)
        If Directory.Exists("/Freedom Scientific") Then Directory.Delete("/Freedom Scientific", True)
    End Sub

End Class
