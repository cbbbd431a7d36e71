''' <summary>
''' Promotion rules of the sale: reads the company's rules (web service or local table), runs
''' Evvavex.RegrasPromocoes over the items of the sale and writes the discounts back on them.
''' </summary>
Public Class MOD_RegrasPromocoes

    Private modiPDV As New MOD_PDV
    Private _regras As List(Of Evvavex.RegrasPromocoes.Entidades.Regras)

    ''' <summary>
    ''' Active rules of the company, read once per instance.
    ''' </summary>
    Private ReadOnly Property Regras As List(Of Evvavex.RegrasPromocoes.Entidades.Regras)
        Get
            If _regras Is Nothing Then
                Dim ds As DataSet
                If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
                    ds = modiPDV.WS.RetornaRegrasPromocoes(modiPDV.Configuracao.CodEmpresas, "")
                Else
                    ds = New MOD_DB().ConsultaSQLDataSet("SELECT * FROM TAB_RegrasPromocoes WHERE isnull(Ativo, 0) = 1 AND isnull(CodEmpresas, 0) IN (0, @CodEmpresas)", New SqlClient.SqlParameter("@CodEmpresas", modiPDV.Configuracao.CodEmpresas))
                End If
                _regras = New List(Of Evvavex.RegrasPromocoes.Entidades.Regras)
                If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
                    For Each linha As DataRow In ds.Tables(0).Rows
                        ' Columns the rules' source does not send read as empty.
                        Dim valor = Function(coluna As String) If(linha.Table.Columns.Contains(coluna), linha(coluna), DBNull.Value)
                        _regras.Add(New Evvavex.RegrasPromocoes.Entidades.Regras With {
                            .Cod = linha("Cod"), .Ativo = True,
                            .CodProdutos = CInt(modiPDV.RetornaZero(valor("CodProdutos"))),
                            .CodProdutosGrupos = If(IsDBNull(valor("CodProdutosGrupos")), Nothing, CType(valor("CodProdutosGrupos"), Integer?)),
                            .CodProdutosMarcas = CInt(modiPDV.RetornaZero(valor("CodProdutosMarcas"))),
                            .CodProdutosPrecosTipos = CInt(modiPDV.RetornaZero(valor("CodProdutosPrecosTipos"))),
                            .DataInicial = If(IsDBNull(valor("DataInicial")), Date.MinValue, valor("DataInicial")),
                            .DataFinal = If(IsDBNull(valor("DataFinal")), Date.MaxValue, valor("DataFinal")),
                            .QuantidadeMinima = modiPDV.RetornaZero(valor("QuantidadeMinima")),
                            .PrazoMaximo = If(IsDBNull(valor("PrazoMaximo")), Nothing, CType(valor("PrazoMaximo"), Integer?)),
                            .PercentualDescontoUnitario = modiPDV.RetornaZero(valor("PercentualDescontoUnitario")),
                            .ValorDescontoUnitario = modiPDV.RetornaZero(valor("ValorDescontoUnitario")),
                            .ConsiderarRegraPorProduto = modiPDV.RetornaZero(valor("ConsiderarRegraPorProduto")) <> 0})
                    Next
                End If
            End If
            Return _regras
        End Get
    End Property

    ''' <summary>
    ''' True when the company has any promotion rule to apply.
    ''' </summary>
    Public Function ValidaRegraPromocao() As Boolean
        Return Regras.Count > 0
    End Function

    ''' <summary>
    ''' True for a sale that bills a service order or an order ("OS", "PD"): the server already chose
    ''' its rules. Takes the origin or the sale itself.
    ''' </summary>
    Public Function ValidaRegraPromocaoFaturamento(ByVal OrigemOuVenda As Object) As Boolean
        Dim origem As String = If(TypeOf OrigemOuVenda Is Entidades.Venda, CType(OrigemOuVenda, Entidades.Venda).Origem, modiPDV.RetornaBranco(OrigemOuVenda))
        Return origem = "OS" OrElse origem = "PD"
    End Function

    ''' <summary>
    ''' Writes on the item the rule the server applied.
    ''' </summary>
    Public Sub GravaRegraItem(ByVal Item As Entidades.ItemVenda, ByVal CodRegrasPromocoes As Integer, ByVal CodRegrasPromocoesItemSemSaldo As Integer, ByVal PercentualDescontoRegraPromocao As Decimal, ByVal ValorDescontoUnitarioRegraPromocao As Decimal)
        Item.CodRegrasPromocoes = CodRegrasPromocoes
        Item.CodRegrasPromocoesItemSemSaldo = If(CodRegrasPromocoesItemSemSaldo > 0, CodRegrasPromocoesItemSemSaldo, Nothing)
        Item.PercentualDescontoRegraPromocao = PercentualDescontoRegraPromocao
        Item.ValorDescontoUnitarioRegraPromocao = ValorDescontoUnitarioRegraPromocao
        Item.ValorTotalDescontoRegraPromocao = ValorDescontoUnitarioRegraPromocao * Item.Quantidade
    End Sub

    ''' <summary>
    ''' Applies the rules to the items (those of the sale file when none are given) and saves them
    ''' back to the file in that case.
    ''' </summary>
    Public Sub AplicarRegras(ByVal Validar As Evvavex.RegrasPromocoes.Util.Enumerados.ValidarQuantidadeItens, Optional ByVal ItemAtual As Entidades.ItemVenda = Nothing, Optional ByVal Itens As List(Of Entidades.ItemVenda) = Nothing)
        Dim doArquivo As Boolean = Itens Is Nothing
        If doArquivo Then
            Itens = New List(Of Entidades.ItemVenda)
            Entidades.Serializacao(Of Entidades.ItemVenda).Deserialize(Itens, Entidades.Enumerados.pathArquivo.ItemVenda)
        End If

        Dim entrada = Itens.Where(Function(i) Not i.NaoValidarRegraPromocao).Select(Function(i) New Evvavex.RegrasPromocoes.Entidades.Itens With {
            .ChaveRegistro = i.Item, .CodProdutos = i.CodProdutos, .CodProdutosGrupos = i.CodProdutosGrupos, .CodProdutosMarcas = i.CodProdutosMarcas,
            .CodProdutosPrecosTipos = i.CodProdutosPrecosTipos, .Quantidade = i.Quantidade, .DescricaoProduto = i.Descricao, .ValorUnitario = i.ValorUnitario}).ToList
        Dim retorno = New Evvavex.RegrasPromocoes.RegrasPromocoes().RetornaRegrasPromocoes(entrada, Regras, Now, Validar)

        For Each item In Itens.Where(Function(i) Not i.NaoValidarRegraPromocao)
            Dim regra = retorno.FirstOrDefault(Function(r) r.ChaveRegistro = item.Item)
            If regra Is Nothing Then
                GravaRegraItem(item, 0, 0, 0, 0)
            Else
                Dim valorDesconto = If(regra.ValorDescontoUnitarioRegraPromocao, Math.Round(item.ValorUnitario * If(regra.PercentualDescontoRegraPromocao, 0D) / 100, 2))
                GravaRegraItem(item, regra.CodRegrasPromocoes, If(regra.CodRegrasPromocoesItemSemSaldo, 0), If(regra.PercentualDescontoRegraPromocao, 0D), valorDesconto)
            End If
        Next
        If doArquivo Then Entidades.Serializacao(Of Entidades.ItemVenda).Serialize(Itens, Entidades.Enumerados.pathArquivo.ItemVenda)
    End Sub

    ''' <summary>
    ''' Instalments the promotions of the sale allow: 1 when an item has a rule with a term of at
    ''' most one day, else 0 (no limit).
    ''' </summary>
    Public Function RetornaQuantidadeParcelasRegrasPromocoes() As Integer
        Dim itens As New List(Of Entidades.ItemVenda)
        Entidades.Serializacao(Of Entidades.ItemVenda).Deserialize(itens, Entidades.Enumerados.pathArquivo.ItemVenda)
        Dim codigos = itens.Where(Function(i) i.CodRegrasPromocoes > 0).Select(Function(i) i.CodRegrasPromocoes).ToList
        If codigos.Count = 0 Then Return 0
        Return If(Regras.Any(Function(r) codigos.Contains(r.Cod) AndAlso r.PrazoMaximo.HasValue AndAlso r.PrazoMaximo <= 1), 1, 0)
    End Function

End Class
