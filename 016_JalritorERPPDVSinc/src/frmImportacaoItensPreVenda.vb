' Imports pre-sale items from an Excel sheet into the ERP through the web service. The user picks
' a file, btnImportar_Click checks its extension, and LerArquivo reads the first sheet over OLE
' DB. LerArquivo then looks up each product's price and status through modi.WS_AlvoLin, collects
' the rows in the table built by MontaDataSetItens, and sends them all in one GravaItensPreVenda
' call. The fields modi and mensagem are shared by the load, import and read steps. Minimizing
' hides the form behind a tray icon, and closing it ends the application.
Option Compare Text

Imports System.Data.OleDb
Imports System.Globalization

Public Class frmImportacaoItensPreVenda
    ''' <summary>
    ''' Gives access to connection tests, configuration and the web service. It is replaced with a
    ''' fresh instance when the settings dialog returns OK, so later imports go through the new
    ''' object.
    ''' </summary>
    Private modi As New MOD_Modulo
    ''' <summary>
    ''' Shared result text: both Load and LerArquivo overwrite it with the connection test result
    ''' before any other use.
    ''' </summary>
    Dim mensagem As String

    Private Sub frmImportacaoPreVenda_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' A failed connection test only shows the message; the form stays open and an import still
        ' retests in LerArquivo.
        mensagem = modi.TestaConexoes(False, True, True)

        If mensagem <> String.Empty Then
            MsgBox(mensagem, vbInformation, "Atenção")
            Exit Sub
        End If
    End Sub

    Private Sub frmImportacaoPreVenda_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ' The tray icon is shown on every resize, not only on minimize, and takes the window title
        ' as its text.
        NotifyIcon1.Visible = True
        NotifyIcon1.Text = Me.Text
        NotifyIcon1.BalloonTipTitle = Me.Text
        NotifyIcon1.BalloonTipText = Me.Text


        If Me.WindowState = FormWindowState.Minimized Then
            ' Hiding on minimize leaves only the tray icon; double-clicking it brings the form
            ' back.
            Me.Hide()
        End If
    End Sub

    Private Sub frmImportacaoPreVenda_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.DoubleClick
        If Me.WindowState = FormWindowState.Minimized Then
            Me.Show()
        End If

        ' Restoring removes the icon again until the next resize.
        NotifyIcon1.Visible = False
        Me.WindowState = FormWindowState.Normal
        Me.ShowInTaskbar = True
    End Sub

    Private Sub frmImportacaoPreVenda_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Closing this form ends the whole application.
        Application.Exit()
    End Sub

    Private Sub picConfiguracao_Click(sender As Object, e As EventArgs) Handles picConfiguracao.Click
        Dim box As frmConfiguracoes
        If (IsNothing(box)) Then
            box = New frmConfiguracoes

            If box.ShowDialog() = DialogResult.OK Then
                ' A new module object is created only when the settings dialog is confirmed.
                modi = New MOD_Modulo
            End If
            box.Dispose()
        End If
    End Sub

    Private Sub btnImportar_Click(sender As Object, e As EventArgs) Handles btnImportar.Click
        ' Mid is 1-based and LastIndexOf is 0-based, so +2 lands just after the dot:
        ' "C:\p\itens.xlsx" has the dot at index 10, giving Mid from 12, which is "xlsx". With no
        ' dot the result is the whole text, which fails the check below.
        Dim Extensao As String = Mid(txtArquivoImportar.Text, txtArquivoImportar.Text.LastIndexOf(".") + 2)
        If String.IsNullOrEmpty(txtArquivoImportar.Text) Then
            MsgBox("Selecione um arquivo para realizar a importação!", MsgBoxStyle.Exclamation, "Erro ao importar!")
            Exit Sub
        ElseIf (Extensao <> "xls" And (Extensao <> "xlsx")) Then
            MsgBox("Somente um arquivo XLS ou XLSX pode ser usado para realizar a importação!", MsgBoxStyle.Exclamation, "Erro ao importar!")
            Exit Sub
        End If


        mensagem = LerArquivo(Extensao)
        ' The path is cleared whatever the outcome, so a retry needs a new file selection.
        txtArquivoImportar.Text = String.Empty

        ' Any non-empty text from LerArquivo is shown as an error, including text returned by
        ' GravaItensPreVenda.
        If Not String.IsNullOrEmpty(mensagem) Then
            MsgBox(mensagem, MsgBoxStyle.Critical, "Erro ao importar!")
        Else
            MsgBox("Itens importados com sucesso!")
        End If

    End Sub

    Private Function LerArquivo(ByVal Extensao As String) As String
        mensagem = modi.TestaConexoes(False, True, True)

        If mensagem <> String.Empty Then
            Return mensagem
        End If

        Dim mensagemFinal As String = String.Empty

        Dim MyPlanilha As String = txtArquivoImportar.Text

        Dim ds As New DataSet
        Dim dtItens As New DataTable
        Dim dtItensERP As New DataTable
        Dim SQLCMDPreVendaItens As String = String.Empty

        ' Configuration must be loaded before the loop reads CodTabelaPrecoDJPDV and CodUsuario.
        modi.CarregaConfiguracoes()

        ' HDR=Yes takes the first sheet row as headers, so it must hold CodigoProduto and
        ' Quantidade. The Excel version in the string follows the extension (.xls or .xlsx).
        Dim conn As OleDbConnection = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & MyPlanilha & ";Extended Properties='" & If(Extensao = "xlsx", "Excel 12.0 Xml", "Excel 8.0") & ";HDR=Yes'")
        ' Adds the single target table, later reached as ds.Tables(0).
        MontaDataSetItens(ds)

        Try
            conn.Open()
            Dim drSchema1 As DataTable
            ' Column 2 of the schema rows is the table name, and only the first listed sheet is
            ' read.
            drSchema1 = conn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, Nothing)

            Dim mysqlcmd As New OleDbDataAdapter("Select CodigoProduto, Quantidade from [" & drSchema1.Rows(0).ItemArray(2).ToString & "]", conn)
            mysqlcmd.TableMappings.Add("Table", "TAB_PreVendaItens")
            mysqlcmd.Fill(dtItens)
            ' Drops blank or non-positive product codes. CopyToDataTable throws when no row
            ' remains, which ends in the generic error branch.
            dtItens = dtItens.Select("CodigoProduto > 0").CopyToDataTable
            dtItens.TableName = "TAB_PreVendaItens"


            For Each rw As DataRow In dtItens.Rows
                ' A zero quantity aborts the whole import; nothing has been sent yet because
                ' saving happens after the loop.
                If rw("Quantidade") = 0 Then
                    Throw New Exception("Quantidade informada para o Produto " & rw("CodigoProduto") & " é Zero.")
                End If

                SQLCMDPreVendaItens = " declare @Quantidade as NUMERIC(15,3) " & vbCrLf
                ' The invariant culture forces a dot separator, so a quantity of 2,5 read under a
                ' Portuguese culture is written as 2.5 in the SQL.
                SQLCMDPreVendaItens = SQLCMDPreVendaItens & " select @Quantidade = " & CDec(rw("Quantidade")).ToString(CultureInfo.InvariantCulture) & vbCrLf
                SQLCMDPreVendaItens = SQLCMDPreVendaItens & " declare @CodProdutosPrecosTipos as integer " & vbCrLf
                SQLCMDPreVendaItens = SQLCMDPreVendaItens & " select @CodProdutosPrecosTipos = " & modi.Configuracao.CodTabelaPrecoDJPDV & vbCrLf
                SQLCMDPreVendaItens = SQLCMDPreVendaItens & " Select prod.Cod as CodProdutos, " & vbCrLf
                SQLCMDPreVendaItens = SQLCMDPreVendaItens & " @CodProdutosPrecosTipos as CodProdutosPrecosTipos, " & vbCrLf
                SQLCMDPreVendaItens = SQLCMDPreVendaItens & modi.Configuracao.CodUsuario & " as CodUsuarios, " & vbCrLf
                SQLCMDPreVendaItens = SQLCMDPreVendaItens & " ISNULL(pre.Preco, 0) as PrecoUnitario, " & vbCrLf
                SQLCMDPreVendaItens = SQLCMDPreVendaItens & " @Quantidade as Quantidade, " & vbCrLf
                ' Total is quantity times price, cast to three decimals: 2.5 × 10.00 gives 25.000.
                SQLCMDPreVendaItens = SQLCMDPreVendaItens & " cast(@Quantidade * ISNULL(pre.Preco, 0) AS NUMERIC(15,3)) as Total, " & vbCrLf
                SQLCMDPreVendaItens = SQLCMDPreVendaItens & " ISNULL(prod.ativo, 0) as Ativo "
                SQLCMDPreVendaItens = SQLCMDPreVendaItens & " From TAB_Produtos prod " & vbCrLf
                SQLCMDPreVendaItens = SQLCMDPreVendaItens & " LEFT OUTER JOIN TAB_ProdutosPrecos pre on prod.Cod = pre.CodProdutos " & vbCrLf
                ' Filtering on pre.CodProdutosPrecosTipos drops products with no price of the
                ' configured type. Such a product yields no row and is reported as not registered.
                SQLCMDPreVendaItens += " where pre.CodProdutosPrecosTipos = @CodProdutosPrecosTipos and prod.cod = " & CLng(rw("CodigoProduto")) & vbCrLf

                dtItensERP = modi.WS_AlvoLin.GeraTabelaWeb(SQLCMDPreVendaItens)
                If dtItensERP.Rows.Count = 0 Then
                    Throw New Exception("Produto " & rw("CodigoProduto") & " não está cadastrado no ERP360.")
                End If

                ' A null ativo was mapped to 0, so it counts as inactive.
                If dtItensERP.Rows(0).Item("Ativo") = 0 Then
                    Throw New Exception("Produto " & rw("CodigoProduto") & " não está ativo no ERP360.")
                End If

                ' Only the first row returned by the web service is used for each spreadsheet
                ' line.
                Dim rwN As DataRow = ds.Tables(0).NewRow

                rwN("CodProdutos") = dtItensERP.Rows(0).Item("CodProdutos")
                rwN("CodUsuarios") = dtItensERP.Rows(0).Item("CodUsuarios")
                rwN("CodProdutosPrecosTipos") = dtItensERP.Rows(0).Item("CodProdutosPrecosTipos")
                rwN("Quantidade") = dtItensERP.Rows(0).Item("Quantidade")
                rwN("PrecoUnitario") = dtItensERP.Rows(0).Item("PrecoUnitario")
                rwN("Total") = dtItensERP.Rows(0).Item("Total")
                ds.Tables(0).Rows.Add(rwN)
            Next

            ' All items are sent in one call, only after every line passed validation.
            mensagemFinal += modi.WS_AlvoLin.GravaItensPreVenda(ds, modi.Configuracao.CodUsuario)

        Catch ex As Exception
            ' Messages containing these provider fragments are reported as a wrong file format.
            ' Any other message is passed on in full.
            If ex.Message.Contains("Nenhum valor foi fornecido") Or ex.Message.Contains("Não é possível realizar a operação") Or ex.Message.Contains("A conversão da cadeia de caracteres") Then
                mensagemFinal = "Erro: O arquivo não está no formato esperado."
            Else
                mensagemFinal = "Erro: Não foi possivel realizar a importação. " & ex.Message & " " & Environment.NewLine
            End If
        Finally
            ' Closing in Finally releases the spreadsheet even when validation threw.
            conn.Close()
        End Try

        Return mensagemFinal
    End Function

    Private Sub btnSelecionarDiretorio_Click_1(sender As Object, e As EventArgs) Handles btnArquivoImportar.Click
        Try
            ' Buttons stay disabled while the dialog is open and are re-enabled on both the normal
            ' and the error path.
            modi.DesabilitaBotoes(Me)
            txtArquivoImportar.Text = String.Empty

            ' A new dialog replaces the designer instance on each click.
            OpenFileDialog1 = New OpenFileDialog
            OpenFileDialog1.Title = "Selecione o arquivo para importar: "
            OpenFileDialog1.FileName = "Selecione uma planilha"
            OpenFileDialog1.Filter = "Planilhas Excel (*.xls, *.xlsx)|*.xls; *.xlsx"
            OpenFileDialog1.CheckFileExists = True
            OpenFileDialog1.CheckPathExists = True
            OpenFileDialog1.RestoreDirectory = True
            If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                txtArquivoImportar.Text = OpenFileDialog1.FileName
            End If
            modi.HabilitaBotoes(Me)

        Catch ex As Exception
            modi.HabilitaBotoes(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Column names match the aliases of the ERP query so rows copy across by name. The passed
    ''' DataSet is changed in place and also returned.
    ''' </summary>
    Private Function MontaDataSetItens(ByVal ds As DataSet) As DataSet
        Dim dtl As New DataTable
        dtl.Columns.Add("CodProdutos", GetType(Integer))
        dtl.Columns.Add("CodUsuarios", GetType(Integer))
        dtl.Columns.Add("CodProdutosPrecosTipos", GetType(Integer))
        dtl.Columns.Add("Quantidade", GetType(Decimal))
        dtl.Columns.Add("PrecoUnitario", GetType(Decimal))
        dtl.Columns.Add("Total", GetType(Decimal))
        dtl.TableName = "PreVendaItens"
        ds.Tables.Add(dtl)
        Return ds
    End Function

End Class
