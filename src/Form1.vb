' Records nonconformities found on supplier documents in SQL Server, as one header row per
' movement (date, supplier, document, number, responsible) in Tbl_MovimentosCab and one line per
' nonconformity in Tbl_MovimentosLin. The form's controls hold all shared state: four connection
' boxes give the server and database, TextBoxIdMovimento holds the current header id with 0
' meaning none yet, and LabelIdConformidade holds the id of the chosen nonconformity. Drop-down
' lists refill from the database each time they open, and picking an item looks up the matching
' supplier name or nonconformity id. A save inserts a header when the id is 0, then a line, then
' reloads the grid. Opening a movement loads its header and lines by id, and clearing puts the id
' back to 0 so the next save starts a new header.
Imports System.Data.SqlClient

''' <summary>
''' Working state sits in the controls rather than in fields, and each method reads the boxes and
''' labels when it runs. The order in which handlers set TextBoxIdMovimento and LabelIdConformidade
''' therefore decides which header and which nonconformity later queries, inserts and deletes use.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' Resets the header fields. Putting 0 in TextBoxIdMovimento makes the next save in
    ''' Button1_Click insert a new header instead of adding lines to the previous one; the numeric 0
    ''' is stored as the text "0".
    ''' </summary>
    Private Sub LimpaMovimento()
        ComboBoxFornecedores.Text = ""
        ComboBoxDocumentos.Text = ""
        TextBoxIdMovimento.Text = 0
        TextBoxNumDocumento.Text = 0
        LabelNomeFornecedor.Text = ""
    End Sub
    ''' <summary>
    ''' Resets the nonconformity being entered. LabelIdConformidade goes back to 0, and only a
    ''' selection in ComboBoxConformidades, through CarregaIdConformidade, sets it again, so typed
    ''' text alone leaves it at 0.
    ''' </summary>
    Private Sub LimpaConformidade()
        LabelIdConformidade.Text = 0
        ComboBoxConformidades.Text = ""
        TextBoxObs.Text = ""
    End Sub
    ''' <summary>
    ''' Rebuilding the columns also drops every row. The four columns must stay in the order in
    ''' which CarregaGrelhaConformidades passes values to Rows.Add: id, description, observation,
    ''' responsible.
    ''' </summary>
    Private Sub LimpaGrelhaConformidades()
        DataGridViewInconformidades.Columns.Clear()
        DataGridViewInconformidades.Columns.Add("Id", "Id")
        DataGridViewInconformidades.Columns.Add("Inconformidade", "Inconformidade")
        DataGridViewInconformidades.Columns.Add("Obs", "Obs")
        DataGridViewInconformidades.Columns.Add("Responsavel", "Responsavel")
        DataGridViewInconformidades.Columns("Id").Width = 40
        DataGridViewInconformidades.Columns("Inconformidade").Width = 200
        DataGridViewInconformidades.Columns("Obs").Width = 250
        DataGridViewInconformidades.Columns("Responsavel").Width = 100
    End Sub
    ''' <summary>
    ''' Hides the connection boxes and their labels. Their text stays, so every query keeps using it
    ''' and only the view changes. MostraValores is the exact reverse.
    ''' </summary>
    Private Sub EscondeValores()

        TextBoxPassSql.Visible = False
        TextBoxServerSql.Visible = False
        TextBoxBaseDados.Visible = False
        TextBoxUserSql.Visible = False
        LabelOK.Visible = False

        Label6.Visible = False
        Label3.Visible = False
        Label2.Visible = False
        Label1.Visible = False

    End Sub
    Private Sub MostraValores()

        TextBoxPassSql.Visible = True
        TextBoxServerSql.Visible = True
        TextBoxBaseDados.Visible = True
        TextBoxUserSql.Visible = True
        LabelOK.Visible = True

        Label6.Visible = True
        Label3.Visible = True
        Label2.Visible = True
        Label1.Visible = True

    End Sub


    ''' <summary>
    ''' Fills the grid with the lines of the movement whose id is in TextBoxIdMovimento, ordered by
    ''' nonconformity code. It runs after each successful save or delete and after a movement is
    ''' opened, so the grid shows what is in the table rather than what was typed.
    ''' </summary>
    Private Sub CarregaGrelhaConformidades()

        ' Every database method builds this string again from the current text of the four
        ' connection boxes, so edits there apply from the next query on. With Integrated
        ' Security=true, SqlClient signs in as the Windows account that runs the program.
        Dim Conection As String = "Data Source=" + TextBoxServerSql.Text + ";Initial Catalog=" + TextBoxBaseDados.Text + ";Integrated Security=true; user=" + TextBoxUserSql.Text + "; password=" + TextBoxPassSql.Text + ""
        Dim N_Select As SqlClient.SqlCommand
        Dim NServer_Connection As SqlClient.SqlConnection
        Dim NData_Reader As SqlClient.SqlDataReader
        Dim e As System.Exception

        DataGridViewInconformidades.Rows.Clear()

        Dim id As String = String.Empty
        Dim Inconformidade As String = String.Empty
        Dim Descritivo As String = String.Empty
        Dim Obs As String = String.Empty
        Dim Usr As String = String.Empty

        ' A failure shows its message, and rows added before the failure stay in the grid.
        Try

            NServer_Connection = New SqlClient.SqlConnection(Conection)
            NServer_Connection.Open()

            N_Select = New SqlClient.SqlCommand("select  IntId, StrCodConformidade,StrDescritivo,StrObs,StrUser from Tbl_MovimentosLin where IntIdCab = @IntIdCab order by StrCodConformidade ", NServer_Connection)
            ' The id is sent as the text of the box, so the grid follows whatever movement the box
            ' names, including 0 after a clear.
            N_Select.Parameters.AddWithValue("@IntIdCab", TextBoxIdMovimento.Text)
            NData_Reader = N_Select.ExecuteReader()


            While NData_Reader.Read()
                ' Each field has its own empty catch, so a failed conversion, such as CStr on a
                ' NULL column, skips only that field. The locals live across loop passes, so the
                ' skipped field keeps the previous row's value. Example: row 1 has StrObs "late"
                ' and row 2 has NULL, so row 2 also shows "late"; on the first row the value stays
                ' empty.
                Try
                    id = CStr(NData_Reader("IntId"))
                Catch e
                End Try
                Try
                    Inconformidade = CStr(NData_Reader("StrCodConformidade"))
                Catch e
                End Try
                Try
                    Descritivo = CStr(NData_Reader("StrDescritivo"))
                Catch e
                End Try
                Try
                    Obs = CStr(NData_Reader("StrObs"))
                Catch e
                End Try
                Try
                    Usr = CStr(NData_Reader("StrUser"))
                Catch e
                End Try
                ' StrCodConformidade is read into Inconformidade but not shown. The Inconformidade
                ' column receives StrDescritivo.
                DataGridViewInconformidades.Rows.Add(id, Descritivo, Obs, Usr)
                ' Count - 2 rather than Count - 1 relies on the grid keeping an empty new-row line
                ' at the bottom, as it does while users may add rows. In that case the row just
                ' added is the one made read-only.
                DataGridViewInconformidades.Rows(DataGridViewInconformidades.Rows.Count - 2).ReadOnly = True

            End While

            ' A normal finish closes here, and the Finally closes again, which SqlConnection
            ' allows. On failure the Finally is the only close.
            NData_Reader.Close()
            NServer_Connection.Close()

        Catch e
            MsgBox("Erro: " & e.Message & vbLf & "Fonte:" & e.Source & vbLf & "Detalhe:" & e.StackTrace)
        Finally
            If NServer_Connection IsNot Nothing Then NServer_Connection.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Loads one header by id into the header controls. The supplier name comes from the value
    ''' stored with the header, not from a new supplier lookup, so it shows the name as it was when
    ''' saved.
    ''' </summary>
    Private Sub CarregaCabeçalhoMovimento(ByVal Id As Integer)

        Dim Conection As String = "Data Source=" + TextBoxServerSql.Text + ";Initial Catalog=" + TextBoxBaseDados.Text + ";Integrated Security=true; user=" + TextBoxUserSql.Text + "; password=" + TextBoxPassSql.Text + ""
        Dim N_Select As SqlClient.SqlCommand
        Dim NServer_Connection As SqlClient.SqlConnection
        Dim NData_Reader As SqlClient.SqlDataReader
        Dim e As System.Exception

        Try

            NServer_Connection = New SqlClient.SqlConnection(Conection)
            NServer_Connection.Open()
            N_Select = New SqlClient.SqlCommand("select * from Tbl_MovimentosCab where IntId = @IntId", NServer_Connection)
            N_Select.Parameters.AddWithValue("@IntId", Id)
            NData_Reader = N_Select.ExecuteReader()

            ' When no header has this id, Read returns False and the first field read throws. The
            ' message box shows, the fields stay cleared and the id goes back to 0, so a save starts a
            ' new header instead of adding lines to one that does not exist.
            NData_Reader.Read()
            ' Both Text and Value are set from the stored date. Value is what Button1_Click saves,
            ' keeping only its date part.
            DateTimePicker1.Text = NData_Reader("DtmData")
            DateTimePicker1.Value = NData_Reader("DtmData")
            ComboBoxFornecedores.Text = NData_Reader("StrCodFornecedor")
            LabelNomeFornecedor.Text = NData_Reader("StrNomeFornecedor")
            ComboBoxDocumentos.Text = NData_Reader("StrDocumento")
            TextBoxNumDocumento.Text = NData_Reader("StrNumDocumento")
            ComboBoxResponsavel.Text = NData_Reader("StrUser")

            NData_Reader.Close()
            NServer_Connection.Close()
        Catch e
            MsgBox("Erro: " & e.Message & vbLf & "Fonte:" & e.Source & vbLf & "Detalhe:" & e.StackTrace)
            TextBoxIdMovimento.Text = 0
        Finally
            If NServer_Connection IsNot Nothing Then NServer_Connection.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Maps a nonconformity description to its id and leaves it in LabelIdConformidade.
    ''' Button1_Click saves it as the line's code and Button2_Click uses it to pick lines to delete.
    ''' With several rows of the same description, the first row the server returns wins. With none,
    ''' Read returns False, the field access throws, a message shows and the label keeps its
    ''' previous value.
    ''' </summary>
    Private Sub CarregaIdConformidade(ByVal Inconformidade As String)

        Dim Conection As String = "Data Source=" + TextBoxServerSql.Text + ";Initial Catalog=" + TextBoxBaseDados.Text + ";Integrated Security=true; user=" + TextBoxUserSql.Text + "; password=" + TextBoxPassSql.Text + ""
        Dim N_Select As SqlClient.SqlCommand
        Dim NServer_Connection As SqlClient.SqlConnection
        Dim NData_Reader As SqlClient.SqlDataReader
        Dim e As System.Exception

        Try

            NServer_Connection = New SqlClient.SqlConnection(Conection)
            NServer_Connection.Open()
            N_Select = New SqlClient.SqlCommand("select IntId from Tbl_Conformidades where StrDescricao = @StrDescricao", NServer_Connection)
            ' A missing selection arrives as Nothing and is sent as an empty string instead.
            N_Select.Parameters.AddWithValue("@StrDescricao", If(Inconformidade, ""))
            NData_Reader = N_Select.ExecuteReader()

            NData_Reader.Read()
            LabelIdConformidade.Text = NData_Reader("IntId")

            NData_Reader.Close()
            NServer_Connection.Close()
        Catch e
            MsgBox("Erro: " & e.Message & vbLf & "Fonte:" & e.Source & vbLf & "Detalhe:" & e.StackTrace)
        Finally
            If NServer_Connection IsNot Nothing Then NServer_Connection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Looks up a supplier by number and writes its name to LabelNomeFornecedor, which
    ''' Button1_Click stores with a new header. Each pass of the loop assigns the same column, so
    ''' the label ends with that row's nome whatever FieldCount is. An unknown number makes the
    ''' field access throw after a False Read: the message shows and the label keeps the old name.
    ''' </summary>
    Private Sub CarregaFornecedor(ByVal CodFornecedor As Integer)

        Dim Conection As String = "Data Source=" + TextBoxServerSql.Text + ";Initial Catalog=" + TextBoxBaseDados.Text + ";Integrated Security=true; user=" + TextBoxUserSql.Text + "; password=" + TextBoxPassSql.Text + ""
        Dim N_Select As SqlClient.SqlCommand
        Dim NServer_Connection As SqlClient.SqlConnection
        Dim NData_Reader As SqlClient.SqlDataReader
        Dim i As Integer
        Dim e As System.Exception

        Try

            NServer_Connection = New SqlClient.SqlConnection(Conection)
            NServer_Connection.Open()
            N_Select = New SqlClient.SqlCommand("select no, nome from view_fornecedores Where no= @no", NServer_Connection)
            N_Select.Parameters.AddWithValue("@no", CodFornecedor)
            NData_Reader = N_Select.ExecuteReader()

            NData_Reader.Read()
            For i = 0 To NData_Reader.FieldCount - 1
                LabelNomeFornecedor.Text = CStr(NData_Reader("nome"))
            Next

            NData_Reader.Close()
            NServer_Connection.Close()
        Catch e
            MsgBox("Erro: " & e.Message & vbLf & "Fonte:" & e.Source & vbLf & "Detalhe:" & e.StackTrace)
        Finally
            If NServer_Connection IsNot Nothing Then NServer_Connection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Refills the supplier list from view_fornecedores each time it opens, so suppliers added
    ''' meanwhile appear. Items are supplier numbers only; the name is fetched when one is picked,
    ''' through SelectedIndexChanged and CarregaFornecedor.
    ''' </summary>
    Private Sub ComboBoxFornecedores_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxFornecedores.DropDown

        Dim Conection As String = "Data Source=" + TextBoxServerSql.Text + ";Initial Catalog=" + TextBoxBaseDados.Text + ";Integrated Security=true; user=" + TextBoxUserSql.Text + "; password=" + TextBoxPassSql.Text + ""
        Dim N_Select As SqlClient.SqlCommand
        Dim NServer_Connection As SqlClient.SqlConnection
        Dim NData_Reader As SqlClient.SqlDataReader
        Dim i As Integer
        Dim e1 As System.Exception
        Dim valor As String

        Try

            NServer_Connection = New SqlClient.SqlConnection(Conection)
            NServer_Connection.Open()
            N_Select = New SqlClient.SqlCommand("select no, nome from view_fornecedores", NServer_Connection)
            NData_Reader = N_Select.ExecuteReader()

            ' The list is cleared only after the query has run, so a failure to connect or query
            ' leaves the previous items in place. A failure while reading, such as CStr on a NULL
            ' number, leaves the rows added so far.
            ComboBoxFornecedores.Items.Clear()
            While NData_Reader.Read()
                valor = String.Empty
                For i = 0 To NData_Reader.FieldCount - 1
                    valor = CStr(NData_Reader("no"))
                Next
                ComboBoxFornecedores.Items.Add(valor)
            End While

            NData_Reader.Close()
            NServer_Connection.Close()
        Catch e1
            MsgBox("Erro: " & e1.Message & vbLf & "Fonte:" & e1.Source & vbLf & "Detalhe:" & e1.StackTrace)
        Finally
            If NServer_Connection IsNot Nothing Then NServer_Connection.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Follows the supplier list's pattern but lists nmdos from view_documentos. The chosen text is
    ''' saved as the header's document type.
    ''' </summary>
    Private Sub ComboBoxDocumentos_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxDocumentos.DropDown
        Dim Conection As String = "Data Source=" + TextBoxServerSql.Text + ";Initial Catalog=" + TextBoxBaseDados.Text + ";Integrated Security=true; user=" + TextBoxUserSql.Text + "; password=" + TextBoxPassSql.Text + ""
        Dim N_Select As SqlClient.SqlCommand
        Dim NServer_Connection As SqlClient.SqlConnection
        Dim NData_Reader As SqlClient.SqlDataReader
        Dim i As Integer
        Dim e1 As System.Exception
        Dim valor As String

        Try

            NServer_Connection = New SqlClient.SqlConnection(Conection)
            NServer_Connection.Open()
            N_Select = New SqlClient.SqlCommand("select nmdos from view_documentos", NServer_Connection)
            NData_Reader = N_Select.ExecuteReader()

            ComboBoxDocumentos.Items.Clear()
            While NData_Reader.Read()
                For i = 0 To NData_Reader.FieldCount - 1
                    valor = CStr(NData_Reader("nmdos"))
                Next
                ComboBoxDocumentos.Items.Add(valor)
            End While

            NData_Reader.Close()
            NServer_Connection.Close()
        Catch e1
            MsgBox("Erro: " & e1.Message & vbLf & "Fonte:" & e1.Source & vbLf & "Detalhe:" & e1.StackTrace)
        Finally
            If NServer_Connection IsNot Nothing Then NServer_Connection.Close()
        End Try
    End Sub

    Private Sub ComboBoxFornecedores_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBoxFornecedores.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter looks up the typed supplier number. Text that is not a number looks up nothing.
            If IsNumeric(ComboBoxFornecedores.Text) Then CarregaFornecedor(CInt(ComboBoxFornecedores.Text))
        End If
    End Sub

    Private Sub ComboBoxFornecedores_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxFornecedores.SelectedIndexChanged
        ' CInt(Nothing) is 0 in Visual Basic, so with no selected item the lookup runs for
        ' supplier 0. An item that is not numeric makes CInt throw before any lookup.
        CarregaFornecedor(CInt(ComboBoxFornecedores.SelectedItem))
    End Sub

    ''' <summary>
    ''' Starts a new movement by clearing the header, the nonconformity and the grid. The date
    ''' picker and the responsible person are not cleared, so they carry over to the next header.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        LimpaMovimento()
        LimpaConformidade()
        LimpaGrelhaConformidades()
    End Sub

    ''' <summary>
    ''' Lists user names from Tbl_Utilizadores. The chosen name is stored as StrUser on the header
    ''' and on each line.
    ''' </summary>
    Private Sub ComboBoxResponsavel_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxResponsavel.DropDown
        Dim Conection As String = "Data Source=" + TextBoxServerSql.Text + ";Initial Catalog=" + TextBoxBaseDados.Text + ";Integrated Security=true; user=" + TextBoxUserSql.Text + "; password=" + TextBoxPassSql.Text + ""
        Dim N_Select As SqlClient.SqlCommand
        Dim NServer_Connection As SqlClient.SqlConnection
        Dim NData_Reader As SqlClient.SqlDataReader
        Dim i As Integer
        Dim e1 As System.Exception
        Dim valor As String

        Try

            NServer_Connection = New SqlClient.SqlConnection(Conection)
            NServer_Connection.Open()
            N_Select = New SqlClient.SqlCommand("select StrNome from Tbl_Utilizadores", NServer_Connection)
            NData_Reader = N_Select.ExecuteReader()

            ComboBoxResponsavel.Items.Clear()
            While NData_Reader.Read()
                For i = 0 To NData_Reader.FieldCount - 1
                    valor = CStr(NData_Reader("StrNome"))
                Next
                ComboBoxResponsavel.Items.Add(valor)
            End While

            NData_Reader.Close()
            NServer_Connection.Close()
        Catch e1
            MsgBox("Erro: " & e1.Message & vbLf & "Fonte:" & e1.Source & vbLf & "Detalhe:" & e1.StackTrace)
        Finally
            If NServer_Connection IsNot Nothing Then NServer_Connection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The form opens with id 0 and an empty grid with its columns, so the first save creates a
    ''' header.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LimpaConformidade()
        LimpaGrelhaConformidades()
        LimpaMovimento()
    End Sub

    ''' <summary>
    ''' Saves one nonconformity line, creating the movement header first when the form has none. The
    ''' checks run in order and stop at the first empty field, each with its own message, so nothing
    ''' is written until supplier, document, document number, nonconformity and responsible are all
    ''' filled in.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim Conection As String = "Data Source=" + TextBoxServerSql.Text + ";Initial Catalog=" + TextBoxBaseDados.Text + ";Integrated Security=true; user=" + TextBoxUserSql.Text + "; password=" + TextBoxPassSql.Text + ""

        Dim Identidade As Integer
        Dim sqlcmd As SqlClient.SqlCommand
        Dim sqlconn As SqlClient.SqlConnection
        Dim eCab As System.Exception
        Dim sqlcmdL As SqlClient.SqlCommand
        Dim sqlconnL As SqlClient.SqlConnection
        Dim eL As System.Exception

        If ComboBoxFornecedores.Text = "" Then
            MsgBox("Nao Seleccionou o Fornecedor. Seleccione e repita a operação p.f.")
        Else
            If ComboBoxDocumentos.Text = "" Then
                MsgBox("Nao Seleccionou o Documento. Seleccione e repita a operação p.f.")
            Else
                ' Empty text counts as missing, and so does numeric text equal to 0, such as "0" and
                ' "00". Other text, letters included, is a document number.
                If TextBoxNumDocumento.Text = "" OrElse IsNumeric(TextBoxNumDocumento.Text) AndAlso TextBoxNumDocumento.Text = 0 Then
                    MsgBox("Nao Seleccionou o Numero do Documento. Seleccione e repita a operação p.f.")
                Else
                    If ComboBoxConformidades.Text = "" Then
                        MsgBox("Nao Seleccionou a Inconformidade. Seleccione e repita a operação p.f.")
                    Else
                        If ComboBoxResponsavel.Text = "" Then
                            MsgBox("Nao Seleccionou o Responsavel. Seleccione e repita a operação p.f.")
                        Else
                            ' 0 means the form holds no header yet. After Button4_Click opens a
                            ' movement, or after a first save, the box holds a header id and this
                            ' block is skipped.
                            If TextBoxIdMovimento.Text = 0 Then
                                '-grava cabeçalho de movimento

                                Try
                                    sqlconn = New SqlClient.SqlConnection(Conection)
                                    sqlcmd = New SqlClient.SqlCommand()
                                    sqlcmd.CommandText = "insert into Tbl_MovimentosCab (DtmData,StrCodFornecedor,StrNomeFornecedor,StrDocumento,StrNumDocumento,StrUser) " & _
                                                            "values(@DtmData,@StrCodFornecedor,@StrNomeFornecedor,@StrDocumento,@StrNumDocumento,@StrUser)"
                                    ' Only the date part is stored, so the picker's time of day
                                    ' never reaches the table.
                                    sqlcmd.Parameters.AddWithValue("@DtmData", DateTimePicker1.Value.Date)
                                    sqlcmd.Parameters.AddWithValue("@StrCodFornecedor", ComboBoxFornecedores.Text)
                                    ' The name is whatever the last supplier lookup left in the
                                    ' label, and it is saved as it stands next to the code in
                                    ' ComboBoxFornecedores.
                                    sqlcmd.Parameters.AddWithValue("@StrNomeFornecedor", LabelNomeFornecedor.Text)
                                    sqlcmd.Parameters.AddWithValue("@StrDocumento", ComboBoxDocumentos.Text)
                                    sqlcmd.Parameters.AddWithValue("@StrNumDocumento", TextBoxNumDocumento.Text)
                                    sqlcmd.Parameters.AddWithValue("@StrUser", ComboBoxResponsavel.Text)

                                    sqlcmd.Connection = sqlconn
                                    sqlconn.Open()
                                    sqlcmd.ExecuteNonQuery()
                                    ' The new header's id is the identity this connection has just
                                    ' inserted, whatever other users insert meanwhile.
                                    Identidade = New SqlClient.SqlCommand("select @@IDENTITY", sqlconn).ExecuteScalar()
                                    sqlconn.Close()
                                Catch eCab
                                    MsgBox("Erro: " & eCab.Message & vbLf & "Fonte:" & eCab.Source & vbLf & "Detalhe:" & eCab.StackTrace)
                                    ' On a header failure nothing else is written and the id stays
                                    ' 0, so pressing save again retries the header.
                                    Exit Sub
                                Finally
                                    If sqlconn IsNot Nothing Then sqlconn.Close()
                                End Try


                                ' From here on the box holds the new header id, and later saves
                                ' skip the header block and add lines to it. Example: a first save
                                ' with id 0 inserts a header that gets, say, 57, and the box shows
                                ' 57. A second save with another nonconformity only inserts a line
                                ' with IntIdCab 57.
                                TextBoxIdMovimento.Text = Identidade

                            End If

                            '-grava linhas de conformidades.
                            '-------------------------------
                            Try
                                ' The line uses its own connection and shares no transaction with
                                ' the header. If this insert fails, the header stays in the table
                                ' and its id stays in the box, so the next save adds the line to
                                ' that header.
                                sqlconnL = New SqlClient.SqlConnection(Conection)
                                sqlcmdL = New SqlClient.SqlCommand()
                                sqlcmdL.CommandText = "insert into Tbl_MovimentosLin (IntIdCab,StrCodConformidade,StrObs,BitS_N,StrDescritivo,StrUser) " & _
                                                        "values(@IntIdCab,@StrCodConformidade,@StrObs,@BitS_N,@StrDescritivo,@StrUser)"
                                sqlcmdL.Parameters.AddWithValue("@IntIdCab", TextBoxIdMovimento.Text)
                                ' StrCodConformidade receives the id from LabelIdConformidade,
                                ' while StrDescritivo receives the description text. The grid
                                ' shows the description, and Button2_Click matches on the id.
                                sqlcmdL.Parameters.AddWithValue("@StrCodConformidade", LabelIdConformidade.Text)
                                sqlcmdL.Parameters.AddWithValue("@StrObs", TextBoxObs.Text)
                                ' BitS_N is written as True on every line inserted here.
                                sqlcmdL.Parameters.AddWithValue("@BitS_N", True)
                                sqlcmdL.Parameters.AddWithValue("@StrDescritivo", ComboBoxConformidades.Text)
                                sqlcmdL.Parameters.AddWithValue("@StrUser", ComboBoxResponsavel.Text)
                                sqlcmdL.Connection = sqlconnL
                                sqlconnL.Open()
                                sqlcmdL.ExecuteNonQuery()
                                sqlconnL.Close()
                            Catch eL
                                MsgBox("Erro: " & eL.Message & vbLf & "Fonte:" & eL.Source & vbLf & "Detalhe:" & eL.StackTrace)
                                Exit Sub
                            Finally
                                If sqlconnL IsNot Nothing Then sqlconnL.Close()
                            End Try

                            ' After a successful insert the nonconformity fields clear for the
                            ' next entry, while the header fields and the id stay. The grid is
                            ' then reloaded from the table.
                            LimpaConformidade()
                            CarregaGrelhaConformidades()
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes every line of the current movement that carries the selected nonconformity's id, so
    ''' repeated entries of one nonconformity go together. The check looks only at the combo box
    ''' text. The rows matched depend on LabelIdConformidade, which is 0 after a clear until a
    ''' selection sets it.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Dim Conection As String = "Data Source=" + TextBoxServerSql.Text + ";Initial Catalog=" + TextBoxBaseDados.Text + ";Integrated Security=true; user=" + TextBoxUserSql.Text + "; password=" + TextBoxPassSql.Text + ""
        Dim sqlcmdL As SqlClient.SqlCommand
        Dim sqlconnL As SqlClient.SqlConnection
        Dim eL As System.Exception

        If ComboBoxConformidades.Text = "" Then
            MsgBox("Nao Seleccionou a Inconformidade. Seleccione e repita a operação p.f.")
        Else
            '-elimina as linhas desta inconformidade no movimento.
            Try
                sqlconnL = New SqlClient.SqlConnection(Conection)
                sqlcmdL = New SqlClient.SqlCommand()
                ' Only lines are deleted; the header row stays even when no lines remain.
                sqlcmdL.CommandText = "delete from Tbl_MovimentosLin where IntIdCab = @IntIdCab and StrCodConformidade = @StrCodConformidade"
                sqlcmdL.Parameters.AddWithValue("@IntIdCab", TextBoxIdMovimento.Text)
                sqlcmdL.Parameters.AddWithValue("@StrCodConformidade", LabelIdConformidade.Text)
                sqlcmdL.Connection = sqlconnL
                sqlconnL.Open()
                sqlcmdL.ExecuteNonQuery()
                sqlconnL.Close()
            Catch eL
                MsgBox("Erro: " & eL.Message & vbLf & "Fonte:" & eL.Source & vbLf & "Detalhe:" & eL.StackTrace)
                Exit Sub
            Finally
                If sqlconnL IsNot Nothing Then sqlconnL.Close()
            End Try

            LimpaConformidade()
            CarregaGrelhaConformidades()
        End If
    End Sub

    ''' <summary>
    ''' Lists nonconformity descriptions. Selecting one sends it to CarregaIdConformidade to fill
    ''' LabelIdConformidade.
    ''' </summary>
    Private Sub ComboBoxConformidades_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxConformidades.DropDown
        Dim Conection As String = "Data Source=" + TextBoxServerSql.Text + ";Initial Catalog=" + TextBoxBaseDados.Text + ";Integrated Security=true; user=" + TextBoxUserSql.Text + "; password=" + TextBoxPassSql.Text + ""
        Dim N_Select As SqlClient.SqlCommand
        Dim NServer_Connection As SqlClient.SqlConnection
        Dim NData_Reader As SqlClient.SqlDataReader
        Dim i As Integer
        Dim e1 As System.Exception
        Dim valor As String

        Try

            NServer_Connection = New SqlClient.SqlConnection(Conection)
            NServer_Connection.Open()
            N_Select = New SqlClient.SqlCommand("select StrDescricao from Tbl_Conformidades", NServer_Connection)
            NData_Reader = N_Select.ExecuteReader()

            ComboBoxConformidades.Items.Clear()
            While NData_Reader.Read()
                For i = 0 To NData_Reader.FieldCount - 1
                    valor = CStr(NData_Reader("StrDescricao"))
                Next
                ComboBoxConformidades.Items.Add(valor)
            End While

            NData_Reader.Close()
            NServer_Connection.Close()
        Catch e1
            MsgBox("Erro: " & e1.Message & vbLf & "Fonte:" & e1.Source & vbLf & "Detalhe:" & e1.StackTrace)
        Finally
            If NServer_Connection IsNot Nothing Then NServer_Connection.Close()
        End Try
    End Sub

    Private Sub ComboBoxConformidades_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxConformidades.SelectedIndexChanged
        ' CStr(Nothing) stays Nothing when no item is selected, and CarregaIdConformidade then
        ' searches with an empty string.
        CarregaIdConformidade(CStr(ComboBoxConformidades.SelectedItem))
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        LimpaConformidade()
        LimpaGrelhaConformidades()
        LimpaMovimento()
        ' The id goes into TextBoxIdMovimento before loading, because CarregaGrelhaConformidades
        ' and later saves read it from there. Cancel, or an entry that is not a number, loads nothing
        ' and puts the id back to 0.
        TextBoxIdMovimento.Text = InputBox("Insira P.F. O numero do movimento a consultar:")
        If Not IsNumeric(TextBoxIdMovimento.Text) Then
            TextBoxIdMovimento.Text = 0
            Exit Sub
        End If
        ' When the header load fails it puts the box back to 0, so the grid load that follows asks
        ' for lines of id 0.
        CarregaCabeçalhoMovimento(CInt(TextBoxIdMovimento.Text))
        CarregaGrelhaConformidades()
    End Sub

    ''' <summary>
    ''' Clicking LabelOK hides the connection settings again; double-clicking Panel1 brings them
    ''' back.
    ''' </summary>
    Private Sub LabelOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelOK.Click
        EscondeValores()
    End Sub

    Private Sub Panel1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseDoubleClick
        MostraValores()
    End Sub

    ''' <summary>
    ''' Closing the form discards any entry not yet saved. Headers and lines already inserted stay
    ''' in the database.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.Close()
    End Sub

End Class
