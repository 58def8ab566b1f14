<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.lbLista = New System.Windows.Forms.Label()
        Me.btnInstalar = New System.Windows.Forms.Button()
        Me.btnSair = New System.Windows.Forms.Button()
        Me.lv1 = New System.Windows.Forms.ListView()
        Me.SuspendLayout()
        '
        'lbLista
        '
        Me.lbLista.Location = New System.Drawing.Point(50, 50)
        Me.lbLista.Name = "lbLista"
        Me.lbLista.Size = New System.Drawing.Size(400, 13)
        Me.lbLista.TabIndex = 0
        Me.lbLista.Text = "Marque os aplicativos que deseja instalar"
        Me.lbLista.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnInstalar
        '
        Me.btnInstalar.Location = New System.Drawing.Point(115, 438)
        Me.btnInstalar.Name = "btnInstalar"
        Me.btnInstalar.Size = New System.Drawing.Size(75, 23)
        Me.btnInstalar.TabIndex = 2
        Me.btnInstalar.Text = "&Instalar"
        Me.btnInstalar.UseVisualStyleBackColor = True
        '
        'btnSair
        '
        Me.btnSair.Location = New System.Drawing.Point(310, 438)
        Me.btnSair.Name = "btnSair"
        Me.btnSair.Size = New System.Drawing.Size(75, 23)
        Me.btnSair.TabIndex = 3
        Me.btnSair.Text = "&Sair"
        Me.btnSair.UseVisualStyleBackColor = True
        '
        'lv1
        '
        Me.lv1.AccessibleName = "Lista de aplicativos"
        Me.lv1.FullRowSelect = True
        Me.lv1.GridLines = True
        Me.lv1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.[Nonclickable]
        Me.lv1.Location = New System.Drawing.Point(50, 90)
        Me.lv1.Name = "lv1"
        Me.lv1.Size = New System.Drawing.Size(400, 310)
        Me.lv1.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lv1.TabIndex = 1
        Me.lv1.UseCompatibleStateImageBehavior = False
        Me.lv1.View = System.Windows.Forms.View.Details
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 462)
        Me.ControlBox = False
        Me.Controls.Add(Me.lv1)
        Me.Controls.Add(Me.btnSair)
        Me.Controls.Add(Me.btnInstalar)
        Me.Controls.Add(Me.lbLista)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Projeto ralmerel"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lbLista As System.Windows.Forms.Label
    Friend WithEvents btnInstalar As System.Windows.Forms.Button
    Friend WithEvents btnSair As System.Windows.Forms.Button
    Friend WithEvents lv1 As System.Windows.Forms.ListView

End Class
