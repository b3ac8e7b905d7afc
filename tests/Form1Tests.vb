<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The jobs that need no database.
Public Class Form1Tests

    <Fact>
    Public Sub StartOpensFormWithEmptyMovement()
        ' MyApplication is not public, so it is built by reflection; OnCreateMainForm assigns
        ' MainForm as it would at startup.
        Dim aplicacao = Activator.CreateInstance(GetType(BeQual.Form1).Assembly.GetType("BeQual.My.MyApplication"), True)
        aplicacao.GetType().GetMethod("OnCreateMainForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(aplicacao, Nothing)
        Dim form = CType(aplicacao.GetType().GetProperty("MainForm", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(aplicacao), Form)
        form.Show()
        Assert.Equal("Registo Conformidades", form.Text)
        Assert.Equal("0", Controlo(Of TextBox)(form, "TextBoxIdMovimento").Text)
        Assert.Equal("0", Controlo(Of TextBox)(form, "TextBoxNumDocumento").Text)
        ' The grid columns exist before any movement is loaded.
        Assert.Equal({"Id", "Inconformidade", "Obs", "Responsavel"}, Controlo(Of DataGridView)(form, "DataGridViewInconformidades").Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText))
        form.Close()
    End Sub

    <Fact>
    Public Sub TitleDoubleClickShowsSettingsAndOkHidesThem()
        Dim form As New BeQual.Form1
        form.Show()
        Dim caixas = {"TextBoxServerSql", "TextBoxBaseDados", "TextBoxUserSql", "TextBoxPassSql"}.Select(Function(nome) Controlo(Of TextBox)(form, nome)).ToList()
        ' Raised through OnMouseDoubleClick, as Windows would, so the handler joined to Panel1
        ' runs.
        Dispara(Controlo(Of Panel)(form, "Panel1"), "MouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 10, 10, 0))
        Assert.All(caixas, Sub(caixa) Assert.True(caixa.Visible))
        Dispara(Controlo(Of Label)(form, "LabelOK"), "Click")
        Assert.All(caixas, Sub(caixa) Assert.False(caixa.Visible))
        form.Close()
    End Sub

    <Fact>
    Public Sub SairClosesTheWindow()
        Dim form As New BeQual.Form1
        form.Show()
        Controlo(Of Button)(form, "Button5").PerformClick()
        ' Closing a form shown modelessly disposes it, so IsDisposed shows the exit button closed
        ' the window.
        Assert.True(form.IsDisposed)
    End Sub

End Class
