' Drives Form1 as a user does: through its controls, the events its handlers are joined to, and its dialogs.
Module Ui

    Public ReadOnly Base As String = IO.Path.Combine(IO.Path.GetTempPath(), "BeQual" & Guid.NewGuid().ToString("N") & ".db")

    ' The SQL Server stand-in, started once for all tests on a free port, on a new database with reference rows.
    Private ReadOnly Servidor As New Lazy(Of SqlServerStub.SqlServerStub)(
        Function()
            Dim stub As New SqlServerStub.SqlServerStub(Base, 0)
            Consulta("insert into Tbl_Utilizadores values ('Ana'), ('Rui');
                      insert into view_fornecedores values (1, 'Fornecedor Um'), (2, 'Fornecedor Dois');
                      insert into view_documentos values ('Fatura'), ('Guia');
                      insert into Tbl_Conformidades values (1, 'Embalagem danificada'), (2, 'Atraso na entrega')")
            Dim escuta As New Threading.Thread(AddressOf stub.Listen) With {.IsBackground = True}
            escuta.Start()
            Return stub
        End Function)

    ' Opens the form pointed at the stand-in (ServidorSql = 127.0.0.1,port).
    Function Abre() As BeQual.Form1
        Dim form As New BeQual.Form1
        form.Show()
        Controlo(Of TextBox)(form, "TextBoxServerSql").Text = "127.0.0.1," & Servidor.Value.Port
        Return form
    End Function

    Function Controlo(Of T As Control)(form As Form, nome As String) As T
        Return CType(form.Controls.Find(nome, True)(0), T)
    End Function

    ' Raises a control's event as Windows does, through its protected On... method.
    Sub Dispara(alvo As Control, evento As String, Optional args As EventArgs = Nothing)
        alvo.GetType().GetMethod("On" & evento, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(alvo, {If(args, EventArgs.Empty)})
    End Sub

    ' Runs the action and answers each dialog it opens in turn: types the next answer where the dialog asks for
    ' one, and presses OK. Returns the dialogs' messages.
    Function Responde(acao As Action, ParamArray respostas As String()) As List(Of String)
        Dim mensagens As New List(Of String)
        Dim respondidos As New HashSet(Of Form)
        Dim relogio As New Timer With {.Interval = 50}
        AddHandler relogio.Tick,
            Sub()
                Dim dialogo = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Modal AndAlso Not respondidos.Contains(f))
                If dialogo Is Nothing Then Return
                respondidos.Add(dialogo)
                Dim texto = dialogo.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                mensagens.Add(If(texto Is Nothing, dialogo.Controls.OfType(Of Label)().First().Text, CStr(texto.GetValue(dialogo))))
                Dim caixa = dialogo.Controls.OfType(Of TextBox)().FirstOrDefault()
                If caixa IsNot Nothing Then caixa.Text = respostas(mensagens.Count - 1)
                CType(dialogo.AcceptButton, Button).PerformClick()
            End Sub
        relogio.Start()
        acao()
        relogio.Dispose()
        Return mensagens
    End Function

    ' Runs SQL on the stand-in's database itself; returns the rows, their values joined by "|".
    Function Consulta(sql As String) As List(Of String)
        Dim linhas As New List(Of String)
        Using conn As New SqliteConnection("Data Source=" & Base), cmd = conn.CreateCommand()
            conn.Open()
            cmd.CommandText = sql
            Using leitor = cmd.ExecuteReader()
                While leitor.Read()
                    linhas.Add(String.Join("|", Enumerable.Range(0, leitor.FieldCount).Select(Function(i) leitor.GetValue(i))))
                End While
            End Using
        End Using
        Return linhas
    End Function

End Module
