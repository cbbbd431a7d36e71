''' <summary>
''' Lists the active promotions for the text in txtProduto, in a grid fed by
''' MOD_PDV.RetornaPromocoesAtivas. ConsultaPromocoesAtivas runs once on load and again on each
''' click of the search button. It rebinds the grid, sets headers, widths and formats, and reports
''' in the msn label whether anything was found.
''' </summary>
Public Class frmPromocoesAtivas
    Dim modiPDV As New MOD_PDV

    Private Sub frmNFCeConsulta_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Activate()
        ' The label starts empty and stays so if the query returns Nothing.
        msn.Text = String.Empty
        ' Coloring errors are ignored so the query below still runs.
        Try
            Me.BackColor = modiPDV.Cor1
            btnPesquisar.BackColor = modiPDV.Cor3
            dgwConsulta.BackgroundColor = modiPDV.Cor1
            dgwConsulta.GridColor = modiPDV.Cor1
            dgwConsulta.RowsDefaultCellStyle.SelectionBackColor = modiPDV.Cor3
            dgwConsulta.RowsDefaultCellStyle.BackColor = modiPDV.Cor1
            dgwConsulta.ColumnHeadersDefaultCellStyle.BackColor = modiPDV.Cor2
        Catch ex As Exception
        End Try

        ' Runs the query at once with whatever txtProduto holds at load.
        ConsultaPromocoesAtivas()

        modiPDV.AjustarMensagemMenuFiscal(Me)
    End Sub

    Private Sub ConsultaPromocoesAtivas()
        Dim dstPromocoes As New DataSet
        dstPromocoes = modiPDV.RetornaPromocoesAtivas(txtProduto.Text)

        ' With no DataSet the grid is just cleared and msn keeps its previous text.
        If dstPromocoes Is Nothing Then
            dgwConsulta.DataSource = Nothing
            Exit Sub

        End If


        ' Removing the old columns before rebinding means the columns are built again from the new
        ' table instead of kept from an earlier binding.
        dgwConsulta.Columns.Clear()
        dgwConsulta.DataSource = dstPromocoes.Tables(0).DefaultView

        If dgwConsulta.Rows.Count > 0 Then

            dgwConsulta.Columns("Cod").HeaderText = "Cod"
            ' Cod stays in the bound data but is hidden.
            dgwConsulta.Columns("Cod").Visible = False

            dgwConsulta.Columns("GrupoProdutos").HeaderText = "Grupo de Produtos"
            dgwConsulta.Columns("GrupoProdutos").Width = 175

            dgwConsulta.Columns("Produto").HeaderText = "Produto"
            dgwConsulta.Columns("Produto").Width = 202

            dgwConsulta.Columns("DataInicial").HeaderText = "Data Inicial"
            dgwConsulta.Columns("DataInicial").Width = 70
            dgwConsulta.Columns("DataInicial").DefaultCellStyle.Format = "dd/MM/yyyy"

            dgwConsulta.Columns("DataFinal").HeaderText = "Data Final"
            dgwConsulta.Columns("DataFinal").Width = 70
            dgwConsulta.Columns("DataFinal").DefaultCellStyle.Format = "dd/MM/yyyy"

            dgwConsulta.Columns("QuantidadeMinima").HeaderText = "Qtd Mínima"
            dgwConsulta.Columns("QuantidadeMinima").Width = 75
            dgwConsulta.Columns("QuantidadeMinima").DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            ' The format shows two decimals with thousands grouping in the current culture, so
            ' 1234.5 appears as 1.234,50 under a Brazilian culture and 0 as 0,00.
            dgwConsulta.Columns("QuantidadeMinima").DefaultCellStyle.Format = "###,##0.00"

            dgwConsulta.Columns("PrazoMaximo").HeaderText = "Prazo Máx"
            dgwConsulta.Columns("PrazoMaximo").Width = 75
            dgwConsulta.Columns("PrazoMaximo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight

            dgwConsulta.Columns("PercentualDescontoUnitario").HeaderText = "% Desc"
            dgwConsulta.Columns("PercentualDescontoUnitario").Width = 60
            dgwConsulta.Columns("PercentualDescontoUnitario").DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            dgwConsulta.Columns("PercentualDescontoUnitario").DefaultCellStyle.Format = "###,##0.00"

            dgwConsulta.Columns("ValorDescontoUnitario").HeaderText = "R$ Desc"
            dgwConsulta.Columns("ValorDescontoUnitario").Width = 70
            dgwConsulta.Columns("ValorDescontoUnitario").DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            dgwConsulta.Columns("ValorDescontoUnitario").DefaultCellStyle.Format = "###,##0.00"

            msn.Text = "Promoções Ativas"

        Else
            msn.Text = "Nenhuma promoção encontrada"
            ' An empty table also unbinds the grid, leaving only the message.
            dgwConsulta.DataSource = Nothing
        End If

    End Sub

    Private Sub btnPesquisar_Click(sender As Object, e As EventArgs) Handles btnPesquisar.Click
        ' Reruns the query with the current txtProduto text.
        ConsultaPromocoesAtivas()
    End Sub
End Class
