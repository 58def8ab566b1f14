Imports System.Collections.Generic
Imports System.IO
Imports Xunit

''' <summary>001: o relatório InfoWuala.txt, com a unidade de rede stand-in de stubs/netdrive.</summary>
Public Class Wuala
    Inherits Teste

    Private Const Usuario As String = "user@mail.example2505"
    Private ReadOnly exe As String = Copiar("001_WualaFreeSpace", "WualaFreeSpace")
    Private ReadOnly relatorio As String = Path.Combine(Pasta, "InfoWuala.txt")

    ' Monta uma pasta em ".../Wuala" num namespace de montagem só do programa e o roda com a
    ' biblioteca que faz dela uma unidade NFS.
    Private Function RodarComUnidade(ByVal unidade As String, ByVal fonte As String) As Integer
        Return Fim(Iniciar("unshare", "-m sh -c 'mount --bind ""$0"" ""$1"" && exec mono ""$2"" " & Usuario & "' " &
                           Aspas(fonte) & " " & Aspas(unidade) & " " & Aspas(exe),
                           New Dictionary(Of String, String) From {
                               {"LD_PRELOAD", Path.Combine(Raiz, "stubs", "bin", "netdrive.so")}, {"NETWORK_DRIVE", unidade}}))
    End Function

    ' "251.97 gB" confere com bytes + 1 na unidade e nas duas casas de RetornaValor; a margem
    ' cobre o espaço livre que muda entre a medida e o teste.
    Private Shared Sub Confere(ByVal texto As String, ByVal bytes As Double)
        Dim unidades() As String = {"Bytes", "KB", "MB", "gB", "TB", "PetaBytes"}
        Dim valor As Double = bytes + 1
        Dim n As Integer = 0
        While valor >= 1024
            valor /= 1024
            n += 1
        End While
        Dim partes() As String = texto.TrimEnd("."c).Split(" "c)
        Assert.Equal(unidades(n), partes(1))
        Assert.InRange(Double.Parse(partes(0)), valor - 0.02, valor + 0.02)
    End Sub

    <Fact>
    Public Sub Sem_a_unidade_escreve_que_nao_foi_possivel()
        Assert.Equal(0, Fim(IniciarExe(exe, Usuario)))
        Assert.Equal("Não foi possível obter as informações do disco do wuala", File.ReadAllText(relatorio))
    End Sub

    <Fact>
    Public Sub Com_a_unidade_o_arquivo_tem_um_so_relatorio_mesmo_depois_de_outro()
        Dim fonte As String = PastaNova()
        Dim unidade As String = Path.Combine(PastaNova(), "Wuala")
        Directory.CreateDirectory(unidade)
        Fim(IniciarExe(exe, Usuario))

        Assert.Equal(0, RodarComUnidade(unidade, fonte))
        Assert.Equal(0, RodarComUnidade(unidade, fonte))

        Dim linhas() As String = File.ReadAllText(relatorio).Split({vbCrLf}, StringSplitOptions.None)
        Assert.Equal(4, linhas.Length)
        Assert.Equal("Letra da unidade: " & unidade & ". ", linhas(0))
        Assert.Equal("Nome do volume: " & unidade & ".", linhas(1))
        Dim df() As String = Executar("df", "-B1", "--output=size,avail", fonte).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)(1).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
        Assert.StartsWith("Tamanho total: ", linhas(2))
        Confere(linhas(2).Substring("Tamanho total: ".Length), Double.Parse(df(0)))
        Assert.StartsWith("Total disponível: ", linhas(3))
        Confere(linhas(3).Substring("Total disponível: ".Length), Double.Parse(df(1)))
    End Sub

    <Fact>
    Public Sub Outro_argumento_nao_escreve_nada()
        Assert.Equal(0, Fim(IniciarExe(exe, "outro@mail.example2505")))
        Assert.False(File.Exists(relatorio))
    End Sub

End Class
