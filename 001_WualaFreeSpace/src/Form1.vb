' Runs as a hidden, one-shot program that finds a ready network drive whose volume label contains
' Wuala and writes its letter, label, total size and free space to InfoWuala.txt beside the
' executable. The load handler does all the work, uses RetornaValor to turn byte counts into
' scaled text, then ends the process.
Imports System.IO


Public Class Form1

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Visible = False

        ' Any other command line ends the program before any drive is read or any file is written.
        If Command() <> "user@mail.example2505" Then End

        Dim l_TamanhoDisco As Double = 0
        Dim l_LetraDisco As String = String.Empty
        Dim l_VolumeLabel As String = String.Empty
        Dim l_DiscoDisponivel As Double = 0
        Dim l_Texto As String = String.Empty

        For Each drive As IO.DriveInfo In My.Computer.FileSystem.Drives

            ' If several drives match, the last one enumerated wins, because each match overwrites
            ' the earlier values.
            If drive.DriveType = IO.DriveType.Network AndAlso drive.IsReady Then
                If drive.VolumeLabel.Contains("Wuala") = True Then
                    l_LetraDisco = drive.Name.Replace(":\", String.Empty)
                    l_VolumeLabel = drive.VolumeLabel
                    l_DiscoDisponivel = drive.AvailableFreeSpace + 1
                    ' Adding one keeps a matched drive's size above zero, so the check below can
                    ' treat zero as no drive found.
                    l_TamanhoDisco = drive.TotalSize + 1
                End If
            End If
        Next

        If l_TamanhoDisco = 0 Then
            l_Texto = "Não foi possível obter as informações do disco do wuala"
        Else
            l_Texto = String.Format("Letra da unidade: {0}. {1}Nome do volume: {2}.{3}Tamanho total: {4}.{5}Total disponível: {6}", l_LetraDisco, vbLf, l_VolumeLabel, vbLf, RetornaValor(l_TamanhoDisco), vbLf, RetornaValor(l_DiscoDisponivel))
        End If

        'Apaga o arquivo se existir
        If File.Exists(Application.StartupPath & "\InfoWuala.txt") Then
            ' The writer below opens in append mode, so without this delete the new text would
            ' follow the old.
            File.Delete(Application.StartupPath & "\InfoWuala.txt")
        End If

        'Grava as informações no TXT
        l_Texto = l_Texto.Replace(vbLf, vbCrLf)

        Dim l_Arquivo As New StreamWriter(Application.StartupPath & "\InfoWuala.txt", True, System.Text.Encoding.Default)
        l_Arquivo.Write(l_Texto)
        l_Arquivo.Close()

        End
    End Sub

    Private Function RetornaValor(ByVal valor As Double) As String
        Dim casasDecimais As Byte

        ' Each division by 1024 moves up one unit; for example 1536 becomes 1.5 after one step,
        ' giving 1.5 KB.
        While valor >= 1024
            valor /= 1024
            casasDecimais += CByte(1)
        End While

        Dim TipoByte As String

        Select Case casasDecimais
            Case 0
                TipoByte = "Bytes"
            Case 1
                TipoByte = "KB"
            Case 2
                TipoByte = "MB"
            Case 3
                TipoByte = "gB"
            Case 4
                TipoByte = "TB"
            Case 5
                TipoByte = "PetaBytes"
            Case Else
                TipoByte = "bytes"
        End Select

        valor = Math.Round(valor, 2)

        Return valor.ToString & " " & TipoByte
    End Function
End Class
