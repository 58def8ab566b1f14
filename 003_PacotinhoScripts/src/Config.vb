' Edits the installer's settings held in two OleDb tables: Config holds the window title, list
' label, button text, final message and three "1"/"0" flags, and Aplicativos holds one row per
' application. The general tab and the applications tab share one form, and each tab's layout
' routine moves the controls onto its page. Change checks (mudouGeral, MudouAplicativos) turn the
' Save button on and off, and saving writes through the shared conn field, then copies the new
' values onto Form1's controls. The shared list lista holds one "name|path[|param]" string per
' application, and its order must match the order of lvApp items and of Form1.lv1 items. Adding an
' application copies its .exe next to the program or into the Aplicativos subfolder, and changing
' the folder option moves the files that already exist.
Option Explicit On

Imports System.Data.OleDb
Imports System.IO

Public Class Config

#Region "Métodos de manipulação de aplicativos"
    ''' <summary>
    ''' Builds and fills the general tab first. The column is then sized to lvApp's current width.
    ''' CarregaAplicativos sets btnOk.Enabled again from both change checks, so the False set here
    ''' is only the starting value.
    ''' </summary>
    Private Sub Config_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Form1.Text & " - Configurações"
        btnOk.Enabled = False
        carregaGeral()
        ' Filling the text boxes raises their TextChanged handlers, which call mudouGeral while
        ' the values are being loaded.
        PreencheGeral()
        With lvApp
            .Columns.Add("Aplicativos", _
            .Width, _
            HorizontalAlignment.Center)
        End With
        CarregaAplicativos()
    End Sub

    Private Sub btnCancelar_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If btnOk.Enabled Then
            If MessageBox.Show("Deseja salvar as alterações feitas antes de sair das configurações?", Form1.Text, _
                                    MessageBoxButtons.YesNoCancel, _
                                    MessageBoxIcon.Question, _
                                    MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                btnOk.PerformClick()
            End If
        End If

        Me.Close()
        Me.Dispose()


    End Sub

    ''' <summary>
    ''' Removes entry item everywhere it lives. The copied file is deleted using the path part of
    ''' the entry, the list entry is removed, the Aplicativos row is deleted by name, and the item
    ''' at the same index is removed from Form1.lv1. That last step relies on lv1 having the same
    ''' order as lista.
    ''' </summary>
    Private Sub atualizaLista(ByVal item As Integer)
        Dim aps As String = lista.Item(item)
        Dim total As Integer = lista.Count
        ' Paths are relative to the program folder: an entry "setup|Aplicativos\setup.exe"
        ' resolves to StartupPath\Aplicativos\setup.exe.
        Dim appResult As String = Application.StartupPath & "\" & aps.Split("|")(1)
        If File.Exists(appResult) Then
            File.Delete(appResult)
        End If
        lista.RemoveAt(item)
        Call removerRegistro(aps.Split("|")(0))
        lista.Sort()
        Form1.lv1.Items.Item(item).Remove()
        HabilitaCaixasTextos(lista.Count)

        If lista.Count() = 0 Then
            btnRemover.Enabled = False
            Form1.btnInstalar.Enabled = False
            lvApp.Items.Clear()
            BtnNovo.Focus()
        Else
            ' Keeps the selection next to the removed entry. With three entries, removing index 2
            ' leaves two, so item is clamped to 1 and the new last entry is selected.
            If item > lista.Count - 1 Then
                item = lista.Count - 1
            End If

            ' atualizaLv rebuilds lvApp from lista and selects the neighbour by name, which in
            ' turn drives the text boxes.
            Call atualizaLv(lista.Item(item).ToString.Split("|")(0))
            ' Form1 selects the same entry if its selected item was the one removed.
            If Form1.lv1.SelectedItems.Count = 0 Then Form1.lv1.Items(item).Selected = True
            Form1.btnInstalar.Enabled = True
            Call atualizaDadosAplicativos()

        End If


    End Sub

    ''' <summary>
    ''' Loads the selected entry into the name, path and parameter boxes. lvApp is always rebuilt
    ''' from lista, so the selected index of the list view is also the index into lista. When
    ''' nothing is selected, SelectedIndices(0) throws and the empty Catch leaves the three boxes
    ''' cleared.
    ''' </summary>
    Private Sub atualizaDadosAplicativos()
        Try
            txtNome.Clear()
            txtPath.Clear()
            txtParam.Clear()
            Dim Item As Integer = lvApp.SelectedIndices(0)

            If Item < 0 Then
                Item = 0
            End If
            ' Sorting before indexing keeps lista in the same order that atualizaLv used to build
            ' lvApp.
            Call lista.Sort()
            Dim resultado As String = lista.Item(Item)
            Dim colecao As String() = resultado.Split("|")
            txtNome.Text = colecao(0)
            txtPath.Text = colecao(1)
            ' Entries saved without a parameter have only two parts, so txtParam stays empty for
            ' them.
            If colecao.Length > 2 Then
                txtParam.Text = colecao(2)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Places the general-tab controls on TabPage1 with a fixed tab order from 0 to 10. Clearing
    ''' both pages only detaches controls; each page's layout routine adds them back when its tab is
    ''' shown.
    ''' </summary>
    Private Sub carregaGeral()
        btnOk.Text = "&Salvar"
        TabPage1.Controls.Clear()
        TabPage2.Controls.Clear()

        TabPage1.Controls.Add(lblTitulo)
        lblTitulo.TabIndex = 0
        TabPage1.Controls.Add(txtTitulo)
        txtTitulo.TabIndex = 1
        TabPage1.Controls.Add(lblRotulo)
        lblRotulo.TabIndex = 2
        TabPage1.Controls.Add(txtRotulo)
        txtRotulo.TabIndex = 3
        TabPage1.Controls.Add(lblNomeBotao)
        lblNomeBotao.TabIndex = 4
        TabPage1.Controls.Add(txtBotao)
        txtBotao.TabIndex = 5
        TabPage1.Controls.Add(lblMsgFinal)
        lblMsgFinal.TabIndex = 6
        TabPage1.Controls.Add(txtMsgFinal)
        txtMsgFinal.TabIndex = 7
        TabPage1.Controls.Add(chkCaixas)
        chkCaixas.TabIndex = 8
        TabPage1.Controls.Add(chkRemover)
        chkRemover.TabIndex = 9
        TabPage1.Controls.Add(chkPasta)
        chkPasta.TabIndex = 10

        ' Layout is fixed in pixels: everything sits at x 30, title label and box at y 30 and 60,
        ' and the later rows are spaced 20 to 40 px apart, down to the folder checkbox at y 310.
        lblTitulo.Left = 30
        lblTitulo.Top = 30
        txtTitulo.Left = 30
        txtTitulo.Top = 60
        txtTitulo.Width = 300

        lblRotulo.Top = 90
        txtRotulo.Top = 110
        txtRotulo.Width = 300
        lblNomeBotao.Top = 140
        txtBotao.Top = 160
        txtBotao.Width = 300
        lblMsgFinal.Top = 190
        txtMsgFinal.Top = 210
        txtMsgFinal.Width = 300
        chkCaixas.Top = 250
        chkRemover.Top = 280
        chkPasta.Top = 310
        

        lblRotulo.Left = 30
        txtRotulo.Left = 30
        lblNomeBotao.Left = 30
        txtBotao.Left = 30
        lblMsgFinal.Left = 30
        txtMsgFinal.Left = 30
        chkCaixas.Left = 30
        chkRemover.Left = 30
        chkPasta.Left = 30

    End Sub

    ''' <summary>
    ''' Places the application controls on TabPage2 and puts Save and Cancel at y 400 on the form.
    ''' Save's state is worked out again here because this routine runs on load and on every switch
    ''' to this tab.
    ''' </summary>
    Private Sub CarregaAplicativos()

        btnOk.Text = "&Salvar"

        ' Or is not short-circuiting, so both checks are always evaluated.
        btnOk.Enabled = MudouAplicativos() Or mudouGeral()

        TabPage2.Controls.Clear()

        TabPage2.Controls.Add(lblLista)
        TabPage2.Controls.Add(lvApp)
        TabPage2.Controls.Add(lblNome)
        TabPage2.Controls.Add(txtNome)
        TabPage2.Controls.Add(lblPath)
        TabPage2.Controls.Add(txtPath)
        TabPage2.Controls.Add(lblParam)
        TabPage2.Controls.Add(txtParam)
        TabPage2.Controls.Add(BtnNovo)
        TabPage2.Controls.Add(btnRemover)

        lblLista.Left = 20
        lblLista.Top = 20

        lvApp.Left = 20
        lvApp.Top = 40
        BtnNovo.Top = 45
        btnRemover.Top = 70
        BtnNovo.Left = 250
        btnRemover.Left = 250
        lvApp.Height = 100
        lvApp.Width = 200

        lblNome.Left = 20
        lblPath.Left = 20
        lblParam.Left = 20

        lblNome.Top = 150
        txtNome.Top = 150
        txtNome.Left = 150
        txtNome.Width = 200

        lblPath.Top = 180
        txtPath.Top = 180
        txtPath.Left = 150
        txtPath.Width = 200
        lblParam.Top = 210
        txtParam.Top = 210
        txtParam.Left = 150
        txtParam.Width = 200

        txtPath.Width = 200
        txtNome.Width = 200


        btnOk.Top = 400
        btnOk.Left = 100
        btnCancelar.Left = 300
        btnCancelar.Top = 400


    End Sub

    ''' <summary>
    ''' Compares each general control with the stored value: indices 0 to 3 are the texts and 4 to 6
    ''' are flags stored as "1". The result is True only when at least one value differs and title,
    ''' label and button text are all non-empty; the final message may be blank. For example,
    ''' clearing the title makes it differ from the stored value but still returns False.
    ''' </summary>
    Private Function mudouGeral() As Boolean
        Dim caixas As Boolean = Form1.RetornaDadoConfig(4) = "1"
        Dim remover As Boolean = Form1.RetornaDadoConfig(5) = "1"
        Dim opcionalPasta As Boolean = Form1.RetornaDadoConfig(6) = "1"
        Dim Titulo As String = Form1.RetornaDadoConfig(0)
        Dim rotulo As String = Form1.RetornaDadoConfig(1)
        Dim nomeBotao As String = Form1.RetornaDadoConfig(2)
        Dim msgFinal As String = Form1.RetornaDadoConfig(3)

        Dim resultado As Boolean = (txtTitulo.Text <> Titulo) Or (txtRotulo.Text <> rotulo) Or
                                   (txtBotao.Text <> nomeBotao) Or (txtMsgFinal.Text <> msgFinal) Or _
                                   (chkCaixas.Checked <> caixas) Or (chkRemover.Checked <> remover) _
                                   Or (opcionalPasta <> chkPasta.Checked)

        Return resultado And (txtTitulo.Text <> String.Empty) And (txtRotulo.Text <> String.Empty) _
        And (txtBotao.Text <> String.Empty)
    End Function

    ''' <summary>
    ''' Compares only name and parameter with the selected lista entry; the path is never compared,
    ''' so editing txtPath alone never enables Save.
    ''' </summary>
    Private Function MudouAplicativos() As Boolean

        ' A change counts only while a TextBox or a button has focus (Save, Close and New read it
        ' after a click). Filling the fields from the list while the list has focus therefore never
        ' enables Save.
        If lvApp.SelectedItems.Count = 0 Or Not (TypeOf Me.ActiveControl Is TextBox Or TypeOf Me.ActiveControl Is Button) Then
            Return False
        Else
            Dim item = lvApp.SelectedIndices(0)
            Dim conteudo As String = lista.Item(item)
            Dim colecao As String() = conteudo.Split("|")
            Dim nome As String = colecao(0)
            Dim param As String = String.Empty
            If colecao.Length > 2 Then
                param = colecao(2)
            End If
            ' The change must differ in name or parameter, and at least one of the two boxes must
            ' be non-empty. For the entry "setup|setup.exe", typing the name "setup2" gives True,
            ' while clearing both boxes gives False.
            Dim resultado As Boolean = (txtNome.Text <> nome Or txtParam.Text <> param) And _
                                        (txtNome.Text <> String.Empty Or txtParam.Text <> String.Empty)
            Return resultado
        End If
    End Function

    Private Sub txtTitulo_TextChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        btnOk.Enabled = mudouGeral()
    End Sub

    Private Sub txtRotulo_TextChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        btnOk.Enabled = mudouGeral()
    End Sub

    Private Sub txtBotao_TextChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        btnOk.Enabled = mudouGeral()
    End Sub

    Private Sub txtMsgFinal_TextChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        btnOk.Enabled = mudouGeral()
    End Sub

    Private Sub chkCaixas_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        btnOk.Enabled = mudouGeral()
    End Sub

    Private Sub chkRemover_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        btnOk.Enabled = mudouGeral()
    End Sub

    ''' <summary>
    ''' Writes the general settings and applies them at once. The Config row is read to learn its
    ''' current title, which is the key used by AlterarGeral, and its current folder flag. The
    ''' checkboxes are turned into "1"/"0", the row is updated, and the new values are pushed to
    ''' Form1 and to the shared fields. When the folder flag changes and Form1 lists applications,
    ''' the existing files are moved.
    ''' </summary>
    Private Sub SalvaGeral()
        Dim chave As String = String.Empty
        Dim checagem As String
        Dim remocao As String
        Dim opPasta As String
        Dim trocaArquivos As Boolean = False
        Dim pastaAtual As String = String.Empty

        conn = Form1.criarConexao(arquivoIni)

        conn.Open()
        Dim cmd As OleDbCommand = conn.CreateCommand
        cmd.CommandText = "Select * from Config"
        Dim rs As OleDbDataReader
        rs = cmd.ExecuteReader

        While rs.Read()
            ' With several rows, the last row read wins; its title becomes the WHERE value of the
            ' update.
            chave = CType(rs.Item(0), String)
            pastaAtual = CType(rs(6), String)
        End While

        If chkCaixas.Checked Then
            checagem = "1"
        Else
            checagem = "0"
        End If

        If chkRemover.Checked Then
            remocao = "1"
        Else
            remocao = "0"
        End If

        opPasta = "0"
        If chkPasta.Checked Then
            opPasta = "1"
        End If

        Call AlterarGeral(chave, txtTitulo.Text, txtRotulo.Text, _
              txtBotao.Text, txtMsgFinal.Text, checagem, remocao, opPasta)


        conn.Close()

        ' Compares strings: a stored "0" with the box now checked gives "1" <> "0", so the files
        ' are moved into the subfolder.
        trocaArquivos = opPasta <> pastaAtual

        Form1.Text = txtTitulo.Text
        Form1.lv1.CheckBoxes = chkCaixas.Checked
        chk = chkCaixas.Checked
        ' A non-empty PastaAplicativos is what BtnNovo_Click reads to copy new files into the
        ' subfolder.
        If chkPasta.Checked Then
            PastaAplicativos = "Aplicativos"
            If Not (Directory.Exists(Application.StartupPath & "\" & PastaAplicativos)) Then
                Directory.CreateDirectory(Application.StartupPath & "\" & PastaAplicativos)
            End If
        Else
            PastaAplicativos = String.Empty
        End If
        Form1.btnInstalar.Text = txtBotao.Text
        Form1.lbLista.Text = txtRotulo.Text
        ' In checkbox mode the install button starts disabled; otherwise it needs a selection in
        ' Form1's list.
        Form1.btnInstalar.Enabled = Not (chkCaixas.Checked) And Form1.lv1.SelectedItems.Count > 0

        If trocaArquivos And Form1.lv1.Items.Count > 0 Then
            trocarArquivos(chkPasta.Checked)
        End If
    End Sub

    ''' <summary>
    ''' Saves the edited entry at index item. It rebuilds the "name|path[|param]" string, keeping
    ''' the path shown in txtPath, replaces the lista entry at the same index and renames the lvApp
    ''' item. The database row is updated by its old name. lvApp is then rebuilt with the new name
    ''' selected, and Form1 refreshes.
    ''' </summary>
    Private Sub SalvaAplicativos(ByVal item As Integer)
        ' Captured before the rename, because AlterarAplicativos finds the row by this old name.
        Dim antigo As String = lvApp.Items(item).Text
        Dim result As String = txtNome.Text & "|" & _
            txtPath.Text
        If txtParam.Text <> String.Empty Then
            result += "|" & txtParam.Text
        End If

        If lvApp.Items(item).Text <> txtNome.Text Then
            lvApp.Items(item).Text = txtNome.Text
        End If

        lista.Item(item) = result
        conn = Form1.criarConexao(arquivoIni)

        conn.Open()
        Call AlterarAplicativos(antigo, txtNome.Text, txtParam.Text)
        conn.Close()

        atualizaLv(txtNome.Text)
        
        Form1.Atualiza()
    End Sub

    Private Sub txtNome_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If TypeOf Me.ActiveControl Is TextBox Then
            btnOk.Enabled = MudouAplicativos()
        End If
    End Sub

    Private Sub txtParam_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If TypeOf Me.ActiveControl Is TextBox Then
            btnOk.Enabled = MudouAplicativos()
        End If
    End Sub

    ''' <summary>
    ''' Saving happens only when Save is enabled and the answer is Yes. The No and Cancel answers
    ''' both fall through and close the form without saving.
    ''' </summary>
    Private Sub btnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        If btnOk.Enabled Then
            If MessageBox.Show("Deseja salvar as alterações feitas antes de sair das configurações?", Form1.Text, _
                                    MessageBoxButtons.YesNoCancel, _
                                    MessageBoxIcon.Question, _
                                    MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                ' The Cancel button is the active control during its click, so MudouAplicativos
                ' still compares the boxes here instead of returning False.
                If MudouAplicativos() Then
                    SalvaAplicativos(lvApp.SelectedIndices(0))
                End If

                If mudouGeral() Then
                    SalvaGeral()
                End If
                
            End If
        End If
        Me.Close()
        Me.Dispose()

    End Sub


    ''' <summary>
    ''' Switching tabs rebuilds that tab's layout. On the applications tab, lvApp is refilled from
    ''' lista, the first entry is shown in the boxes and item 0 is selected. With an empty list,
    ''' Remove and Save are disabled instead. Either way, the text boxes are enabled only while
    ''' entries exist.
    ''' </summary>
    Private Sub TabConfig_SelectedIndexChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabConfig.SelectedIndexChanged

        Dim Tab As TabControl = CType(sender, TabControl)

        If Tab.SelectedIndex = 0 Then ' configuração
            TabPage2.Controls.Clear()
            carregaGeral()
        ElseIf Tab.SelectedIndex = 1 Then 'aplicativos
            TabPage1.Controls.Clear()
            CarregaAplicativos()
            Dim total = lista.Count
            If total > 0 Then
                lvApp.Items.Clear()
                Dim app As ListViewItem
                Dim conteudo As String
                For i As Integer = 0 To total - 1
                    app = New ListViewItem
                    conteudo = lista.Item(i)
                    Dim colecao As String() = conteudo.Split("|")
                    app.Text = colecao(0)
                    lvApp.Items.Add(app)
                    If i = 0 Then
                        txtNome.Text = colecao(0)
                        txtPath.Text = colecao(1)
                        If colecao.Length > 2 Then
                            txtParam.Text = colecao(2)
                            End If
                    End If
                Next
                ' Selecting item 0 raises lvApp_SelectedIndexChanged, which loads the same entry
                ' again through atualizaDadosAplicativos.
                lvApp.Items(0).Focused = True
                lvApp.Items(0).Selected = True
                atualizaDadosAplicativos()
            Else
                btnRemover.Enabled = False
                btnOk.Enabled = False
            End If

        End If
        HabilitaCaixasTextos(lista.Count)
    End Sub

    ''' <summary>
    ''' Removal needs a selected item and a Yes answer. Without a selection nothing is removed, but
    ''' the box state is still refreshed.
    ''' </summary>
    Private Sub btnRemover_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemover.Click
        If lvApp.SelectedItems.Count > 0 Then
            Dim item As Integer = lvApp.SelectedIndices(0)
            If MessageBox.Show("Tem certeza que deseja remover " & lvApp.Items(item).Text, _
                              Form1.Text, _
                              MessageBoxButtons.YesNo, _
                              MessageBoxIcon.Question) = DialogResult.Yes Then
                atualizaLista(item)
            End If
            

        End If
        HabilitaCaixasTextos(lista.Count)
    End Sub

    ''' <summary>
    ''' Saves the general settings first, then the selected application. The success message is
    ''' shown whether or not either check found changes. Focus then moves back to the tab's main
    ''' control.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        If mudouGeral() Then
            SalvaGeral()
        End If
        If MudouAplicativos() Then
            ' MudouAplicativos returns True only when an item is selected, so index 0 exists here.
            SalvaAplicativos(lvApp.SelectedIndices(0))
        End If
        MessageBox.Show("Configurações salvas com êxito.", Form1.Text, _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Information)

        ' Save stays off until a change check is run again by an edit, because MudouAplicativos
        ' returns False while the list view has focus.
        btnOk.Enabled = False

        If TabConfig.SelectedIndex = 1 Then
            lvApp.Focus()
        Else
            txtTitulo.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Adds applications. It first offers to save edits to the current entry, then lets the user
    ''' pick several .exe files. Each file not already present in the target folder is copied there
    ''' and added to lvApp, lista and the Aplicativos table with an empty parameter. Files that
    ''' already exist are skipped with a warning. Cancelling the dialog adds nothing.
    ''' </summary>
    Private Sub BtnNovo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNovo.Click
        VerificaMudancas()
        Dim arquivo As String
        Dim dialogo As OpenFileDialog
        Dim nome As String = String.Empty
        Dim pasta As String
        Dim caminho As String = String.Empty
        dialogo = New OpenFileDialog
        Dim inseridos As Integer
        Dim info As FileInfo
        Dim app As ListViewItem
        With dialogo
            .Title = "Selecione um ou mais aplicativos para inserir no projeto"
            .Multiselect = True
            .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
            .RestoreDirectory = True
            .Filter = "arquivos executáveis|*.exe"
            If Not (.ShowDialog() = DialogResult.OK) Then
                Exit Sub
            End If
        End With

        inseridos = 0
        pasta = String.Empty
        ' The stored path is relative, for example "Aplicativos\setup.exe" or just "setup.exe",
        ' and that relative form is what atualizaLista and trocarArquivos prefix with StartupPath.
        If PastaAplicativos <> String.Empty Then
            pasta = "Aplicativos\"
        End If

        conn = Form1.criarConexao(arquivoIni)
        conn.Open()
        For Each arquivo In dialogo.FileNames
            info = New FileInfo(arquivo)
            If Not (File.Exists(Application.StartupPath & "\" & pasta & info.Name)) Then
                info.CopyTo(Application.StartupPath & "\" & pasta & info.Name, True)
                inseridos += 1
                ' The display name is the file name with its extension text removed, so
                ' "setup.exe" becomes "setup".
                nome = info.Name.Replace(info.Extension, String.Empty)
                caminho = pasta & info.Name
                app = New ListViewItem
                ' This lvApp item is temporary; atualizaLv rebuilds the whole list from the sorted
                ' lista after the loop.
                lvApp.Items.Add(nome)
                lista.Add(nome & "|" & caminho)
                InserirAplicativo(nome, caminho, String.Empty)
            Else
                MessageBox.Show(info.Name & " já existe.", Me.Text, _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Exclamation)
            End If
        Next
        conn.Close()

        If inseridos > 0 Then
            lista.Sort()
            ' nome holds the last file inserted in this batch, so that entry ends up selected.
            atualizaLv(nome)
            HabilitaCaixasTextos(lista.Count)
            atualizaDadosAplicativos()
            Form1.Atualiza()
            btnRemover.Enabled = True
            lvApp.Focus()
        End If
    End Sub

    Private Sub txtTitulo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTitulo.TextChanged
        btnOk.Enabled = mudouGeral()
    End Sub

    Private Sub txtRotulo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRotulo.TextChanged
        btnOk.Enabled = mudouGeral()
    End Sub

    Private Sub txtBotao_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBotao.TextChanged
        btnOk.Enabled = mudouGeral()
    End Sub

    Private Sub txtMsgFinal_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMsgFinal.TextChanged
        btnOk.Enabled = mudouGeral()
    End Sub

    Private Sub chkCaixas_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCaixas.CheckedChanged
        btnOk.Enabled = mudouGeral()
    End Sub

    Private Sub chkRemover_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRemover.CheckedChanged
        btnOk.Enabled = mudouGeral()
    End Sub

    ''' <summary>
    ''' Only typing in txtNome itself re-checks; filling the box from the list while another control
    ''' has focus leaves Save unchanged.
    ''' </summary>
    Private Sub txtNome_TextChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNome.TextChanged
        If Me.ActiveControl.Name = "txtNome" Then
            btnOk.Enabled = MudouAplicativos()
        End If
    End Sub

    Private Sub txtParam_TextChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtParam.TextChanged
        btnOk.Enabled = MudouAplicativos()
    End Sub

    ''' <summary>
    ''' With no entries there is nothing to edit, so all three boxes are disabled.
    ''' </summary>
    Private Sub HabilitaCaixasTextos(ByVal TotalItens As Integer)
        txtNome.Enabled = (TotalItens > 0)
        txtParam.Enabled = (TotalItens > 0)
        txtPath.Enabled = (TotalItens > 0)
    End Sub

    ''' <summary>
    ''' Offers to keep unsaved edits of the selected entry. Answering No reloads the boxes from
    ''' lista, which discards the edits.
    ''' </summary>
    Private Sub VerificaMudancas()
        If MudouAplicativos() Then
            If MessageBox.Show("Você alterou os dados para o item atual." & vbNewLine & "Deseja gravar estas alterações?", _
                                Form1.Text, _
                                MessageBoxButtons.YesNo, _
                                MessageBoxIcon.Question) = DialogResult.Yes Then
                Call SalvaAplicativos(lvApp.SelectedIndices(0))
            Else
                atualizaDadosAplicativos()
            End If
        End If
    End Sub

    Private Sub OrdenaLista(ByVal item As String)
        If lista.Count > 0 Then
            Dim row As String
            Dim rs As String()
            For i = 0 To lista.Count - 1
                row = lista.Item(i)
                rs = row.Split("|")                
            Next
        End If
    End Sub

    ''' <summary>
    ''' Delete goes through the Remove button, so it gets the same confirmation and selection check.
    ''' </summary>
    Private Sub lvApp_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvApp.KeyDown
        If e.KeyCode = Keys.Delete Then
            btnRemover.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Runs before the list view handles a key, such as an arrow that moves the selection. Pending
    ''' edits of the still-selected entry are offered for saving while its index is still current.
    ''' </summary>
    Private Sub lvApp_PreviewKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles lvApp.PreviewKeyDown
        Dim lv As ListView = CType(sender, ListView)
        If btnOk.Enabled And lv.SelectedItems.Count > 0 Then
            If MessageBox.Show("Deseja salvar as alterações para " & lv.Items(lv.SelectedIndices(0)).Text & "?", _
                               Form1.Text, _
                               MessageBoxButtons.YesNo, _
                               MessageBoxIcon.Question, _
                               MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                SalvaAplicativos(lv.SelectedIndices(0))
                btnOk.Enabled = False
            End If
        End If
    End Sub
    Private Sub lvApp_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvApp.SelectedIndexChanged
        atualizaDadosAplicativos()
    End Sub

    ''' <summary>
    ''' Rewrites the applications section of the INI file from the sorted list: the section is
    ''' removed, the count is written under hKeyTotal, and entries are written under keys numbered
    ''' from 1. Two entries give App1 and App2.
    ''' </summary>
    Private Sub AtualizaIni()
        Call lista.Sort()
        Dim total As Integer = lista.Count
        RemoveIniSection(secaoAplicativos, arquivoIni)
        WriteINI(secaoAplicativos, hKeyTotal, total.ToString, arquivoIni)
        For i As Integer = 0 To total - 1
            WriteINI(secaoAplicativos, "App" & (i + 1).ToString, lista.Item(i), arquivoIni)
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds lvApp in lista order and selects the item found for nome. FindItemWithText matches
    ''' the first item whose text begins with nome, ignoring case, so with "setup" and "setup2"
    ''' listed, "setup" picks whichever comes first. nome must match some entry, since item.Index is
    ''' read from the result.
    ''' </summary>
    Private Sub atualizaLv(ByVal nome As String)
        lvApp.Items.Clear()
        Dim conteudo As String
        Dim app As ListViewItem

        For i As Integer = 0 To lista.Count - 1
            conteudo = lista.Item(i)
            Dim resultado As String() = conteudo.Split("|")
            app = New ListViewItem
            app.Text = resultado(0)
            lvApp.Items.Add(app)
        Next

        Dim item As New ListViewItem
        item = lvApp.FindItemWithText(nome)
        Dim id = item.Index
        lvApp.Items.Item(id).Focused = True
        lvApp.Items.Item(id).Selected = True

    End Sub

#End Region

#Region "Métodos para Interação de Aplicativos com o arquivo"
    ''' <summary>
    ''' Runs on the caller's open conn; BtnNovo_Click opens it once for the whole batch. OleDb binds
    ''' "?" placeholders by position, so the order of the AddWithValue calls must match the column
    ''' order in the query.
    ''' </summary>
    Private Sub InserirAplicativo(ByVal nome As String, _
                                  ByVal path As String, _
                                  ByVal parametro As String)

        Dim cmd As OleDbCommand = conn.CreateCommand
        Dim query As String = "Insert into Aplicativos (nome,path,parametro)" & _
        " values (?,?,?)"
        cmd.CommandText = query
        cmd.Parameters.AddWithValue("@nome", nome)
        cmd.Parameters.AddWithValue("@path", path)
        cmd.Parameters.AddWithValue("@parametro", parametro)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Opens and closes its own connection. Every row with that name is deleted, so duplicates of
    ''' the name go together.
    ''' </summary>
    Public Sub removerRegistro(ByVal nome As String)

        conn = Form1.criarConexao(arquivoIni)
        conn.Open()

        Dim cmd As OleDbCommand
        cmd = conn.CreateCommand
        cmd.CommandText = "Delete From Aplicativos where Nome=?"
        cmd.Parameters.AddWithValue("@nome", nome)
        cmd.ExecuteNonQuery()
        conn.Close()

    End Sub

    ''' <summary>
    ''' Expects conn already open. The parameters bind by position: new name, parameter, then the
    ''' old name in the WHERE clause. The path column is left unchanged.
    ''' </summary>
    Private Sub AlterarAplicativos(ByVal nomeAtual As String, _
                                   ByVal nome As String, _
                                   ByVal parametro As String)

        Dim cmd As OleDbCommand = conn.CreateCommand
        Dim query As String = "Update Aplicativos set Nome=?, parametro=? where nome=?"
        cmd.CommandText = query
        cmd.Parameters.AddWithValue("@nome", nome)
        cmd.Parameters.AddWithValue("@parametro", parametro)
        cmd.Parameters.AddWithValue("@nomeAtual", nomeAtual)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Expects conn already open. The row is found by its current title, and the eight parameters
    ''' follow the order of the "?" marks, ending with that old title.
    ''' </summary>
    Private Sub AlterarGeral(ByVal nomeAtual As String, _
                             ByVal Titulo As String, _
                             ByVal rotulo As String, _
                             ByVal nomeBotao As String, _
                             ByVal msgFinal As String, _
                             ByVal caixas As String, _
                             ByVal remover As String, _
                              ByVal pasta As String)

        Dim cmd As OleDbCommand = conn.CreateCommand
        Dim query As String = "Update Config set titulo=?, rotulo=?, nomeBotao=?, msgFinal=?, " & _
                              "caixas=?, remover=?, pasta=? where titulo=?"
        cmd.CommandText = query
        cmd.Parameters.AddWithValue("@titulo", Titulo)
        cmd.Parameters.AddWithValue("@rotulo", rotulo)
        cmd.Parameters.AddWithValue("@nomeBotao", nomeBotao)
        cmd.Parameters.AddWithValue("@msgFinal", msgFinal)
        cmd.Parameters.AddWithValue("@caixas", caixas)
        cmd.Parameters.AddWithValue("@remover", remover)
        cmd.Parameters.AddWithValue("@pasta", pasta)
        cmd.Parameters.AddWithValue("@nomeAtual", nomeAtual)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Fills the general controls from Config, and the last row read wins. Flags count as set only
    ''' when the stored value is "1". The caption flag and the folder flag are also copied into the
    ''' shared fields chk and chkP. A new connection is created only when conn is not closed, so a
    ''' closed conn is reused as it is.
    ''' </summary>
    Public Sub PreencheGeral()

        If Not (conn.State = ConnectionState.Closed) Then
            conn = Form1.criarConexao(arquivoIni)
        End If

        conn.Open()
        Dim cmd As OleDbCommand = conn.CreateCommand
        cmd.CommandText = "Select * from Config"
        Dim rs As OleDbDataReader
        rs = cmd.ExecuteReader
        While rs.Read()
            txtTitulo.Text = CType(rs.Item(0), String)
            txtRotulo.Text = CType(rs(1), String)
            txtBotao.Text = CType(rs(2), String)
            txtMsgFinal.Text = CType(rs(3), String)
            chkCaixas.Checked = (rs(4) = "1")
            chk = (rs(4) = "1")
            chkRemover.Checked = (rs(5) = "1")
            chkPasta.Checked = (rs(6) = "1")
            chkP = chkPasta.Checked
        End While
        If conn.State = ConnectionState.Open Then
            conn.Close()
        End If

    End Sub

    ''' <summary>
    ''' Counts the rows whose name matches the selected lvApp item. Exactly one match reads column
    ''' item from every Aplicativos row and keeps the value from the last row. No match gives "#",
    ''' and more than one gives "*".
    ''' </summary>
    Private Function RetornaCampo(ByVal item As Integer)
        conn = Form1.criarConexao(arquivoIni)
        conn.Open()
        Dim cmd As OleDbCommand = conn.CreateCommand
        cmd.CommandText = "SELECT COUNT (*) FROM Aplicativos where Nome=?"
        cmd.Parameters.AddWithValue("@nome", lvApp.Items.Item(lvApp.SelectedIndices(0)).Text)
        Dim result As Integer = cmd.ExecuteScalar()
        Dim resp As String = String.Empty
        If result = 1 Then
            cmd.Parameters.Clear()
            cmd.CommandText = "Select * From Aplicativos "
            Dim reader As OleDbDataReader = cmd.ExecuteReader
            While reader.Read
                resp = CType(reader.Item(item), String)
            End While
        ElseIf result = 0 Then
            resp = "#"
        Else
            resp = "*"
        End If

        conn.Close()
        Return resp


    End Function
#End Region

    Private Sub chkPasta_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPasta.CheckedChanged
        btnOk.Enabled = mudouGeral()
    End Sub

#Region "Métodos para manipulação de arquivos"

    ''' <summary>
    ''' Moves every application file that exists on disk: into the Aplicativos subfolder when k is
    ''' True, or back to the program folder when it is False. For each moved file, the table path
    ''' and the matching lista entry are updated. Rows whose file is missing are left untouched in
    ''' both the table and lista.
    ''' </summary>
    Private Sub trocarArquivos(ByVal k As Boolean)

        conn = Form1.criarConexao(arquivoIni)
        conn.Open()
        Dim cmd As OleDbCommand = conn.CreateCommand
        cmd.CommandText = "Select * from Aplicativos order by nome"
        Dim reader As OleDbDataReader = cmd.ExecuteReader

        While reader.Read

            ' Columns 0, 1 and 2 are read as name, path and parameter.
            Dim nome As String = CType(reader(0), String)
            Dim path As String = CType(reader(1), String)
            Dim param As String = CType(reader(2), String)
            If File.Exists(Application.StartupPath & "\" & path) Then
                Dim arquivo As New FileInfo(Application.StartupPath() & "\" & path)

                Dim novoCaminho As String = String.Empty
                If k Then
                    'mover para subpasta
                    If Not (Directory.Exists(Application.StartupPath & "\Aplicativos")) Then
                        Directory.CreateDirectory(Application.StartupPath & "\Aplicativos")
                    End If

                    arquivo.MoveTo(Application.StartupPath & "\Aplicativos\" & arquivo.Name)
                    novoCaminho = "Aplicativos\" & arquivo.Name
                Else 'Mover para programa
                    ' A file with the same name already in the program folder is not overwritten;
                    ' the row still gets the program-folder path.
                    If Not (File.Exists(Application.StartupPath() & "\" & arquivo.Name)) Then
                        arquivo.MoveTo(Application.StartupPath & "\" & arquivo.Name)
                    End If
                    novoCaminho = arquivo.Name
                End If

                Dim cmd2 As OleDbCommand = conn.CreateCommand
                cmd2.CommandText = "Update aplicativos set path=? where path=?"
                cmd2.Parameters.AddWithValue("@novoCaminho", novoCaminho)
                cmd2.Parameters.AddWithValue("@path", path)
                cmd2.ExecuteNonQuery()
                'aqui corrigir a lista
                Dim novaLinha As String = nome & "|" & path
                If Not (param = String.Empty) Then
                    novaLinha &= "|" & param
                End If

                ' Finds the entry by rebuilding its exact stored string. "setup|setup.exe" is
                ' found and then replaced by "setup|Aplicativos\setup.exe".
                Dim indice As Integer = lista.IndexOf(novaLinha)

                novaLinha = nome & "|" & novoCaminho
                If Not (param = String.Empty) Then
                    novaLinha &= "|" & param
                End If
                lista.Item(indice) = novaLinha

            End If
        End While

        If Not (k) Then
            Try
                ' After moving back, the subfolder is deleted recursively along with anything left
                ' in it. Failures such as a missing folder are ignored.
                Directory.Delete(Application.StartupPath & "\Aplicativos", True)
            Catch ex As Exception
            End Try
        End If
        reader.Close()
        conn.Close()
    End Sub
#End Region
End Class
