Imports System.Collections.Generic
Imports System.IO
Imports System.Threading
Imports Xunit

''' <summary>003: a janela principal e o diálogo de configurações, com o Jet, o WMI e o JAWS
''' stand-ins. Os programas registrados são scripts que deixam em rastro.txt os argumentos.</summary>
Public Class Pacotinho
    Inherits Teste

    Private Const Usuario As String = "usuario@correio.example2505"
    Private Const Principal As String = "^Instalador de aplicativos$"
    Private Const Configuracoes As String = " - Configura"
    Private ReadOnly exe As String = Copiar("003_PacotinhoScripts", "PacotinhoScripts")
    Private ReadOnly banco As String = Path.Combine(Pasta, "Config.tal")
    Private ReadOnly arquivoRastro As String = Path.Combine(Pasta, "rastro.txt")

    Private Function Abrir(Optional ByVal pastaDeTrabalho As String = Nothing) As Process
        Dim p As Process = IniciarExe(exe, Usuario, pastaDeTrabalho)
        Assert.True(Janela(Principal))
        Return p
    End Function

    ' A primeira execução cria o Config.tal; os programas são registrados depois nele.
    Private Sub Preparar(ByVal ParamArray programas() As String)
        Dim p As Process = Abrir()
        Teclas("alt+s")
        Fim(p)
        For i As Integer = 0 To programas.Length - 1 Step 2
            Sql("insert into Aplicativos (Nome, Path, Parametro) values (?, ?, ?)", programas(i), Programa(Pasta, programas(i)), programas(i + 1))
        Next
    End Sub

    Private Function Programa(ByVal pasta As String, ByVal nome As String) As String
        File.WriteAllText(Path.Combine(pasta, nome & ".exe"), "#!/bin/sh" & vbLf & "echo """ & nome & ":$*"" >> """ & arquivoRastro & """" & vbLf)
        Executar("chmod", "+x", Path.Combine(pasta, nome & ".exe"))
        Return nome & ".exe"
    End Function

    ' A pasta "SCRIPTS" & ChrW(160) & nome com a.jss ("a"), ao lado do exe de 002 com o mesmo nome.
    Private Sub PastaDeScripts(ByVal nome As String)
        Dim scripts As String = "SCRIPTS" & ChrW(160) & nome
        Directory.CreateDirectory(Path.Combine(Pasta, scripts))
        File.WriteAllText(Path.Combine(Pasta, scripts, "a.jss"), "a")
        Copiar("002_iScripts", "iScripts", scripts)
    End Sub

    Private Function Sql(ByVal comando As String, ByVal ParamArray valores() As Object) As List(Of String)
        Return Consultar(banco, comando, valores)
    End Function

    Private Function Rastro() As String()
        Return If(File.Exists(arquivoRastro), File.ReadAllLines(arquivoRastro), New String() {})
    End Function

    ' Ctrl+O pede o código de acesso, digitado como o usuário o digita.
    Private Sub DigitarCodigo(ByVal codigo As String)
        Teclas("ctrl+o")
        Assert.True(Janela("de acesso$"))
        Digitar(codigo)
        Teclas("Return")
    End Sub

    Private Sub AbrirConfig()
        DigitarCodigo("batatafrita248")
        Assert.True(Janela(Configuracoes))
    End Sub

    ' Salvar (Alt+S, ou um clique no botão) mostra "Configurações salvas com êxito."; o OK a fecha e
    ' o foco volta às configurações.
    Private Sub Salvar(Optional ByVal clicando As Boolean = False)
        If clicando Then Clicar("^&Salvar$") Else Teclas("alt+s")
        Assert.True(Janela("^OK$"))
        Teclas("Return")
        Assert.True(SemJanela("^OK$"))
        Assert.True(Voltar(Configuracoes))
    End Sub

    ' Fecha as configurações e volta à janela principal.
    Private Sub FecharConfig(Optional ByVal titulo As String = Principal)
        Teclas("alt+f")
        Assert.True(Voltar(titulo))
    End Sub

    <Fact>
    Public Sub Sem_Jaws_cria_o_Config_avisa_e_termina()
        Dim p As Process = IniciarExe(exe, Usuario)
        Assert.True(Janela("^OK$"))
        Teclas("Return")
        Assert.Equal(0, Fim(p))
        Assert.Equal({"Instalador de aplicativos|Selecione um aplicativo|&Instalar|Processo concluído com êxito|1|1|0"}, Sql("select * from Config"))
    End Sub

    <Fact>
    Public Sub Outro_argumento_termina_sem_criar_nada()
        Jaws("2020", "ptb")
        Assert.Equal(0, Fim(IniciarExe(exe, "outro@correio.example2505")))
        Assert.False(File.Exists(banco))
    End Sub

    <Fact>
    Public Sub Com_Jaws_abre_a_janela_e_Sair_termina()
        Jaws("2020", "ptb")
        Dim p As Process = Abrir()
        Assert.True(Janela("^&Instalar$"))
        Teclas("alt+s")
        Assert.Equal(0, Fim(p))
    End Sub

    <Fact>
    Public Sub Com_caixas_roda_os_marcados_e_a_pasta_de_scripts_e_mostra_a_mensagem_final()
        Jaws("2020", "ptb")
        Preparar("prog1", "--abc", "prog2", "")
        PastaDeScripts("TESTE")
        ' Iniciado de outra pasta: os caminhos guardados são relativos à pasta do exe.
        Dim p As Process = Abrir(Casa)

        ' Nada marcado: Instalar está desligado.
        Teclas("alt+i")
        Thread.Sleep(1500)
        Assert.Empty(Rastro())
        Teclas("space", "Down", "space", "Down", "space", "alt+i")
        Assert.True(Janela("^OK$"))
        Assert.Equal({"prog1:--abc", "prog2:"}, Rastro())
        Assert.Equal("a", File.ReadAllText(Path.Combine(Casa, "Freedom Scientific", "Jaws", "2020", "settings", "ptb", "a.jss")))
        Assert.False(p.HasExited)
        Teclas("Return")
        Assert.Equal(0, Fim(p))
    End Sub

    <Fact>
    Public Sub Com_mensagem_asterisco_Sim_reinicia_o_Jaws()
        Dim antigo As Process = Jaws("2020", "ptb")
        Preparar("prog1", "")
        Sql("update Config set msgFinal = ?", "*")
        Dim p As Process = Abrir()
        Teclas("space", "alt+i")
        Assert.True(Janela("^Yes$"))
        Teclas("Return")
        Assert.Equal(0, Fim(p))
        Assert.True(Esperar(Function() Not Vivo(antigo.Id)), "o jfw antigo segue vivo")
        Assert.True(Esperar(Function() Process.GetProcessesByName("jfw").Any(Function(j) j.Id <> antigo.Id AndAlso Vivo(j.Id))), "nenhum jfw novo")
    End Sub

    <Fact>
    Public Sub Modo_simples_com_Remover_roda_tira_o_item_e_seleciona_o_seguinte()
        Jaws("2021", "enu")
        Preparar("prog1", "-1", "prog2", "")
        ' A pasta de scripts recebe a versão do JAWS, como no modo com caixas.
        PastaDeScripts("WORD")
        Sql("update Config set Caixas = ?", "0")
        Dim p As Process = Abrir()
        Teclas("Return")
        Assert.True(Esperar(Function() Rastro().Length = 1))
        Teclas("Return")
        Assert.True(Esperar(Function() Rastro().Length = 2))
        Assert.False(p.HasExited)
        ' O último item que sai encerra o programa.
        Teclas("Return")
        Assert.Equal(0, Fim(p))
        Dim instalado As String = Path.Combine(Casa, "Freedom Scientific", "Jaws", "2021", "settings", "enu", "a.jss")
        Assert.True(Esperar(Function() File.Exists(instalado)))
        Assert.Equal({"prog1:-1", "prog2:"}, Rastro())
    End Sub

    <Fact>
    Public Sub Codigo_errado_nega_o_acesso()
        Jaws("2020", "ptb")
        Dim p As Process = Abrir()
        DigitarCodigo("errado")
        Assert.True(SemJanela("de acesso$"))
        Assert.True(Janela("^OK$"))
        Teclas("Return")
        Assert.False(Existe(Configuracoes, 3))
        Assert.True(Voltar(Principal))
        Teclas("alt+s")
        Assert.Equal(0, Fim(p))
    End Sub

    <Fact>
    Public Sub Geral_salva_titulo_e_botao_no_Config_e_na_janela()
        Jaws("2020", "ptb")
        Dim p As Process = Abrir()
        AbrirConfig()
        ' Título vazio: Salvar fica desligado.
        Teclas("Tab", "BackSpace", "alt+s")
        Assert.False(Existe("^OK$", 3))
        Digitar("Meu instalador")
        Teclas("Tab", "Tab")
        Digitar("&Rodar")
        Salvar()
        Assert.Equal({"Meu instalador|&Rodar"}, Sql("select Titulo, NomeBotao from Config"))
        Assert.True(Existe("^Meu instalador$"))
        Assert.True(Existe("^&Rodar$"))
        FecharConfig("^Meu instalador$")
        Teclas("alt+s")
        Assert.Equal(0, Fim(p))
    End Sub

    <Fact>
    Public Sub Subpasta_leva_os_programas_para_Aplicativos_e_os_traz_de_volta()
        Jaws("2020", "ptb")
        Preparar("prog1", "", "prog2", "")
        Dim p As Process = Abrir()
        AbrirConfig()
        Teclas("Tab", "Tab", "Tab", "Tab", "Tab", "Tab", "Tab", "space")
        Salvar()
        Assert.True(File.Exists(Path.Combine(Pasta, "Aplicativos", "prog1.exe")))
        Assert.False(File.Exists(Path.Combine(Pasta, "prog1.exe")))
        Assert.Equal({"Aplicativos\prog1.exe", "Aplicativos\prog2.exe"}, Sql("select Path from Aplicativos order by Nome"))

        ' Depois de salvar, o foco volta ao título.
        Teclas("Tab", "Tab", "Tab", "Tab", "Tab", "Tab", "space")
        Salvar()
        Assert.True(File.Exists(Path.Combine(Pasta, "prog1.exe")))
        Assert.Equal({"prog1.exe", "prog2.exe"}, Sql("select Path from Aplicativos order by Nome"))
        Teclas("Tab", "Tab", "Tab", "Tab", "Tab", "Tab", "space")
        Salvar()
        FecharConfig()
        Teclas("alt+s")
        Assert.Equal(0, Fim(p))

        ' Na volta, os programas da subpasta seguem na lista; Remover apaga o arquivo de lá.
        p = Abrir()
        Assert.Equal(2, Sql("select Nome from Aplicativos").Count)
        AbrirConfig()
        Teclas("Right", "alt+r")
        Assert.True(Janela("^Yes$"))
        Teclas("Return")
        Assert.True(Esperar(Function() Sql("select Nome from Aplicativos").Count = 1))
        Assert.False(File.Exists(Path.Combine(Pasta, "Aplicativos", "prog1.exe")))
        Assert.True(File.Exists(Path.Combine(Pasta, "Aplicativos", "prog2.exe")))
        Assert.True(SemJanela("^Yes$"))
        Assert.True(Voltar(Configuracoes))
        FecharConfig()
        Teclas("alt+s")
        Assert.Equal(0, Fim(p))
    End Sub

    <Fact>
    Public Sub Aplicativos_novo_editar_e_remover()
        Jaws("2020", "ptb")
        Dim area As String = Path.Combine(Casa, "Desktop")
        Directory.CreateDirectory(area)
        Programa(area, "novo1")
        Programa(area, "novo2")
        ' A pasta de scripts na lista não atrapalha a atualização da janela principal.
        PastaDeScripts("X")
        Dim p As Process = Abrir()
        AbrirConfig()
        Teclas("Right", "alt+n")
        Assert.True(Janela("^Selecione um ou mais"))
        Digitar("""novo1.exe"" ""novo2.exe""")
        Teclas("Return")
        Assert.True(Esperar(Function() Sql("select * from Aplicativos").Count = 2))
        Assert.Equal({"novo1|novo1.exe|", "novo2|novo2.exe|"}, Sql("select * from Aplicativos order by Nome"))
        Assert.True(File.Exists(Path.Combine(Pasta, "novo2.exe")))

        ' O último inserido fica selecionado: Nome, Local e então Parâmetro.
        Assert.True(Voltar(Configuracoes))
        Teclas("Tab", "Tab", "Tab")
        Digitar("-p")
        Salvar()
        Assert.Equal({"-p"}, Sql("select Parametro from Aplicativos where Nome = ?", "novo2"))

        Teclas("alt+r")
        Assert.True(Janela("^Yes$"))
        Teclas("Return")
        Assert.True(Esperar(Function() Sql("select Nome from Aplicativos").Count = 1))
        Assert.False(File.Exists(Path.Combine(Pasta, "novo2.exe")))

        ' Um arquivo que já está lá é recusado.
        Assert.True(SemJanela("^Yes$"))
        Assert.True(Voltar(Configuracoes))
        Teclas("alt+n")
        Assert.True(Janela("^Selecione um ou mais"))
        Digitar("novo1.exe")
        Teclas("Return")
        Assert.True(Janela("^OK$"))
        Teclas("Return")
        Assert.Equal({"novo1"}, Sql("select Nome from Aplicativos"))
        Assert.True(Voltar(Configuracoes))

        ' Na janela principal, novo1 está na lista e roda.
        FecharConfig()
        Teclas("space", "alt+i")
        Assert.True(Janela("^OK$"))
        Assert.Equal({"novo1:"}, Rastro())
        Teclas("Return")
        Assert.Equal(0, Fim(p))
    End Sub

    ' As configurações abertas no modo simples (sem caixas), com os programas dados.
    Private Function ConfigNoModoSimples(ByVal ParamArray programas() As String) As Process
        Jaws("2020", "ptb")
        Preparar(programas)
        Sql("update Config set Caixas = ?", "0")
        Dim p As Process = Abrir()
        AbrirConfig()
        Return p
    End Function

    ' Fecha as configurações e instala o item selecionado, o único que resta: com Remover, o
    ' programa então termina.
    Private Sub InstalarOUnico(ByVal p As Process, ByVal rastroEsperado As String)
        FecharConfig()
        Teclas("alt+i")
        Assert.Equal(0, Fim(p))
        Assert.True(Esperar(Function() Rastro().Length = 1))
        Assert.Equal({rastroEsperado}, Rastro())
    End Sub

    <Fact>
    Public Sub Modo_simples_salva_o_parametro_com_um_clique_e_roda_o_unico_programa()
        Dim p As Process = ConfigNoModoSimples("prog1", "")
        ' Lista, Nome, Local e então Parâmetro; o clique em Salvar leva o foco ao botão.
        Teclas("Right", "Tab", "Tab", "Tab", "Tab")
        Digitar("-x")
        Salvar(clicando:=True)
        Assert.Equal({"-x"}, Sql("select Parametro from Aplicativos"))
        ' A janela principal, atualizada com um só item, o deixa selecionado para Instalar.
        InstalarOUnico(p, "prog1:-x")
    End Sub

    <Fact>
    Public Sub Modo_simples_Remover_nas_configuracoes_seleciona_o_seguinte_na_janela()
        Dim p As Process = ConfigNoModoSimples("prog1", "", "prog2", "")
        ' Sai prog1, o selecionado também na janela principal.
        Teclas("Right", "alt+r")
        Assert.True(Janela("^Yes$"))
        Teclas("Return")
        Assert.True(SemJanela("^Yes$"))
        Assert.True(Voltar(Configuracoes))
        InstalarOUnico(p, "prog2:")
    End Sub

    <Fact>
    Public Sub Subpasta_marcada_sem_salvar_e_lista_sem_selecao()
        Jaws("2020", "ptb")
        Dim area As String = Path.Combine(Casa, "Desktop")
        Directory.CreateDirectory(area)
        Programa(area, "novo1")
        Preparar("prog1", "")
        Dim p As Process = Abrir()
        AbrirConfig()
        ' Subpasta marcada e não salva: Salvar fica ligado.
        Teclas("Tab", "Tab", "Tab", "Tab", "Tab", "Tab", "Tab", "space")
        Teclas("shift+Tab", "shift+Tab", "shift+Tab", "shift+Tab", "shift+Tab", "shift+Tab", "shift+Tab", "Right")
        ' Um clique abaixo dos itens (a lista fica à esquerda de Novo) tira a seleção; uma tecla
        ' na lista, sem item selecionado, não derruba o programa.
        Clicar("^&Novo$", -100, 75)
        Assert.True(Janela(Configuracoes))
        Teclas("Down")
        ' Novo copia para a pasta que está salva: ao lado do exe.
        Teclas("alt+n")
        Assert.True(Janela("^Selecione um ou mais"))
        Digitar("novo1.exe")
        Teclas("Return")
        Assert.True(Esperar(Function() Sql("select * from Aplicativos").Count = 2))
        Assert.Equal({"novo1.exe"}, Sql("select Path from Aplicativos where Nome = ?", "novo1"))
        Assert.True(File.Exists(Path.Combine(Pasta, "novo1.exe")))
        Assert.Equal({"0"}, Sql("select Pasta from Config"))
        Assert.False(p.HasExited)
    End Sub

    <Fact>
    Public Sub Fechar_depois_de_editar_pergunta_e_Cancelar_nao_salva()
        Jaws("2020", "ptb")
        Dim p As Process = Abrir()
        AbrirConfig()
        Teclas("Tab")
        Digitar("Outro")
        Teclas("alt+f")
        Assert.True(Janela("^Yes$"))
        Teclas("Escape")
        Assert.True(SemJanela(Configuracoes))
        Assert.Equal({"Instalador de aplicativos"}, Sql("select Titulo from Config"))
        Assert.True(Voltar(Principal))
        Teclas("alt+s")
        Assert.Equal(0, Fim(p))
    End Sub

End Class
