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
        Me.TextBoxServerSql = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBoxBaseDados = New System.Windows.Forms.TextBox()
        Me.TextBoxUserSql = New System.Windows.Forms.TextBox()
        Me.TextBoxPassSql = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBoxDocumentos = New System.Windows.Forms.ComboBox()
        Me.ComboBoxFornecedores = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ComboBoxResponsavel = New System.Windows.Forms.ComboBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TextBoxObs = New System.Windows.Forms.TextBox()
        Me.DataGridViewInconformidades = New System.Windows.Forms.DataGridView()
        Me.ComboBoxConformidades = New System.Windows.Forms.ComboBox()
        Me.LabelIdConformidade = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TextBoxIdMovimento = New System.Windows.Forms.TextBox()
        Me.TextBoxNumDocumento = New System.Windows.Forms.TextBox()
        Me.LabelNomeFornecedor = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.LabelPub = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.LabelOK = New System.Windows.Forms.Label()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.DataGridViewInconformidades, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TextBoxServerSql
        '
        Me.TextBoxServerSql.Location = New System.Drawing.Point(80, 548)
        Me.TextBoxServerSql.Name = "TextBoxServerSql"
        Me.TextBoxServerSql.Size = New System.Drawing.Size(71, 20)
        Me.TextBoxServerSql.TabIndex = 0
        Me.TextBoxServerSql.Text = "192.168.1.2"
        Me.TextBoxServerSql.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 553)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(61, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "ServidorSql"
        Me.Label1.Visible = False
        '
        'TextBoxBaseDados
        '
        Me.TextBoxBaseDados.Location = New System.Drawing.Point(225, 548)
        Me.TextBoxBaseDados.Name = "TextBoxBaseDados"
        Me.TextBoxBaseDados.Size = New System.Drawing.Size(71, 20)
        Me.TextBoxBaseDados.TabIndex = 0
        Me.TextBoxBaseDados.Text = "BeQual_Empresa"
        Me.TextBoxBaseDados.Visible = False
        '
        'TextBoxUserSql
        '
        Me.TextBoxUserSql.Location = New System.Drawing.Point(352, 548)
        Me.TextBoxUserSql.Name = "TextBoxUserSql"
        Me.TextBoxUserSql.Size = New System.Drawing.Size(71, 20)
        Me.TextBoxUserSql.TabIndex = 0
        Me.TextBoxUserSql.Text = "administrator"
        Me.TextBoxUserSql.Visible = False
        '
        'TextBoxPassSql
        '
        Me.TextBoxPassSql.Location = New System.Drawing.Point(480, 548)
        Me.TextBoxPassSql.Name = "TextBoxPassSql"
        Me.TextBoxPassSql.Size = New System.Drawing.Size(71, 20)
        Me.TextBoxPassSql.TabIndex = 0
        Me.TextBoxPassSql.Text = "YOUR_PASSWORD"
        Me.TextBoxPassSql.UseSystemPasswordChar = True
        Me.TextBoxPassSql.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(157, 553)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(62, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "BaseDados"
        Me.Label2.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(302, 553)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(44, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "UserSql"
        Me.Label3.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 78)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(92, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Lista Documentos"
        '
        'ComboBoxDocumentos
        '
        Me.ComboBoxDocumentos.FormattingEnabled = True
        Me.ComboBoxDocumentos.Location = New System.Drawing.Point(108, 75)
        Me.ComboBoxDocumentos.Name = "ComboBoxDocumentos"
        Me.ComboBoxDocumentos.Size = New System.Drawing.Size(170, 21)
        Me.ComboBoxDocumentos.TabIndex = 4
        '
        'ComboBoxFornecedores
        '
        Me.ComboBoxFornecedores.FormattingEnabled = True
        Me.ComboBoxFornecedores.Location = New System.Drawing.Point(108, 48)
        Me.ComboBoxFornecedores.Name = "ComboBoxFornecedores"
        Me.ComboBoxFornecedores.Size = New System.Drawing.Size(99, 21)
        Me.ComboBoxFornecedores.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(41, 51)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(61, 13)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Fornecedor"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(429, 553)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(45, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "PassSql"
        Me.Label6.Visible = False
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DateTimePicker1.Location = New System.Drawing.Point(12, 12)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(97, 20)
        Me.DateTimePicker1.TabIndex = 6
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(119, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(69, 13)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Responsavel"
        '
        'ComboBoxResponsavel
        '
        Me.ComboBoxResponsavel.FormattingEnabled = True
        Me.ComboBoxResponsavel.Location = New System.Drawing.Point(194, 11)
        Me.ComboBoxResponsavel.Name = "ComboBoxResponsavel"
        Me.ComboBoxResponsavel.Size = New System.Drawing.Size(161, 21)
        Me.ComboBoxResponsavel.TabIndex = 4
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(12, 132)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(768, 410)
        Me.TabControl1.TabIndex = 7
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Button2)
        Me.TabPage1.Controls.Add(Me.Button1)
        Me.TabPage1.Controls.Add(Me.TextBoxObs)
        Me.TabPage1.Controls.Add(Me.DataGridViewInconformidades)
        Me.TabPage1.Controls.Add(Me.ComboBoxConformidades)
        Me.TabPage1.Controls.Add(Me.LabelIdConformidade)
        Me.TabPage1.Controls.Add(Me.Label11)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(760, 384)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Inconformidades"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Button2.Location = New System.Drawing.Point(660, 6)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(94, 34)
        Me.Button2.TabIndex = 7
        Me.Button2.Text = "Elimina Inconformidade"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Button1.Location = New System.Drawing.Point(660, 46)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(94, 47)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "Grava Inconformidade"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'TextBoxObs
        '
        Me.TextBoxObs.Location = New System.Drawing.Point(92, 33)
        Me.TextBoxObs.Multiline = True
        Me.TextBoxObs.Name = "TextBoxObs"
        Me.TextBoxObs.Size = New System.Drawing.Size(562, 60)
        Me.TextBoxObs.TabIndex = 6
        '
        'DataGridViewInconformidades
        '
        Me.DataGridViewInconformidades.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewInconformidades.Enabled = False
        Me.DataGridViewInconformidades.Location = New System.Drawing.Point(6, 99)
        Me.DataGridViewInconformidades.Name = "DataGridViewInconformidades"
        Me.DataGridViewInconformidades.ReadOnly = True
        Me.DataGridViewInconformidades.Size = New System.Drawing.Size(748, 279)
        Me.DataGridViewInconformidades.TabIndex = 0
        '
        'ComboBoxConformidades
        '
        Me.ComboBoxConformidades.FormattingEnabled = True
        Me.ComboBoxConformidades.Location = New System.Drawing.Point(92, 6)
        Me.ComboBoxConformidades.Name = "ComboBoxConformidades"
        Me.ComboBoxConformidades.Size = New System.Drawing.Size(278, 21)
        Me.ComboBoxConformidades.TabIndex = 4
        '
        'LabelIdConformidade
        '
        Me.LabelIdConformidade.AutoSize = True
        Me.LabelIdConformidade.Location = New System.Drawing.Point(376, 9)
        Me.LabelIdConformidade.Name = "LabelIdConformidade"
        Me.LabelIdConformidade.Size = New System.Drawing.Size(13, 13)
        Me.LabelIdConformidade.TabIndex = 1
        Me.LabelIdConformidade.Text = "0"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(60, 36)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(26, 13)
        Me.Label11.TabIndex = 1
        Me.Label11.Text = "Obs"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 9)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(80, 13)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "Inconformidade"
        '
        'TabPage2
        '
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(760, 384)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Analise Fornecedores"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TextBoxIdMovimento
        '
        Me.TextBoxIdMovimento.Enabled = False
        Me.TextBoxIdMovimento.Location = New System.Drawing.Point(676, 9)
        Me.TextBoxIdMovimento.Name = "TextBoxIdMovimento"
        Me.TextBoxIdMovimento.Size = New System.Drawing.Size(94, 20)
        Me.TextBoxIdMovimento.TabIndex = 0
        Me.TextBoxIdMovimento.Text = "0"
        Me.TextBoxIdMovimento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TextBoxNumDocumento
        '
        Me.TextBoxNumDocumento.Location = New System.Drawing.Point(284, 75)
        Me.TextBoxNumDocumento.Name = "TextBoxNumDocumento"
        Me.TextBoxNumDocumento.Size = New System.Drawing.Size(71, 20)
        Me.TextBoxNumDocumento.TabIndex = 0
        Me.TextBoxNumDocumento.Text = "0"
        '
        'LabelNomeFornecedor
        '
        Me.LabelNomeFornecedor.Location = New System.Drawing.Point(213, 51)
        Me.LabelNomeFornecedor.Name = "LabelNomeFornecedor"
        Me.LabelNomeFornecedor.Size = New System.Drawing.Size(371, 21)
        Me.LabelNomeFornecedor.TabIndex = 8
        Me.LabelNomeFornecedor.Text = "Fulano"
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Button3.Location = New System.Drawing.Point(676, 35)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(94, 37)
        Me.Button3.TabIndex = 7
        Me.Button3.Text = "Novo Movimento"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Button4.Location = New System.Drawing.Point(676, 75)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(94, 34)
        Me.Button4.TabIndex = 7
        Me.Button4.Text = "Carrega Movimento"
        Me.Button4.UseVisualStyleBackColor = False
        '
        'LabelPub
        '
        Me.LabelPub.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPub.Location = New System.Drawing.Point(31, 11)
        Me.LabelPub.Name = "LabelPub"
        Me.LabelPub.Size = New System.Drawing.Size(211, 26)
        Me.LabelPub.TabIndex = 9
        Me.LabelPub.Text = "Software Qualidade"
        Me.LabelPub.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.LabelPub)
        Me.Panel1.Location = New System.Drawing.Point(398, 14)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(271, 61)
        Me.Panel1.TabIndex = 10
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(27, 34)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(215, 22)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "Controle Inconformidades"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LabelOK
        '
        Me.LabelOK.AutoSize = True
        Me.LabelOK.Location = New System.Drawing.Point(631, 548)
        Me.LabelOK.Name = "LabelOK"
        Me.LabelOK.Size = New System.Drawing.Size(22, 13)
        Me.LabelOK.TabIndex = 11
        Me.LabelOK.Text = "OK"
        Me.LabelOK.Visible = False
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Button5.Location = New System.Drawing.Point(676, 114)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(94, 34)
        Me.Button5.TabIndex = 7
        Me.Button5.Text = "Sair Aplicação"
        Me.Button5.UseVisualStyleBackColor = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(792, 573)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.LabelOK)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.LabelNomeFornecedor)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.DateTimePicker1)
        Me.Controls.Add(Me.ComboBoxResponsavel)
        Me.Controls.Add(Me.ComboBoxFornecedores)
        Me.Controls.Add(Me.ComboBoxDocumentos)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBoxPassSql)
        Me.Controls.Add(Me.TextBoxUserSql)
        Me.Controls.Add(Me.TextBoxBaseDados)
        Me.Controls.Add(Me.TextBoxNumDocumento)
        Me.Controls.Add(Me.TextBoxIdMovimento)
        Me.Controls.Add(Me.TextBoxServerSql)
        Me.Name = "Form1"
        Me.Text = "Registo Conformidades"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.DataGridViewInconformidades, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextBoxServerSql As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxBaseDados As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxUserSql As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxPassSql As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxDocumentos As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxFornecedores As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxResponsavel As System.Windows.Forms.ComboBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents DataGridViewInconformidades As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBoxConformidades As System.Windows.Forms.ComboBox
    Friend WithEvents LabelIdConformidade As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBoxIdMovimento As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxObs As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TextBoxNumDocumento As System.Windows.Forms.TextBox
    Friend WithEvents LabelNomeFornecedor As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents LabelPub As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents LabelOK As System.Windows.Forms.Label
    Friend WithEvents Button5 As System.Windows.Forms.Button

End Class
