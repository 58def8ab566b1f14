' Stand-in do WMI para o moniker "winmgmts:" (o GetObject do Mono não cria objetos COM):
' compilado no programa, este GetObject é achado antes do de Microsoft.VisualBasic.
' ExecQuery lista os processos reais desta máquina como Win32_Process.
Module Wmi

    Public Function GetObject(ByVal PathName As String) As Object
        If Not PathName.ToLower.StartsWith("winmgmts:") Then Throw New ArgumentException("Moniker não suportado: " & PathName)
        Return New ServicoWmi
    End Function

    Public Class ServicoWmi
        ' Só há a consulta "Select * from Win32_Process".
        Public Function ExecQuery(ByVal consulta As String) As List(Of ProcessoWmi)
            Dim processos As New List(Of ProcessoWmi)
            For Each p As Process In Process.GetProcesses()
                Try
                    Dim exe As String = p.MainModule.FileName
                    processos.Add(New ProcessoWmi With {.Name = IO.Path.GetFileName(exe), .ExecutablePath = exe.Replace("/", "\")})
                Catch ex As Exception
                    ' Processo sem executável legível (do núcleo, ou já terminado).
                End Try
            Next
            Return processos
        End Function
    End Class

    Public Class ProcessoWmi
        Public Property Name As String
        Public Property ExecutablePath As String
    End Class

End Module
