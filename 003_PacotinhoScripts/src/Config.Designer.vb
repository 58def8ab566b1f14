<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Config
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TabConfig = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.chkRemover = New System.Windows.Forms.CheckBox
        Me.chkCaixas = New System.Windows.Forms.CheckBox
        Me.txtMsgFinal = New System.Windows.Forms.TextBox
        Me.lblMsgFinal = New System.Windows.Forms.Label
        Me.txtBotao = New System.Windows.Forms.TextBox
        Me.lblNomeBotao = New System.Windows.Forms.Label
        Me.txtRotulo = New System.Windows.Forms.TextBox
        Me.lblRotulo = New System.Windows.Forms.Label
        Me.txtTitulo = New System.Windows.Forms.TextBox
        Me.lblTitulo = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.lvApp = New System.Windows.Forms.ListView
        Me.btnRemover = New System.Windows.Forms.Button
        Me.BtnNovo = New System.Windows.Forms.Button
        Me.txtParam = New System.Windows.Forms.TextBox
        Me.lblParam = New System.Windows.Forms.Label
        Me.txtPath = New System.Windows.Forms.TextBox
        Me.lblPath = New System.Windows.Forms.Label
        Me.txtNome = New System.Windows.Forms.TextBox
        Me.lblNome = New System.Windows.Forms.Label
        Me.lblLista = New System.Windows.Forms.Label
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancelar = New System.Windows.Forms.Button
        Me.chkPasta = New System.Windows.Forms.CheckBox
        Me.TabConfig.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabConfig
        '
        Me.TabConfig.Controls.Add(Me.TabPage1)
        Me.TabConfig.Controls.Add(Me.TabPage2)
        Me.TabConfig.Location = New System.Drawing.Point(0, 0)
        Me.TabConfig.Name = "TabConfig"
        Me.TabConfig.SelectedIndex = 0
        Me.TabConfig.Size = New System.Drawing.Size(460, 460)
        Me.TabConfig.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.chkPasta)
        Me.TabPage1.Controls.Add(Me.chkRemover)
        Me.TabPage1.Controls.Add(Me.chkCaixas)
        Me.TabPage1.Controls.Add(Me.txtMsgFinal)
        Me.TabPage1.Controls.Add(Me.lblMsgFinal)
        Me.TabPage1.Controls.Add(Me.txtBotao)
        Me.TabPage1.Controls.Add(Me.lblNomeBotao)
        Me.TabPage1.Controls.Add(Me.txtRotulo)
        Me.TabPage1.Controls.Add(Me.lblRotulo)
        Me.TabPage1.Controls.Add(Me.txtTitulo)
        Me.TabPage1.Controls.Add(Me.lblTitulo)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(452, 434)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Geral"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'chkRemover
        '
        Me.chkRemover.AutoSize = True
        Me.chkRemover.Location = New System.Drawing.Point(0, 0)
        Me.chkRemover.Name = "chkRemover"
        Me.chkRemover.Size = New System.Drawing.Size(128, 17)
        Me.chkRemover.TabIndex = 9
        Me.chkRemover.Text = "Remover ao executar"
        Me.chkRemover.UseVisualStyleBackColor = True
        '
        'chkCaixas
        '
        Me.chkCaixas.AutoSize = True
        Me.chkCaixas.Location = New System.Drawing.Point(0, 0)
        Me.chkCaixas.Name = "chkCaixas"
        Me.chkCaixas.Size = New System.Drawing.Size(150, 17)
        Me.chkCaixas.TabIndex = 8
        Me.chkCaixas.Text = "Com caixas de verificação"
        Me.chkCaixas.UseVisualStyleBackColor = True
        '
        'txtMsgFinal
        '
        Me.txtMsgFinal.Location = New System.Drawing.Point(0, 0)
        Me.txtMsgFinal.Name = "txtMsgFinal"
        Me.txtMsgFinal.Size = New System.Drawing.Size(100, 20)
        Me.txtMsgFinal.TabIndex = 7
        '
        'lblMsgFinal
        '
        Me.lblMsgFinal.AutoSize = True
        Me.lblMsgFinal.Location = New System.Drawing.Point(0, 0)
        Me.lblMsgFinal.Name = "lblMsgFinal"
        Me.lblMsgFinal.Size = New System.Drawing.Size(81, 13)
        Me.lblMsgFinal.TabIndex = 6
        Me.lblMsgFinal.Text = "Mensagem final"
        '
        'txtBotao
        '
        Me.txtBotao.Location = New System.Drawing.Point(0, 0)
        Me.txtBotao.Name = "txtBotao"
        Me.txtBotao.Size = New System.Drawing.Size(100, 20)
        Me.txtBotao.TabIndex = 5
        '
        'lblNomeBotao
        '
        Me.lblNomeBotao.AutoSize = True
        Me.lblNomeBotao.Location = New System.Drawing.Point(0, 0)
        Me.lblNomeBotao.Name = "lblNomeBotao"
        Me.lblNomeBotao.Size = New System.Drawing.Size(83, 13)
        Me.lblNomeBotao.TabIndex = 4
        Me.lblNomeBotao.Text = "Rótulo do botão"
        '
        'txtRotulo
        '
        Me.txtRotulo.Location = New System.Drawing.Point(0, 0)
        Me.txtRotulo.Name = "txtRotulo"
        Me.txtRotulo.Size = New System.Drawing.Size(100, 20)
        Me.txtRotulo.TabIndex = 3
        '
        'lblRotulo
        '
        Me.lblRotulo.AutoSize = True
        Me.lblRotulo.Location = New System.Drawing.Point(0, 0)
        Me.lblRotulo.Name = "lblRotulo"
        Me.lblRotulo.Size = New System.Drawing.Size(74, 13)
        Me.lblRotulo.TabIndex = 2
        Me.lblRotulo.Text = "Rótulo da lista"
        '
        'txtTitulo
        '
        Me.txtTitulo.Location = New System.Drawing.Point(0, 0)
        Me.txtTitulo.Name = "txtTitulo"
        Me.txtTitulo.Size = New System.Drawing.Size(100, 20)
        Me.txtTitulo.TabIndex = 1
        '
        'lblTitulo
        '
        Me.lblTitulo.AutoSize = True
        Me.lblTitulo.Location = New System.Drawing.Point(0, 0)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(81, 13)
        Me.lblTitulo.TabIndex = 0
        Me.lblTitulo.Text = "Título da janela"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lvApp)
        Me.TabPage2.Controls.Add(Me.btnRemover)
        Me.TabPage2.Controls.Add(Me.BtnNovo)
        Me.TabPage2.Controls.Add(Me.txtParam)
        Me.TabPage2.Controls.Add(Me.lblParam)
        Me.TabPage2.Controls.Add(Me.txtPath)
        Me.TabPage2.Controls.Add(Me.lblPath)
        Me.TabPage2.Controls.Add(Me.txtNome)
        Me.TabPage2.Controls.Add(Me.lblNome)
        Me.TabPage2.Controls.Add(Me.lblLista)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(452, 434)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Aplicativos"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'lvApp
        '
        Me.lvApp.GridLines = True
        Me.lvApp.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvApp.Location = New System.Drawing.Point(0, 0)
        Me.lvApp.MultiSelect = False
        Me.lvApp.Name = "lvApp"
        Me.lvApp.Size = New System.Drawing.Size(121, 97)
        Me.lvApp.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvApp.TabIndex = 1
        Me.lvApp.UseCompatibleStateImageBehavior = False
        Me.lvApp.View = System.Windows.Forms.View.Details
        '
        'btnRemover
        '
        Me.btnRemover.Location = New System.Drawing.Point(0, 0)
        Me.btnRemover.Name = "btnRemover"
        Me.btnRemover.Size = New System.Drawing.Size(75, 23)
        Me.btnRemover.TabIndex = 9
        Me.btnRemover.Text = "&Remover"
        Me.btnRemover.UseVisualStyleBackColor = True
        '
        'BtnNovo
        '
        Me.BtnNovo.Location = New System.Drawing.Point(0, 0)
        Me.BtnNovo.Name = "BtnNovo"
        Me.BtnNovo.Size = New System.Drawing.Size(75, 23)
        Me.BtnNovo.TabIndex = 8
        Me.BtnNovo.Text = "&Novo"
        Me.BtnNovo.UseVisualStyleBackColor = True
        '
        'txtParam
        '
        Me.txtParam.Location = New System.Drawing.Point(0, 0)
        Me.txtParam.Name = "txtParam"
        Me.txtParam.Size = New System.Drawing.Size(100, 20)
        Me.txtParam.TabIndex = 7
        '
        'lblParam
        '
        Me.lblParam.AutoSize = True
        Me.lblParam.Location = New System.Drawing.Point(0, 0)
        Me.lblParam.Name = "lblParam"
        Me.lblParam.Size = New System.Drawing.Size(55, 13)
        Me.lblParam.TabIndex = 6
        Me.lblParam.Text = "Parâmetro"
        '
        'txtPath
        '
        Me.txtPath.Location = New System.Drawing.Point(0, 0)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.ReadOnly = True
        Me.txtPath.Size = New System.Drawing.Size(100, 20)
        Me.txtPath.TabIndex = 5
        '
        'lblPath
        '
        Me.lblPath.AutoSize = True
        Me.lblPath.Location = New System.Drawing.Point(0, 0)
        Me.lblPath.Name = "lblPath"
        Me.lblPath.Size = New System.Drawing.Size(33, 13)
        Me.lblPath.TabIndex = 4
        Me.lblPath.Text = "Local"
        '
        'txtNome
        '
        Me.txtNome.Location = New System.Drawing.Point(0, 0)
        Me.txtNome.Name = "txtNome"
        Me.txtNome.Size = New System.Drawing.Size(100, 20)
        Me.txtNome.TabIndex = 3
        '
        'lblNome
        '
        Me.lblNome.AutoSize = True
        Me.lblNome.Location = New System.Drawing.Point(0, 0)
        Me.lblNome.Name = "lblNome"
        Me.lblNome.Size = New System.Drawing.Size(35, 13)
        Me.lblNome.TabIndex = 2
        Me.lblNome.Text = "Nome"
        '
        'lblLista
        '
        Me.lblLista.AutoSize = True
        Me.lblLista.Location = New System.Drawing.Point(0, 0)
        Me.lblLista.Name = "lblLista"
        Me.lblLista.Size = New System.Drawing.Size(102, 13)
        Me.lblLista.TabIndex = 0
        Me.lblLista.Text = "Aplicativos inseridos"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(0, 0)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "&Salvar"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancelar
        '
        Me.btnCancelar.Location = New System.Drawing.Point(8, 8)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(75, 23)
        Me.btnCancelar.TabIndex = 2
        Me.btnCancelar.Text = "&Fechar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'chkPasta
        '
        Me.chkPasta.AutoSize = True
        Me.chkPasta.Location = New System.Drawing.Point(0, 0)
        Me.chkPasta.Name = "chkPasta"
        Me.chkPasta.Size = New System.Drawing.Size(194, 17)
        Me.chkPasta.TabIndex = 10
        Me.chkPasta.Text = "Utilizar subpasta para os aplicativos"
        Me.chkPasta.UseVisualStyleBackColor = True
        '
        'Config
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 562)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.TabConfig)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Config"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Ralmerel Configurações"
        Me.TabConfig.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabConfig As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents lblMsgFinal As System.Windows.Forms.Label
    Friend WithEvents txtBotao As System.Windows.Forms.TextBox
    Friend WithEvents lblNomeBotao As System.Windows.Forms.Label
    Friend WithEvents txtRotulo As System.Windows.Forms.TextBox
    Friend WithEvents lblRotulo As System.Windows.Forms.Label
    Friend WithEvents txtTitulo As System.Windows.Forms.TextBox
    Friend WithEvents lblTitulo As System.Windows.Forms.Label
    Friend WithEvents chkRemover As System.Windows.Forms.CheckBox
    Friend WithEvents chkCaixas As System.Windows.Forms.CheckBox
    Friend WithEvents txtMsgFinal As System.Windows.Forms.TextBox
    Friend WithEvents lblLista As System.Windows.Forms.Label
    Friend WithEvents lblPath As System.Windows.Forms.Label
    Friend WithEvents txtNome As System.Windows.Forms.TextBox
    Friend WithEvents lblNome As System.Windows.Forms.Label
    Friend WithEvents btnRemover As System.Windows.Forms.Button
    Friend WithEvents BtnNovo As System.Windows.Forms.Button
    Friend WithEvents txtParam As System.Windows.Forms.TextBox
    Friend WithEvents lblParam As System.Windows.Forms.Label
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancelar As System.Windows.Forms.Button
    Friend WithEvents lvApp As System.Windows.Forms.ListView
    Friend WithEvents chkPasta As System.Windows.Forms.CheckBox
End Class
