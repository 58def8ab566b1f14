Imports System.IO
Imports Xunit

''' <summary>002: o exe renomeado como a pasta de scripts ao lado instala a pasta nas
''' configurações do JAWS stand-in (ApplicationData é Casa).</summary>
Public Class IScripts
    Inherits Teste

    Private ReadOnly exe As String = Copiar("002_iScripts", "iScripts", "SCRIPTS TESTE")
    Private ReadOnly scripts As String = Path.Combine(Pasta, "SCRIPTS TESTE")

    Public Sub New()
        ' Each file has a different extension, one in a subfolder, and distinct contents, so the
        ' checks prove the whole tree was copied and each file landed in its place.
        Directory.CreateDirectory(Path.Combine(scripts, "sub"))
        File.WriteAllText(Path.Combine(scripts, "a.jss"), "a")
        File.WriteAllText(Path.Combine(scripts, "b.jsb"), "b")
        File.WriteAllText(Path.Combine(scripts, "sub", "c.jkm"), "c")
    End Sub

    ''' <summary>
    ''' Casa is HOME for the started exe, so installs land in this test folder. Version 2020 matches
    ''' the argument given to the exe and to Jaws.
    ''' </summary>
    Private Function Destino(ByVal idioma As String) As String
        Return Path.Combine(Casa, "Freedom Scientific", "Jaws", "2020", "settings", idioma)
    End Function

    <Fact>
    Public Sub Instala_em_ptb_e_a_segunda_vez_substitui()
        Jaws("2020", "ptb")
        Assert.Equal(0, Fim(IniciarExe(exe, "2020")))
        Assert.Equal("a", File.ReadAllText(Path.Combine(Destino("ptb"), "a.jss")))
        Assert.Equal("b", File.ReadAllText(Path.Combine(Destino("ptb"), "b.jsb")))
        Assert.Equal("c", File.ReadAllText(Path.Combine(Destino("ptb"), "sub", "c.jkm")))

        ' Changing a.jss and running again shows that existing files are replaced, not skipped.
        File.WriteAllText(Path.Combine(scripts, "a.jss"), "novo")
        Assert.Equal(0, Fim(IniciarExe(exe, "2020")))
        Assert.Equal("novo", File.ReadAllText(Path.Combine(Destino("ptb"), "a.jss")))
    End Sub

    <Fact>
    Public Sub Com_ptg_e_enu_instala_em_ptg()
        ' With ptg and enu both configured, only ptg gets the files and no enu folder is created.
        Jaws("2020", "ptg", "enu")
        Assert.Equal(0, Fim(IniciarExe(exe, "2020")))
        Assert.True(File.Exists(Path.Combine(Destino("ptg"), "a.jss")))
        Assert.False(Directory.Exists(Destino("enu")))
    End Sub

    <Fact>
    Public Sub Sem_argumento_nada_e_copiado()
        Jaws("2020", "ptb")
        ' An empty argument still exits with 0, but nothing is installed.
        Assert.Equal(0, Fim(IniciarExe(exe, "")))
        Assert.False(Directory.Exists(Path.Combine(Casa, "Freedom Scientific")))
    End Sub

    <Fact>
    Public Sub Sem_idioma_avisa_e_encerra_o_pacotinhoscripts()
        Jaws("2020")
        ' Um programa nativo chamado pacotinhoscripts (o jfw stand-in com outro nome).
        Dim outro As String = Path.Combine(PastaNova(), "pacotinhoscripts")
        File.Copy(Path.Combine(Raiz, "stubs", "bin", "jfw.exe"), outro)
        ' Iniciar runs this copy directly, without mono, so it must be executable.
        Executar("chmod", "+x", outro)
        Dim pacotinho = Iniciar(outro, "")
        Dim p = IniciarExe(exe, "2020")

        Assert.True(Janela("^Instalador de Scripts para o Jaws$"))
        ' The other process must still be running while the warning is shown; it has to end within
        ' five seconds after Return.
        Assert.False(pacotinho.HasExited)
        Teclas("Return")
        Assert.Equal(0, Fim(p))
        Assert.True(pacotinho.WaitForExit(5000))
        Assert.False(Directory.Exists(Path.Combine(Casa, "Freedom Scientific")))
    End Sub

    <Fact>
    Public Sub Sem_a_pasta_de_scripts_mostra_o_erro()
        Jaws("2020", "ptb")
        ' Without the scripts folder, the exe shows an error titled with its own name.
        Directory.Delete(scripts, True)
        Dim p = IniciarExe(exe, "2020")

        Assert.True(Janela("^Instalador Scripts SCRIPTS TESTE$"))
        Teclas("Return")
        Assert.Equal(0, Fim(p))
    End Sub

End Class
