' The jobs that talk to the database, against the SQL Server stand-in.
Public Class DatabaseTests

    Private Shared Function Lista(form As Form, nome As String) As ComboBox
        Dim caixa = Controlo(Of ComboBox)(form, nome)
        Assert.Empty(Responde(Sub() Dispara(caixa, "DropDown")))
        Return caixa
    End Function

    ' Fills a movement as a user does: supplier and nonconformity picked from their lists, the rest typed.
    Private Shared Sub Preenche(form As Form, fornecedor As Integer, conformidade As Integer, obs As String)
        ' Fields are set in screen order, and each list is opened before SelectedIndex is set. For
        ' example, fornecedor 1 picks "2" from {"1", "2"}, which is Fornecedor Dois.
        Controlo(Of ComboBox)(form, "ComboBoxResponsavel").Text = "Ana"
        Assert.Empty(Responde(Sub() Lista(form, "ComboBoxFornecedores").SelectedIndex = fornecedor))
        Controlo(Of ComboBox)(form, "ComboBoxDocumentos").Text = "Fatura"
        Controlo(Of TextBox)(form, "TextBoxNumDocumento").Text = "123"
        Assert.Empty(Responde(Sub() Lista(form, "ComboBoxConformidades").SelectedIndex = conformidade))
        Controlo(Of TextBox)(form, "TextBoxObs").Text = obs
    End Sub

    ''' <summary>
    ''' Clicks the save button and returns the messages of the dialogs it raised; an empty list
    ''' means the save went through silently.
    ''' </summary>
    Private Shared Function Grava(form As Form) As List(Of String)
        Return Responde(Sub() Controlo(Of Button)(form, "Button1").PerformClick())
    End Function

    ''' <summary>
    ''' Skips the grid's blank new-row placeholder and joins the cells with "|", the same shape
    ''' Consulta gives, so grid and table rows compare directly.
    ''' </summary>
    Private Shared Function Grelha(form As Form) As List(Of String)
        Return Controlo(Of DataGridView)(form, "DataGridViewInconformidades").Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).
            Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value))).ToList()
    End Function

    Private Shared Function Movimento(form As Form) As String
        Return Controlo(Of TextBox)(form, "TextBoxIdMovimento").Text
    End Function

    <Fact>
    Public Sub ResponsavelListsTheUsers()
        Dim form = Abre()
        Assert.Equal({"Ana", "Rui"}, Lista(form, "ComboBoxResponsavel").Items.Cast(Of String))
        form.Close()
    End Sub

    <Fact>
    Public Sub FornecedorListsNumbersAndShowsTheName()
        Dim form = Abre()
        Dim fornecedores = Lista(form, "ComboBoxFornecedores")
        Assert.Equal({"1", "2"}, fornecedores.Items.Cast(Of String))
        Dim nome = Controlo(Of Label)(form, "LabelNomeFornecedor")
        Assert.Empty(Responde(Sub() fornecedores.SelectedIndex = 1))
        Assert.Equal("Fornecedor Dois", nome.Text)
        ' A non-numeric supplier typed and confirmed with Enter must not raise a dialog; only the
        ' numeric "1" afterwards is expected to show a name.
        fornecedores.Text = "abc"
        Assert.Empty(Responde(Sub() Dispara(fornecedores, "KeyDown", New KeyEventArgs(Keys.Enter))))
        fornecedores.Text = "1"
        Assert.Empty(Responde(Sub() Dispara(fornecedores, "KeyDown", New KeyEventArgs(Keys.Enter))))
        Assert.Equal("Fornecedor Um", nome.Text)
        form.Close()
    End Sub

    <Fact>
    Public Sub DocumentosListsTheDocuments()
        Dim form = Abre()
        Assert.Equal({"Fatura", "Guia"}, Lista(form, "ComboBoxDocumentos").Items.Cast(Of String))
        form.Close()
    End Sub

    <Fact>
    Public Sub InconformidadeListsDescriptionsAndShowsTheId()
        Dim form = Abre()
        Dim conformidades = Lista(form, "ComboBoxConformidades")
        Assert.Equal({"Embalagem danificada", "Atraso na entrega"}, conformidades.Items.Cast(Of String))
        Assert.Empty(Responde(Sub() conformidades.SelectedIndex = 1))
        Assert.Equal("2", Controlo(Of Label)(form, "LabelIdConformidade").Text)
        form.Close()
    End Sub

    <Fact>
    Public Sub GravaRefusesEachMissingField()
        Dim form = Abre()
        Dim linhas = Consulta("select count(*) from Tbl_MovimentosLin")
        ' Each case names the control to blank, the value to put there, and the words the refusal
        ' must contain; a document number of "0" is refused just like an empty one.
        Dim casos = {("ComboBoxFornecedores", "", "o Fornecedor"), ("ComboBoxDocumentos", "", "o Documento"), ("TextBoxNumDocumento", "0", "o Numero do Documento"),
                     ("TextBoxNumDocumento", "", "o Numero do Documento"),
                     ("ComboBoxConformidades", "", "a Inconformidade"), ("ComboBoxResponsavel", "", "o Responsavel")}
        For Each caso In casos
            ' Refills every field each round, so only the one field the case blanks is missing.
            Preenche(form, 0, 0, "")
            form.Controls.Find(caso.Item1, True)(0).Text = caso.Item2
            Assert.Equal({"Nao Seleccionou " & caso.Item3 & ". Seleccione e repita a operação p.f."}, Grava(form))
        Next
        Assert.Equal(linhas, Consulta("select count(*) from Tbl_MovimentosLin"))
        ' A refused save must not create a header either, so the movement id stays at "0".
        Assert.Equal("0", Movimento(form))
        form.Close()
    End Sub

    <Fact>
    Public Sub GravaSavesHeaderOnceAndEachLine()
        Dim form = Abre()
        Preenche(form, 1, 0, "caixa aberta")
        Controlo(Of TextBox)(form, "TextBoxNumDocumento").Text = "FT 123"
        ' Another user's header is saved right after this one.
        Consulta("create trigger Outro after insert on Tbl_MovimentosCab begin insert into Tbl_MovimentosCab (StrUser) values ('Rui'); end")
        Assert.Empty(Grava(form))
        ' Dropped right away so no other save gets the extra header.
        Consulta("drop trigger Outro")
        Dim id = Movimento(form)
        Assert.Equal({"Fornecedor Dois|Fatura|FT 123|Ana"}, Consulta("select StrNomeFornecedor, StrDocumento, StrNumDocumento, StrUser from Tbl_MovimentosCab where IntId = " & id))
        ' After a save, only the nonconformity and the observation are cleared. Supplier, document
        ' and user stay, which is why the second Grava needs no refill.
        Assert.Equal("0", Controlo(Of Label)(form, "LabelIdConformidade").Text)
        Assert.Equal("", Controlo(Of ComboBox)(form, "ComboBoxConformidades").Text)
        Assert.Equal("", Controlo(Of TextBox)(form, "TextBoxObs").Text)
        Assert.Empty(Responde(Sub() Lista(form, "ComboBoxConformidades").SelectedIndex = 1))
        Assert.Empty(Grava(form))
        ' The second save adds a line to the existing header instead of starting another.
        Assert.Equal(id, Movimento(form))
        ' Consulta joins a DBNull as "", so the second line's missing observation reads "2||1"
        ' whether it was stored empty or null.
        Assert.Equal({"1|caixa aberta|1", "2||1"}, Consulta("select StrCodConformidade, StrObs, BitS_N from Tbl_MovimentosLin where IntIdCab = " & id & " order by IntId"))
        ' Line ids are read back from the table, because autoincrement values depend on what
        ' earlier tests inserted.
        Dim linhas = Consulta("select IntId from Tbl_MovimentosLin where IntIdCab = " & id & " order by IntId")
        Assert.Equal({linhas(0) & "|Embalagem danificada|caixa aberta|Ana", linhas(1) & "|Atraso na entrega||Ana"}, Grelha(form))
        form.Close()
    End Sub

    <Fact>
    Public Sub NovoMovimentoClearsAndStartsAnotherHeader()
        Dim form = Abre()
        Preenche(form, 0, 0, "")
        Assert.Empty(Grava(form))
        Dim primeiro = Movimento(form)
        Controlo(Of Button)(form, "Button3").PerformClick()
        Assert.Equal("0", Movimento(form))
        Assert.Equal("0", Controlo(Of TextBox)(form, "TextBoxNumDocumento").Text)
        ' The new-movement button resets id and document number to "0" and blanks these four
        ' controls.
        Assert.Equal({"", "", "", ""}, {"ComboBoxFornecedores", "ComboBoxDocumentos", "LabelNomeFornecedor", "ComboBoxConformidades"}.Select(Function(nome) form.Controls.Find(nome, True)(0).Text))
        Assert.Empty(Grelha(form))
        Preenche(form, 0, 0, "")
        Assert.Empty(Grava(form))
        Assert.NotEqual(primeiro, Movimento(form))
        ' The grid shows only the new header's single line, not the first movement's.
        Assert.Single(Grelha(form))
        form.Close()
    End Sub

    <Fact>
    Public Sub CarregaMovimentoLoadsHeaderAndLines()
        Dim form = Abre()
        Preenche(form, 1, 1, "atrasou dois dias")
        Assert.Empty(Grava(form))
        Dim id = Movimento(form)
        form.Close()
        ' A fresh form ensures that everything checked below comes from loading, not from what was
        ' left on screen.
        form = Abre()
        Dim carrega = Sub() Controlo(Of Button)(form, "Button4").PerformClick()
        ' Responde types the id into the input box, so the one message returned is its prompt.
        Assert.Equal({"Insira P.F. O numero do movimento a consultar:"}, Responde(carrega, id))
        Assert.Equal(Date.Today, Controlo(Of DateTimePicker)(form, "DateTimePicker1").Value)
        Assert.Equal({"2", "Fornecedor Dois", "Fatura", "123", "Ana"}, {"ComboBoxFornecedores", "LabelNomeFornecedor", "ComboBoxDocumentos", "TextBoxNumDocumento", "ComboBoxResponsavel"}.Select(Function(nome) form.Controls.Find(nome, True)(0).Text))
        Assert.Equal({Consulta("select IntId from Tbl_MovimentosLin where IntIdCab = " & id)(0) & "|Atraso na entrega|atrasou dois dias|Ana"}, Grelha(form))
        ' For an id with no header, the prompt comes first and the error is the last dialog; the
        ' movement then falls back to "0".
        Assert.StartsWith("Erro: ", Responde(carrega, "99999").Last())
        Assert.Equal("0", Movimento(form))
        ' An empty answer raises only the prompt itself, with no error, and leaves the movement at
        ' "0".
        Assert.Single(Responde(carrega, ""))
        Assert.Equal("0", Movimento(form))
        form.Close()
    End Sub

    <Fact>
    Public Sub EliminaDeletesThePickedLineOnly()
        Dim form = Abre()
        Preenche(form, 0, 0, "")
        Assert.Empty(Grava(form))
        Preenche(form, 0, 1, "")
        Assert.Empty(Grava(form))
        Dim id = Movimento(form)
        Dim elimina = Sub() Controlo(Of Button)(form, "Button2").PerformClick()
        ' The second save has cleared the nonconformity, so delete is refused until one is picked.
        Assert.Equal({"Nao Seleccionou a Inconformidade. Seleccione e repita a operação p.f."}, Responde(elimina))
        Assert.Equal(2, Grelha(form).Count)
        ' Index 0 is "Embalagem danificada", code 1; only the line with code 2 must survive.
        Assert.Empty(Responde(Sub() Lista(form, "ComboBoxConformidades").SelectedIndex = 0))
        Assert.Empty(Responde(elimina))
        Assert.Equal({"2"}, Consulta("select StrCodConformidade from Tbl_MovimentosLin where IntIdCab = " & id))
        Assert.Equal("Atraso na entrega", Grelha(form).Single().Split("|"c)(1))
        Assert.Equal("0", Controlo(Of Label)(form, "LabelIdConformidade").Text)
        form.Close()
    End Sub

    <Fact>
    Public Sub SettingsApplyFromTheNextQuery()
        Dim form = Abre()
        ' The setting is only typed, with no reopen; the test expects the next query to use it,
        ' fail there, and show exactly one "Erro: " dialog.
        Controlo(Of TextBox)(form, "TextBoxServerSql").Text = "127.0.0.1,1"
        Assert.StartsWith("Erro: ", Responde(Sub() Dispara(Controlo(Of ComboBox)(form, "ComboBoxResponsavel"), "DropDown")).Single())
        form.Close()
    End Sub

End Class
