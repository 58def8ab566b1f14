Imports Microsoft.VisualBasic
Imports System
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' Module members are shared by the whole program, so every form sees the same connection, file
''' path and list.
''' </summary>
Module ralmerelModulo1

    Public conn As OleDbConnection
    Public arquivoIni As String
    Public PastaAplicativos As String
    '
    Public chk, chkP As Boolean ' use true para ativar as caixas de verificação
    '
    'A seguir, as chaves do arquivo de inicialização
    '
    'Nome da seção do arquivo de inicialização onde as chaves são procuradas e gravadas
    Public Const SecaoConfig As String = "Configurações"

    'Use este sempre o mesmo nome como seção para aplicativos
    Public Const secaoAplicativos As String = "Aplicativos"

    ' Nome da chave para o total de aplicativos
    Public Const hKeyTotal As String = "Total de aplicativos"

    'Nome da chave para o texto LabelInfo
    Public Const hKeyLabelInfo As String = "Texto de rótulo da lista"

    'Nome da chave para o título da janela
    Public Const hKeyTitulo As String = "Título da janela"

    'Nome da chave para o texto do botão de ação principal
    Public Const hKeyBotao As String = "Texto botão principal"

    'Nome da chave para a mensagem final
    Public Const hKeyMsgFinal As String = "Mensagem final"

    'Nome da chave para exibição de caixas de verificação
    Public Const hKeyChk As String = "Com caixas de verificação"

    ' Nome da chave que indica que o arquivo deve ser removido depois de ser executado
    Public Const hKeyRemoverDepoisDeExecutar As String = "Remover depois da execução"
    ' =========================
    ' Função para ler texto de arquivo de inicialização
    Declare Auto Function GetPrivateProfileString Lib "Kernel32" _
    (ByVal lpAppName As String, _
ByVal lpKeyName As String, ByVal lpDefault As String, _
ByVal lpReturnedString As StringBuilder, _
ByVal nSize As Integer, ByVal lpFileName As String) As Integer


    ' Função para gravar texto em arquivo de inicialização
   Declare Function WritePrivateProfileString Lib "kernel32" _
Alias "WritePrivateProfileStringA" _
(ByVal lpApplicationName As String, _
ByVal lpKeyName As String, _
ByVal lpString As String, _
ByVal lpFileName As String) As Integer
    ' =========================
    '
    ' Ler texto do arquivo de inicialização.
    '
    Public Function ReadIni(ByVal file_name As String, _
        ByVal section_name As String, _
        ByVal key_name As String, _
        ByVal default_value As String) _
    As String


        ' The buffer holds 500 characters including the terminating null, so longer values come
        ' back cut to 499. A missing key or section yields default_value.
        Dim return_value As New StringBuilder(500)
        GetPrivateProfileString(section_name, _
            key_name, default_value, return_value, 500, file_name)
        ' The API's return code is ignored, so callers cannot tell a missing key that returned the
        ' default from a stored value.
        ReadIni = return_value.ToString

    End Function
    '
    ' Função para gravar texto em arquivo de inicialização
    '
    Public Function WriteINI(ByVal Secao As String, ByVal Entrada As String, ByVal Texto As String, ByVal Arquivo As String) As Integer

        ' The API result is not checked. This function returns 1 even when the write fails.
        WritePrivateProfileString(Secao, Entrada, Texto, Arquivo)
        WriteINI = 1

    End Function
    '
    '
    ' Função para remover uma entrada em arquivo de inicialização
    '
    ' Chamadas de função para remover
    '
    ' Chamada para remover uma chave
    '
    ' RemoveIniKey( Seção, Chave, Arquivo)
    '
    ' Chamado para remover uma seção
    '
    ' RemoveIniSection( Seção, Arquivo)
    '
    ' Funções que realmente fazem o trabalho
    '
    Public Sub RemoveIniKey(ByVal SectionName As String, ByVal keyName As String, ByVal iniFile As String)

        Dim nl As String = Nothing

        ' Passing Nothing as the value makes Windows delete the key instead of writing an empty
        ' string.
        WritePrivateProfileString(SectionName, keyName, nl, iniFile)

    End Sub
    '
    Public Sub RemoveIniSection(ByVal SectionName As String, ByVal iniFile As String)

        ' A Nothing key name makes Windows delete the whole section with all its keys.
        Dim nl As String = Nothing
        Dim nl2 As String = Nothing
        ' Remove a seção

        WritePrivateProfileString(SectionName, nl, nl2, iniFile)

    End Sub


    ' =================================

    ' Captura retornos de erro MCI.
    Public Declare Function mciGetErrorString Lib "winmm.dll" Alias "mciGetErrorStringA" (ByVal dwError As Integer, ByVal lpstrBuffer As String, ByVal uLength As Integer) As Integer

    ''' <summary>
    ''' The list is non-generic, so items come back as Object and need a cast.
    ''' </summary>
    Public lista As New ArrayList()

End Module
