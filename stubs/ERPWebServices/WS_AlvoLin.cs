// Stand-in for the ERP server's WS_AlvoLin SOAP service (WS_AlvoLin.asmx), which the PDV (015) and PDVSinc (016)
// call: each operation with the signature of the programs' generated proxies (a parameter only one program sends
// comes last), working on the ERP database.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace ERPWebServices
{
    /// <summary>
    /// The Authentication header as the programs send it: the PDV its token and logged user, PDVSinc a user
    /// name and password.
    /// </summary>
    [XmlRoot(Namespace = "http://tempuri.org/")]
    public class Authentication : SoapHeader
    {
        public string Token;
        public int CodUsuario;
        public string UserName;
        public string Password;
    }

    /// <summary>A blind cash count of a till, as the PDV sends it.</summary>
    [XmlType(Namespace = "http://tempuri.org/")]
    public class MV_LancamentosCaixaCego
    {
        public int Cod;
        public int CodUsuarios;
        public int CodFinanceiroBancosCaixaFechamento;
        public int CodBancos;
        public int CodEmpresas;
        public decimal ValorDinheiro;
        public decimal ValorCheque;
        public decimal ValorCartaoCredito;
        public decimal ValorCartaoDebito;
        public decimal ValorBoleto;
        public decimal ValorAPrazo;
        public decimal ValorPix;
    }

    /// <summary>The print mode the PDV sends with a withdrawal.</summary>
    [XmlType(Namespace = "http://tempuri.org/")]
    public enum ModoImpressao { PDF, WORD, EXCEL, IMAGE, _80mm, _80mmtxt }

    [WebService(Namespace = "http://tempuri.org/")]
    [WebServiceBinding(Name = "WS_AlvoLinSoap", Namespace = "http://tempuri.org/")]
    public class WS_AlvoLin : WebService
    {
        public Authentication AuthenticationValue;

        private static string Erro(Exception ex) => "Erro: " + ex.Message;

        [WebMethod]
        public bool VerificaConexao() => true;

        /// <summary>The version to install; none is newer than the caller's.</summary>
        [WebMethod]
        public string VerificaAtualizacoes(string Versao, string Protocolo, string URLSolicitacao, int CodEmpresas) => "";

        /// <summary>Contracted-plan check: no module is contracted.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public bool VerificarModuloAtivo(int modulo) => false;

        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet ConsultaSQLDataset(string SQL) => Conjunto(Banco.Tabela(SQL));

        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataTable GeraTabelaWeb(string SQL) => Banco.Tabela(SQL);

        /// <summary>Campo of the first row of SQL, or of the row of Tabela whose Cod is Chave; "" when none.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public string PegaCampo(string Tabela, string Campo, int Chave, string SQL)
        {
            try
            {
                var dt = string.IsNullOrEmpty(SQL) ? Banco.Tabela("SELECT " + Campo + " FROM " + Tabela + " WHERE Cod = @Chave", new[] { new KeyValuePair<string, object>("Chave", Chave) })
                                                   : Banco.Tabela(SQL);
                return dt.Rows.Count == 0 || dt.Rows[0][Campo] is DBNull ? "" : Convert.ToString(dt.Rows[0][Campo]);
            }
            catch (Exception ex) { return Erro(ex); }
        }

        private static KeyValuePair<string, object> P(string nome, object valor) => new KeyValuePair<string, object>(nome, valor);

        internal static DataSet Conjunto(DataTable dt)
        {
            var ds = new DataSet();
            ds.Tables.Add(dt);
            return ds;
        }

        #region Consultas da venda

        /// <summary>The user's permission Campo, from the user's own row or one of the user's groups ("0" when none).</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public string VerificaPermissoesUsuario(string Campo, string TipoCampo, int CodUsuarios)
        {
            var valor = Banco.Valor("SELECT MAX(CAST(" + Campo + " AS INT)) FROM TAB_UsuariosPermissoes WHERE CodUsuarios = @CodUsuarios " +
                                    "OR CodUsuariosGrupos IN (SELECT CodUsuariosGrupos FROM TAB_UsuariosGruposUsuarios WHERE CodUsuarios = @CodUsuarios)", new[] { P("CodUsuarios", CodUsuarios) });
            return valor == null || valor is DBNull ? "0" : Convert.ToString(valor);
        }

        /// <summary>The user whose release password this is (0 when none).</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public int VerificaSenhaLiberacao(string Login, string Senha)
        {
            var valor = Banco.Valor("SELECT Cod FROM TAB_Usuarios WHERE Login = @Login AND SenhaLiberacao = @Senha AND isnull(SenhaLiberacao, '') <> ''", new[] { P("Login", Login), P("Senha", Senha) });
            return valor == null || valor is DBNull ? 0 : Convert.ToInt32(valor);
        }

        /// <summary>
        /// Active products by code (or scale code), words of the description, reference or bar code, with the
        /// company's stock and the prices of the three price tables.
        /// </summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet RetornaProdutos(int CodEmpresas, int CodTabelaPreco, int CodProdutos, string Descricao, string CodigoBarras, string Referencia, bool Estoque, int CodTabelaPreco2, int codTabelaPreco3, bool RetornaEstoqueDisponivel, bool LerProdutoCodigoGeradoBalanca, int codClientes)
        {
            var parametros = new List<KeyValuePair<string, object>> { P("CodEmpresas", CodEmpresas), P("Tabela1", CodTabelaPreco), P("Tabela2", CodTabelaPreco2), P("Tabela3", codTabelaPreco3) };
            var estoque = "isnull((SELECT sum(est.EstoqueAtual) FROM TAB_ProdutosEstoque est WHERE est.CodProdutos = prod.Cod AND est.CodEmpresas = @CodEmpresas), 0)";
            var preco = "(SELECT TOP 1 pr.Preco FROM TAB_ProdutosPrecos pr WHERE pr.CodProdutos = prod.Cod AND pr.CodProdutosPrecosTipos = @Tabela{0})";
            var sql = "SELECT prod.Cod, prod.Descricao, prod.UnidadeVenda AS UN, " + estoque + " AS EstoqueAtual, " + estoque + " AS EstoqueDisponivel, " +
                      string.Format(preco, 1) + " AS Preco, " + string.Format(preco, 2) + " AS Preco2, " + string.Format(preco, 3) + " AS Preco3, " +
                      "isnull((SELECT mar.Descricao FROM TAB_ProdutosMarcas mar WHERE mar.Cod = prod.CodProdutosMarcas), '') AS Marca, isnull(prod.CodProdutosMarcas, 0) AS CodProdutosMarcas, prod.Referencia, prod.PermiteVendaFracionada, isnull(prod.ControlarLote, 0) AS ControlarLote, " +
                      "isnull(prod.ControlarGrade, 0) AS ControlarGrade, 0 AS ControlaLMC, isnull(prod.CodProdutosGrupos, 0) AS CodProdutosGrupos, 0 AS UsarPesoBalanca, " +
                      "0 AS KitProdutos, '' AS ObservacoesNF, isnull(prod.DescricaoReduzida, '') AS DescricaoReduzida, " +
                      "'' AS LoteSelecionar, 0.0 AS QuantidadeSelecionar, 0.0 AS PrecoSelecionar FROM TAB_Produtos prod WHERE prod.Ativo <> 0";
            if (CodProdutos != 0) { sql += " AND prod.Cod = @CodProdutos"; parametros.Add(P("CodProdutos", CodProdutos)); }
            var palavras = (Descricao ?? "").Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            if (palavras.Length > 0)
            {
                var filtro = palavras.Select((w, i) => { parametros.Add(P("D" + i, "%" + w + "%")); return i; }).ToList();
                sql += " AND ((" + string.Join(" AND ", filtro.Select(i => "prod.Descricao LIKE @D" + i)) + ") OR (" + string.Join(" AND ", filtro.Select(i => "prod.DescricaoReduzida LIKE @D" + i)) +
                       ") OR prod.Referencia LIKE @Ref)";
                parametros.Add(P("Ref", "%" + Descricao + "%"));
            }
            if (!string.IsNullOrEmpty(Referencia)) { sql += " AND prod.Referencia = @Referencia"; parametros.Add(P("Referencia", Referencia)); }
            if (!string.IsNullOrEmpty(CodigoBarras) && !LerProdutoCodigoGeradoBalanca)
            {
                sql += " AND prod.Cod IN (SELECT CodProdutos FROM TAB_ProdutosCodigoBarra WHERE CodigoBarra = @CodigoBarras)";
                parametros.Add(P("CodigoBarras", CodigoBarras));
            }
            if (Estoque) sql += " AND " + estoque + " > 0";
            return Conjunto(Banco.Tabela(sql + " ORDER BY prod.Descricao", parametros));
        }

        /// <summary>The company's stock of a product (of one lot when given).</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public decimal RetornaEstoque(int CodEmpresas, int CodProdutos, string Lote) =>
            Banco.Decimal("SELECT sum(EstoqueAtual) FROM TAB_ProdutosEstoque WHERE CodEmpresas = @CodEmpresas AND CodProdutos = @CodProdutos" + (string.IsNullOrEmpty(Lote) ? "" : " AND Lote = @Lote"),
                          new[] { P("CodEmpresas", CodEmpresas), P("CodProdutos", CodProdutos), P("Lote", Lote ?? "") });

        /// <summary>The grade cells of the product with stock in the company.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet RetornaProdutosEstoqueGrade(int CodEmpresas, int CodProdutos) =>
            Conjunto(Banco.Tabela("SELECT DISTINCT gt.Cod AS lote, gt.Linha + ' / ' + gt.Coluna AS Grade, isnull(lt.EstoqueAtual, 0) AS Estoque, isnull(lt.EstoqueAtual, 0) AS EstoqueDisponivel, " +
                                  "gt.OrdemLinha, gt.OrdemColuna FROM TAB_ProdutosGradeTipo gt INNER JOIN TAB_ProdutosEstoque lt ON lt.CodProdutos = @CodProdutos AND lt.CodEmpresas = @CodEmpresas " +
                                  "AND lt.Lote = gt.Cod WHERE isnull(lt.EstoqueAtual, 0) > 0 ORDER BY gt.OrdemColuna, gt.OrdemLinha", new[] { P("CodProdutos", CodProdutos), P("CodEmpresas", CodEmpresas) }));

        /// <summary>The product's lots with stock in the company, with their validity.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet RetornaProdutosLotes(int CodProdutos, int CodEmpresas) =>
            Conjunto(Banco.Tabela("SELECT DISTINCT CASE isnull(l.Validade, '') WHEN '' THEN est.Lote ELSE est.Lote + ' [Val.:' + convert(varchar(10), l.Validade, 103) + ']' END DescricaoLote, " +
                                  "est.Lote AS Lote, est.EstoqueAtual FROM TAB_ProdutosEstoque est LEFT OUTER JOIN TAB_ProdutosLotesDetalhes l ON l.Lote = est.Lote AND l.CodProdutos = est.CodProdutos " +
                                  "WHERE est.CodProdutos = @CodProdutos AND est.CodEmpresas = @CodEmpresas AND isnull(est.EstoqueAtual, 0) > 0 ORDER BY est.Lote", new[] { P("CodProdutos", CodProdutos), P("CodEmpresas", CodEmpresas) }));

        /// <summary>"" when the product may be sold at that price and quantity, else the reason.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public string TestaVendaProduto(int CodProdutos, decimal Quantidade, decimal ValorUnitario, int CodNaturezaOperacao, int CodEmpresas, int CodTabelaPrecoMinimo, bool ControlarSerieProduto, bool ValidaPrecoMinimo, bool ValidaEstoque, bool ValidaEstoqueDisponivel, int CodClientes, string Lote, bool PreVenda, int CodTabelaPreco, int PrazoMedio, string CodPreVendaEX, string CodPedidosItensEX, string CodOrdensServicosNewEX, bool ControlarGrade, string DataVencimento, string DataVencimentoPrazoMaximo, bool PermiteVendaValorZero, bool PermiteVendaQuantidadeZero, decimal ValorUnitarioOriginal, int CodRegrasPromocoes, decimal descontoUnitarioSenhaLiberacao, int codProdutosKitPai)
        {
            if (Banco.Tabela("SELECT Cod FROM TAB_Produtos WHERE Cod = @Cod AND Ativo <> 0", new[] { P("Cod", CodProdutos) }).Rows.Count == 0) return "Erro: Produto não encontrado ou inativo.";
            if (Quantidade <= 0 && !PermiteVendaQuantidadeZero) return "Erro: Quantidade não informada.";
            if (ValorUnitario <= 0 && !PermiteVendaValorZero) return "Erro: Valor unitário não informado.";
            if (ValidaPrecoMinimo && ValorUnitario < PegaPrecoMinimoProduto(CodProdutos, CodNaturezaOperacao, CodEmpresas, CodTabelaPrecoMinimo, CodClientes, CodTabelaPreco, codProdutosKitPai))
                return "Erro: Valor unitário abaixo do preço mínimo.";
            if ((ValidaEstoque || ValidaEstoqueDisponivel) && RetornaEstoque(CodEmpresas, CodProdutos, Lote) < Quantidade) return "Erro: Estoque insuficiente.";
            return "";
        }

        /// <summary>The product's price in the minimum price table (0 when it has none).</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public decimal PegaPrecoMinimoProduto(int codProdutos, int codNaturezaOperacao, int codEmpresas, int codTabelaPrecoMinimo, int codClientes, int codTabelaPrecoVenda, int codProdutosKitPai) =>
            Banco.Decimal("SELECT TOP 1 Preco FROM TAB_ProdutosPrecos WHERE CodProdutos = @CodProdutos AND CodProdutosPrecosTipos = @Tabela", new[] { P("CodProdutos", codProdutos), P("Tabela", codTabelaPrecoMinimo) });

        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet RetornaVendedores() =>
            Conjunto(Banco.Tabela("SELECT Cod, Descricao FROM TAB_Funcionarios WHERE isnull(Ativo, 1) = 1 ORDER BY Descricao"));

        [WebMethod, SoapHeader("AuthenticationValue")]
        public string RetornaSenhaFuncionario(int CodFuncionarios) =>
            Convert.ToString(Banco.Valor("SELECT isnull(Senha, '') FROM TAB_Funcionarios WHERE Cod = @Cod", new[] { P("Cod", CodFuncionarios) }) ?? "");

        /// <summary>Active customers by code, or else whose name, CPF or CNPJ holds Descricao and Qualquer.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet RetornaClientes(int CodClientes, string Descricao, string Qualquer)
        {
            var sql = "SELECT cli.Cod, cli.Descricao, isnull(cli.Endereco, '') AS Endereco, isnull(cid.Descricao, '') AS Cidade, isnull(cid.Estado, '') AS UF, " +
                      "isnull(cli.CPF, '') AS CPF, isnull(cli.CNPJ, '') AS CNPJ, '' AS Telefone " +
                      "FROM TAB_Clientes cli LEFT JOIN TAB_Cidades cid ON cid.Cod = cli.CodCidades WHERE isnull(cli.Ativo, 1) = 1" +
                      (CodClientes > 0 ? " AND cli.Cod = @Cod" : " AND (cli.Descricao LIKE @Qualquer OR cli.CPF LIKE @Qualquer OR cli.CNPJ LIKE @Qualquer)");
            return Conjunto(Banco.Tabela(sql + " ORDER BY cli.Descricao", new[] { P("Cod", CodClientes), P("Qualquer", "%" + Descricao + Qualquer + "%") }));
        }

        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet DadosCliente(int CodClientes) => Banco.Carrega("TAB_Clientes", ("Cod", CodClientes));

        /// <summary>The operation nature (all when Cod is 0).</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet RetornaNaturezas(int Cod, int CodEmpresas, int CodUsuarios) =>
            Cod == 0 ? Banco.Carrega("TAB_NaturezaOperacao") : Banco.Carrega("TAB_NaturezaOperacao", ("Cod", Cod));

        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet RetornaCondicoes(int Cod) =>
            Conjunto(Banco.Tabela("SELECT Cod, Descricao, Parcelas, TaxaJuros, IntervaloDias, 0 AS Carencia FROM TAB_Condicoes WHERE Cod = @Cod", new[] { P("Cod", Cod) }));

        /// <summary>The customer's credit limit less the open titles and this sale.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public decimal RetornaLimiteCredito(int codClientes, decimal ValorVenda) => LimiteCredito(codClientes) - RetornaSaldoDevedor(codClientes, 0, 0) - ValorVenda;

        private static decimal LimiteCredito(int codClientes) =>
            Banco.Decimal("SELECT isnull(LimiteCredito, 0) FROM TAB_Clientes WHERE Cod = @Cod", new[] { P("Cod", codClientes) });

        /// <summary>What the customer owes on open titles, those overdue more than the tolerance days apart.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public decimal RetornaSaldoDevedor(int CodClientes, int ToleranciaAtrazoTitulos, int tipoDiasToleranciaAtrasoTitulos) =>
            Banco.Decimal("SELECT sum(isnull(Valor, 0) - isnull(ValorPago, 0)) FROM TAB_FinanceiroTitulos WHERE CodClientes = @Cod AND isnull(Valor, 0) > isnull(ValorPago, 0)",
                          new[] { P("Cod", CodClientes) });

        /// <summary>
        /// The customer's financial position as the closing screen lists it: open titles, overdue titles, credit
        /// limit and what is left of it (Descricao, Valor, Cor, DescricaoAjuda).
        /// </summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataTable CarregaDadosPosicaoCliente(int CodClientes)
        {
            var titulos = Banco.Tabela("SELECT isnull(Valor, 0) - isnull(ValorPago, 0) AS Saldo, DataVencimento FROM TAB_FinanceiroTitulos WHERE CodClientes = @Cod AND isnull(Valor, 0) > isnull(ValorPago, 0)",
                                       new[] { P("Cod", CodClientes) }).Rows.Cast<DataRow>().ToList();
            var valorLimite = LimiteCredito(CodClientes);
            var aberto = titulos.Sum(t => Convert.ToDecimal(t["Saldo"]));
            var vencidos = titulos.Where(t => !(t["DataVencimento"] is DBNull) && Convert.ToDateTime(t["DataVencimento"]) < DateTime.Today).ToList();
            // The ERP answers the amounts as text, formatted the Brazilian way.
            var dt = new DataTable("PosicaoCliente");
            dt.Columns.Add("Descricao");
            dt.Columns.Add("Valor");
            dt.Columns.Add("Cor");
            dt.Columns.Add("DescricaoAjuda");
            dt.Rows.Add("Títulos em aberto (" + titulos.Count + ")", aberto.ToString("N2", Banco.Brasil), "DeepSkyBlue", "Soma do saldo dos títulos a receber do cliente");
            dt.Rows.Add("Títulos vencidos (" + vencidos.Count + ")", vencidos.Sum(t => Convert.ToDecimal(t["Saldo"])).ToString("N2", Banco.Brasil), vencidos.Count > 0 ? "Red" : "Green", "Soma do saldo dos títulos vencidos");
            dt.Rows.Add("Limite de crédito", valorLimite.ToString("N2", Banco.Brasil), "", "");
            dt.Rows.Add("Limite disponível", (valorLimite - aberto).ToString("N2", Banco.Brasil), valorLimite - aberto < 0 ? "Red" : "Green", "Limite de crédito menos os títulos em aberto");
            return dt;
        }

        /// <summary>The company's active promotion rules (of the products listed, when given).</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet RetornaRegrasPromocoes(int CodEmpresas, string CodProdutos)
        {
            var produtos = (CodProdutos ?? "").Split(new[] { ',', ';' }, StringSplitOptions.RemoveEmptyEntries).Select(c => int.TryParse(c.Trim(), out var n) ? n : 0).ToList();
            return Conjunto(Banco.Tabela("SELECT * FROM TAB_RegrasPromocoes WHERE isnull(Ativo, 0) = 1 AND (NOT EXISTS (SELECT 1 FROM TAB_RegrasPromocoesEmpresas e WHERE e.CodRegrasPromocoes = TAB_RegrasPromocoes.Cod) OR EXISTS (SELECT 1 FROM TAB_RegrasPromocoesEmpresas e WHERE e.CodRegrasPromocoes = TAB_RegrasPromocoes.Cod AND e.CodEmpresas = @CodEmpresas))" +
                                         (produtos.Count > 0 ? " AND CodProdutos IN (" + string.Join(", ", produtos) + ")" : ""), new[] { P("CodEmpresas", CodEmpresas) }));
        }

        /// <summary>The active promotions, of products whose description holds Produto.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet RetornaPromocoesAtivas(int CodEmpresas, string Produto) =>
            Conjunto(Banco.Tabela("SELECT reg.*, isnull(pro.Descricao, '') AS Produto FROM TAB_RegrasPromocoes reg LEFT JOIN TAB_Produtos pro ON pro.Cod = reg.CodProdutos " +
                                  "WHERE isnull(reg.Ativo, 0) = 1 AND (NOT EXISTS (SELECT 1 FROM TAB_RegrasPromocoesEmpresas e WHERE e.CodRegrasPromocoes = reg.Cod) OR EXISTS (SELECT 1 FROM TAB_RegrasPromocoesEmpresas e WHERE e.CodRegrasPromocoes = reg.Cod AND e.CodEmpresas = @CodEmpresas)) AND (@Produto = '' OR pro.Descricao LIKE @Filtro)",
                                  new[] { P("CodEmpresas", CodEmpresas), P("Produto", Produto ?? ""), P("Filtro", "%" + Produto + "%") }));

        #endregion

        #region Cargas do terminal (sincronização)

        // Each load answers the rows of the ERP table it names, filtered by its arguments (Banco.Carrega).
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet CarregaConfiguradorGeral() => Banco.Carrega("TAB_ConfiguradorGeral");
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet CarregaEmpresa(int CodEmpresa, DateTime DataUltima, bool certificadosDigitaisEmpresasConvertidos) => Banco.Carrega("TAB_Empresas", ("Cod", CodEmpresa), ("DataUltima", DataUltima));
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet CarregaNaturezaOperacaoEmpresas(int CodEmpresa) => Banco.Carrega("TAB_EmpresasNaturezaOperacao", ("CodEmpresas", CodEmpresa));
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet CarregaBancos(DateTime DataUltima) => Banco.Carrega("TAB_Bancos", ("DataUltima", DataUltima));
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet CarregaBancosEmpresas(DateTime DataUltima) => Banco.Carrega("TAB_BancosEmpresas", ("DataUltima", DataUltima));
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet CarregaBandeirasCartao(int CodEmpresas) => Banco.Carrega("TAB_BandeirasCartao", ("CodEmpresas", CodEmpresas));
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet CarregaCidades(DateTime DataUltima) => Banco.Carrega("TAB_Cidades", ("DataUltima", DataUltima));
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet CarregaClientes(DateTime DataUltima) => Banco.Carrega("TAB_Clientes", ("DataUltima", DataUltima));
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet CarregaClientesFuncionarios(DateTime DataUltima) => Banco.Carrega("TAB_ClientesFuncionarios", ("DataUltima", DataUltima));
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet CarregaFuncionarios(DateTime DataUltima) => Banco.Carrega("TAB_Funcionarios", ("DataUltima", DataUltima));
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet CarregaNaturezas(DateTime DataUltima) => Banco.Carrega("TAB_NaturezaOperacao", ("DataUltima", DataUltima));
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet CarregaCondicoes(int codEmpresas) => Banco.Carrega("TAB_Condicoes", ("CodEmpresas", codEmpresas));
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet CarregaGruposProdutos(DateTime DataUltima) => Banco.Carrega("TAB_ProdutosGrupos", ("DataUltima", DataUltima));
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet CarregaProdutos(DateTime DataUltima, int codEmpresas) => Banco.Carrega("TAB_Produtos", ("DataUltima", DataUltima), ("CodEmpresas", codEmpresas));
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet CarregaProdutosOrigemEmpresa(int codEmpresas) => Banco.Carrega("TAB_ProdutosOrigemEmpresa", ("CodEmpresas", codEmpresas));
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet CarregaCodigoBarra(DateTime DataUltima) => Banco.Carrega("TAB_ProdutosCodigoBarra", ("DataUltima", DataUltima));
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet CarregaProdutosGradeTipo(DateTime DataUltima) => Banco.Carrega("TAB_ProdutosGradeTipo", ("DataUltima", DataUltima));
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet CarregaEstoque(DateTime DataUltima, int CodEmpresas) => Banco.Carrega("TAB_ProdutosEstoque", ("DataUltima", DataUltima), ("CodEmpresas", CodEmpresas));
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet CarregaProdutosLotesDetalhes(DateTime DataUltima) => Banco.Carrega("TAB_ProdutosLotesDetalhes", ("DataUltima", DataUltima));
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet CarregaRegrasPromocoes(DateTime DataUltima, int CodEmpresas) => Banco.Carrega("TAB_RegrasPromocoes", ("DataUltima", DataUltima), ("CodEmpresas", CodEmpresas));
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet CarregaUsuarios(DateTime DataUltima) => Banco.Carrega("TAB_Usuarios", ("DataUltima", DataUltima));
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet CarregaUsuariosGrupos(DateTime DataUltima) => Banco.Carrega("TAB_UsuariosGruposUsuarios", ("DataUltima", DataUltima));
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet CarregaUsuariosPermissoes(DateTime DataUltima) => Banco.Carrega("TAB_UsuariosPermissoes", ("DataUltima", DataUltima));
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet CarregaUsuariosBancos(DateTime DataUltima) => Banco.Carrega("TAB_UsuariosBancos", ("DataUltima", DataUltima));
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet CarregaUsuariosFuncionarios(DateTime DataUltima) => Banco.Carrega("TAB_UsuariosFuncionarios", ("DataUltima", DataUltima));
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet CarregaUsuariosCondicoes(int codEmpresas) => Banco.Carrega("TAB_UsuariosCondicoes", ("CodEmpresas", codEmpresas));
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet CarregaNaturezaOperacaoUsuarios(DateTime DataUltima) => Banco.Carrega("TAB_UsuariosNaturezaOperacao", ("DataUltima", DataUltima));
        /// <summary>The prices of the price table, or of every table when TodosCodProdutosPrecosTipos is set.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet CarregaPrecos(DateTime DataUltima, int CodEmpresas, int CodProdutosPrecosTipos, string TodosCodProdutosPrecosTipos) =>
            string.IsNullOrEmpty(TodosCodProdutosPrecosTipos) ? Banco.Carrega("TAB_ProdutosPrecos", ("DataUltima", DataUltima), ("CodEmpresas", CodEmpresas), ("CodProdutosPrecosTipos", CodProdutosPrecosTipos))
                                                              : Banco.Carrega("TAB_ProdutosPrecos", ("DataUltima", DataUltima), ("CodEmpresas", CodEmpresas));

        #endregion

        #region Envio do terminal (sincronização)

        /// <summary>
        /// Queues a terminal's sale in the ERP's sales to sync (TAB_SincVendas, with its items, payments and lots by
        /// IDVenda), which PDVSinc turns into invoices; a sale already there is refused.
        /// </summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public string GravaSinvVenda(int CodEmpresas, int CodClientes, string DescricaoCliente, string CNPJCPFCliente, int CodFuncionarios, string DataEmissao, string NumeroNota, string Serie, string Modelo, string Especie, int CodNaturezaOperacao, string ValorTotalProduto, string ValorTotalServico, string ValorTotalNota, string DescontoValor, string DescontoPercentual, string AcrescimoValor, string AcrescimoPercentual, string ValorBaseICM, string ValorICM, string ValorICMIsento, string ValorICMOutras, string ValorISSQN, string MensagemNota, int CodTerminal, string DataHoravenda, string DataHoraFaturamento, string DataHoraEntrega, string IDVenda, string NFeID, string NFeProtocoloEnvio, string NFeProtocoloCancelamento, string NFeLote, int NFeContingencia, string NFeTipoAmbiente, string NFeDataRecebimento, string NFeXMLDistribuicao, DataSet dsPedidosItens, DataSet dsFormasPagamento, string UsuarioLiberacaoLimiteCredito, int CodUsuariosCriacao, decimal ValorFrete, string DescricaoTransportador, string UsuarioLiberacaoSaldoDevedor, int CodPreVenda, DataSet dsPedidosItensLotes, int EmailEnviado, bool NaoEnviaCpfCnpjSefaz, int codNumericoChaveAcesso, int CFeNumero, string SerieEquipamentoSat, string CfeAssinaturaQrCode, string CfeXml, string CFeXmlCancelamento, int CodFuncionariosAuxiliar, int CodSincCaixaFechamento)
        {
            try
            {
                if (string.IsNullOrEmpty(IDVenda)) IDVenda = Guid.NewGuid().ToString();
                else if (Banco.Tabela("SELECT Cod FROM TAB_SincVendas WHERE IDVenda = @IDVenda", new[] { P("IDVenda", IDVenda) }).Rows.Count > 0)
                    return "Erro: Venda " + IDVenda + " já existe no servidor.";
                var data = DateTime.TryParse(DataEmissao, Banco.Brasil, System.Globalization.DateTimeStyles.None, out var d) ? d : DateTime.Now;
                Banco.Insere("TAB_SincVendas", new Dictionary<string, object>
                {
                    ["IDVenda"] = IDVenda, ["CodEmpresas"] = CodEmpresas, ["CodClientes"] = CodClientes, ["DescricaoCliente"] = DescricaoCliente, ["CNPJCPFCliente"] = CNPJCPFCliente,
                    ["CodFuncionarios"] = CodFuncionarios, ["DataEmissao"] = data.Date, ["HoraEmissao"] = data.ToString("HH:mm"), ["NumeroNota"] = NumeroNota, ["Serie"] = Serie, ["Modelo"] = Modelo,
                    ["Especie"] = Especie, ["CodNaturezaOperacao"] = CodNaturezaOperacao, ["ValorTotalProduto"] = Banco.Numero(ValorTotalProduto), ["ValorTotalServico"] = Banco.Numero(ValorTotalServico),
                    ["ValorTotalNota"] = Banco.Numero(ValorTotalNota), ["ValorDesconto"] = Banco.Numero(DescontoValor), ["PercentualDesconto"] = Banco.Numero(DescontoPercentual), ["ValorAcrescimo"] = Banco.Numero(AcrescimoValor),
                    ["PercentualAcrescimo"] = Banco.Numero(AcrescimoPercentual), ["ValorBaseICM"] = Banco.Numero(ValorBaseICM), ["ValorICM"] = Banco.Numero(ValorICM), ["ValorICMIsento"] = Banco.Numero(ValorICMIsento),
                    ["ValorICMOutras"] = Banco.Numero(ValorICMOutras), ["ValorISSQN"] = Banco.Numero(ValorISSQN), ["MensagemNota"] = MensagemNota, ["CodTerminal"] = CodTerminal, ["DataHoraVenda"] = DataHoravenda,
                    ["DataHoraFaturamento"] = DataHoraFaturamento, ["DataHoraEntrega"] = DataHoraEntrega, ["NFeID"] = NFeID, ["NFeProtocoloEnvio"] = NFeProtocoloEnvio,
                    ["NFeProtocoloCancelamento"] = NFeProtocoloCancelamento, ["NFeLote"] = NFeLote, ["NFeContingencia"] = NFeContingencia, ["NFeTipoAmbiente"] = NFeTipoAmbiente,
                    ["NFeDataRecebimento"] = NFeDataRecebimento, ["NFeXMLDistribuicao"] = NFeXMLDistribuicao, ["CodUsuariosCriacao"] = CodUsuariosCriacao, ["ValorFrete"] = ValorFrete, ["DescricaoTransportador"] = DescricaoTransportador,
                    ["CodPreVenda"] = CodPreVenda, ["EmailEnviado"] = EmailEnviado, ["AlvoLin"] = "True", ["Cancelamento"] = false, ["Atualizado"] = false
                });
                foreach (var linha in Banco.Linhas(dsPedidosItens))
                {
                    var item = Banco.Valores(linha);
                    item["IDVenda"] = IDVenda;
                    Apelido(item, "Unitario", "Preco");
                    Apelido(item, "Unitario", "ValorUnitario");
                    Apelido(item, "Total", "ValorTotal");
                    Banco.Insere("TAB_SincVendasItens", item);
                }
                foreach (var linha in Banco.Linhas(dsFormasPagamento))
                {
                    var parcela = new Dictionary<string, object>(Banco.Valores(linha)) { ["IDVenda"] = IDVenda };
                    if (parcela.TryGetValue("Data", out var dataParcela) && dataParcela is string texto)
                        parcela["Data"] = DateTime.TryParse(texto, Banco.Brasil, System.Globalization.DateTimeStyles.None, out var dp) ? (object)dp : DBNull.Value;
                    Banco.Insere("TAB_SincVendasFormasPagamento", parcela);
                }
                // The terminal's lots name their item by its code there (CodPreVendaItens): the queue keeps its product.
                var produtos = Banco.Linhas(dsPedidosItens).Where(l => l.Table.Columns.Contains("Cod")).ToDictionary(l => Convert.ToString(l["Cod"]), l => l["CodProdutos"]);
                foreach (var linha in Banco.Linhas(dsPedidosItensLotes))
                {
                    var lote = new Dictionary<string, object>(Banco.Valores(linha), StringComparer.OrdinalIgnoreCase) { ["IDVenda"] = IDVenda };
                    if (!lote.ContainsKey("CodProdutos") && lote.TryGetValue("CodPreVendaItens", out var item) && produtos.TryGetValue(Convert.ToString(item), out var produto)) lote["CodProdutos"] = produto;
                    Banco.Insere("TAB_SincVendasItensLote", lote);
                }
                return "";
            }
            catch (Exception ex) { return Erro(ex); }
        }

        /// <summary>Marks a queued sale cancelled, to be cancelled by PDVSinc.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public string GravaSincVendaCancelada(string idVenda, string nfeProtocoloCancelamento, string xmlCancelamento, string motivo, bool denegada, int codUsuariosCriacao)
        {
            try
            {
                return Banco.Executa("UPDATE TAB_SincVendas SET Cancelamento = 1, Atualizado = 0, NFeProtocoloCancelamento = @Protocolo WHERE IDVenda = @IDVenda",
                                     new[] { P("Protocolo", nfeProtocoloCancelamento ?? ""), P("IDVenda", idVenda) }) == 0 ? "Erro: Venda " + idVenda + " não encontrada no servidor." : "";
            }
            catch (Exception ex) { return Erro(ex); }
        }

        /// <summary>Opens the terminal's till in the ERP and answers its code there.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public string GravaSincCaixaFechamento_Abertura(string idGuid, int codEmpresas, int codBancos, DateTime dataAbertura, string horaMinAbertura, int codUsuariosCriacao, DateTime dataCriacao)
        {
            try
            {
                var existente = Banco.Valor("SELECT Cod FROM TAB_FinanceiroBancosCaixaFechamento WHERE IDGuid = @IDGuid", new[] { P("IDGuid", idGuid) });
                if (existente != null && !(existente is DBNull)) return Convert.ToString(existente);
                return Banco.Insere("TAB_FinanceiroBancosCaixaFechamento", new Dictionary<string, object>
                {
                    ["IDGuid"] = idGuid, ["CodEmpresas"] = codEmpresas, ["CodBancos"] = codBancos, ["DataAbertura"] = dataAbertura, ["HoraAbertura"] = horaMinAbertura,
                    ["CodUsuariosCriacao"] = codUsuariosCriacao, ["DataCriacao"] = dataCriacao, ["Status"] = 1
                }).ToString();
            }
            catch (Exception ex) { return Erro(ex); }
        }

        [WebMethod, SoapHeader("AuthenticationValue")]
        public string GravaSincCaixaFechamento_Fechamento(int codSincCaixaFechamento, int status, DateTime? dataFechamento, string horaMinFechamento)
        {
            try
            {
                return Banco.Executa("UPDATE TAB_FinanceiroBancosCaixaFechamento SET Status = @Status, DataFechamento = @Data, HoraFechamento = @Hora WHERE Cod = @Cod",
                                     new[] { P("Status", status), P("Data", dataFechamento), P("Hora", horaMinFechamento), P("Cod", codSincCaixaFechamento) }) == 0
                    ? "Erro: Caixa " + codSincCaixaFechamento + " não encontrado." : "";
            }
            catch (Exception ex) { return Erro(ex); }
        }

        [WebMethod, SoapHeader("AuthenticationValue")]
        public string GravaSincCaixaFechamentoLancamento(string idGuid, int codSincCaixaFechamento, DateTime data, string hora, decimal valor, string observacao, bool tipoSangriaSuprimento, int tipoLancamento)
        {
            try
            {
                return Banco.Insere("TAB_FinanceiroBancosCaixaFechamentoLancamento", new Dictionary<string, object>
                {
                    ["IDGuid"] = idGuid, ["CodFinanceiroBancosCaixaFechamento"] = codSincCaixaFechamento, ["Data"] = data, ["Hora"] = hora, ["Valor"] = valor, ["Observacao"] = observacao,
                    ["TipoSangriaSuprimento"] = tipoSangriaSuprimento, ["TipoLancamento"] = tipoLancamento
                }).ToString();
            }
            catch (Exception ex) { return Erro(ex); }
        }

        [WebMethod, SoapHeader("AuthenticationValue")]
        public string GravaSincCaixaCego(string idGuid, int codSincCaixaFechamento, int codUsuarios, int codBancos, int codEmpresas, decimal valorDinheiro, decimal valorCheque, decimal valorCartaoCredito, decimal valorCartaoDebito, decimal valorAPrazo, decimal valorPix)
        {
            try
            {
                return Banco.Insere("TAB_FinanceiroBancosCaixaCego", new Dictionary<string, object>
                {
                    ["IDGuid"] = idGuid, ["CodFinanceiroBancosCaixaFechamento"] = codSincCaixaFechamento, ["CodUsuarios"] = codUsuarios, ["CodBancos"] = codBancos, ["CodEmpresas"] = codEmpresas,
                    ["ValorDinheiro"] = valorDinheiro, ["ValorCheque"] = valorCheque, ["ValorCartaoCredito"] = valorCartaoCredito, ["ValorCartaoDebito"] = valorCartaoDebito,
                    ["ValorAPrazo"] = valorAPrazo, ["ValorPix"] = valorPix
                }).ToString();
            }
            catch (Exception ex) { return Erro(ex); }
        }

        #endregion

        #region Notas, pedidos e itens de pré-venda (PDVSinc)

        /// <summary>Records a sale as an invoice of the ERP and answers its number.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public string GravaCupomNFCe(int CodEmpresas, int CodClientes, string DescricaoCliente, string CNPJCPFCliente, string DataEmissao, string HoraEmissao, string NumeroNota, string Serie, int CodNaturezaOperacao, string DataSaida, string HoraSaida, string Especie, int CodFuncionarios, decimal DescontoValor, decimal AcrescimoValor, string MensagemNota, int CodTerminal, string CodPreVenda, DataSet dsItens, DataSet dsFormasPagamento, string Origem, string DataHoraVenda, string DataHoraFaturamento, string DataHoraEntrega, bool GerarNFCe, string NFeID, string NFeProtocoloEnvio, string NFeProtocoloCancelamento, string NFeLote, string NFeContingencia, string NFeTipoAmbiente, string NFeDataRecebimento, string NFeXMLDistribuicao, DataSet dsItensLote, bool SincronizaCupom, bool NaoBloquearVendaTitulosAtrasados, decimal ValorFrete, string Transportador, bool ValidaPrecoMinimo, bool VendaInterestadualRetiradaPresencial, string IDValePresente, bool OrigemNotaMobile, int CodECF, int CCF, bool enviaEmail, int EmailEnviado, int codCondicoes, bool NaoEnviaCpfCnpjSefaz, int codNumericoChaveAcesso, int validarQuantidadeItensRegraPromocoes, int CodFuncionarioAuxiliar, bool RetornarApenasNumeroNota, int CodEmpresasTransferencia, bool testaVendaTEF, int CodUsuario)
        {
            return GravaNota(new Dictionary<string, object>
            {
                ["CodEmpresas"] = CodEmpresas, ["CodClientes"] = CodClientes, ["NomeCli"] = DescricaoCliente, ["CNPJCPFCliente"] = CNPJCPFCliente, ["DataEmissao"] = DataEmissao,
                ["HoraEmissao"] = HoraEmissao, ["NumeroNota"] = NumeroNota, ["Serie"] = Serie, ["CodNaturezaOperacao"] = CodNaturezaOperacao, ["Especie"] = Especie, ["CodVendedor"] = CodFuncionarios,
                ["ValorDesconto"] = DescontoValor, ["ValorAcrescimo"] = AcrescimoValor, ["ValorFrete"] = ValorFrete, ["MensagemNota"] = MensagemNota, ["CodTerminal"] = CodTerminal, ["NFeID"] = NFeID,
                ["NFeProtocoloEnvio"] = NFeProtocoloEnvio, ["CodVendedorAuxiliar"] = CodFuncionarioAuxiliar, ["CodUsuariosCriacao"] = CodUsuario != 0 ? CodUsuario : AuthenticationValue?.CodUsuario ?? 0,
                ["Modelo"] = "65"
            }, dsItens, dsFormasPagamento, dsItensLote);
        }

        /// <summary>
        /// Writes an invoice (TAB_Notas, its items, payments and lots) numbered as given, or next in its company and
        /// series, in the city of its client, and answers its number; a number already used is refused.
        /// </summary>
        internal static string GravaNota(Dictionary<string, object> nota, DataSet itens, DataSet pagamentos, DataSet lotes)
        {
            try
            {
                var filtro = new[] { P("CodEmpresas", nota["CodEmpresas"]), P("Serie", Convert.ToString(nota["Serie"]) ?? "") };
                if (!long.TryParse(Convert.ToString(nota["NumeroNota"]), out var numero) || numero == 0)
                    numero = Convert.ToInt64(Banco.Valor("SELECT isnull(max(NumeroNota), 0) + 1 FROM TAB_Notas WHERE CodEmpresas = @CodEmpresas AND Serie = @Serie", filtro));
                else if (Banco.Tabela("SELECT Cod FROM TAB_Notas WHERE CodEmpresas = @CodEmpresas AND Serie = @Serie AND NumeroNota = @Numero", filtro.Concat(new[] { P("Numero", numero) })).Rows.Count > 0)
                    return "Erro: Nota " + numero + " da série " + nota["Serie"] + " já existe.";
                nota["NumeroNota"] = numero;
                nota["DataEmissao"] = DateTime.TryParse(Convert.ToString(nota["DataEmissao"]), Banco.Brasil, System.Globalization.DateTimeStyles.None, out var data) ? data : DateTime.Now;
                nota["Situacao"] = "N";
                nota["EmissaoPropria"] = "S";
                nota["CodCidades"] = Banco.Valor("SELECT CodCidades FROM TAB_Clientes WHERE Cod = @Cod", new[] { P("Cod", nota["CodClientes"]) });
                var linhas = Banco.Linhas(itens).ToList();
                nota["ValorTotalProduto"] = linhas.Sum(l => ValorDe(l, "ValorTotal", "Total"));
                nota["ValorContabil"] = (decimal)nota["ValorTotalProduto"] - Convert.ToDecimal(nota.TryGetValue("ValorDesconto", out var desconto) ? desconto : 0) +
                                        Convert.ToDecimal(nota.TryGetValue("ValorAcrescimo", out var acrescimo) ? acrescimo : 0) + Convert.ToDecimal(nota.TryGetValue("ValorFrete", out var frete) ? frete : 0);
                var codNotas = Banco.Insere("TAB_Notas", nota);
                var codItens = new Dictionary<object, int>();
                foreach (var linha in linhas)
                {
                    var item = Banco.Valores(linha);
                    item["CodNotas"] = codNotas;
                    Apelido(item, "ValorUnitario", "Unitario");
                    Apelido(item, "ValorUnitario", "ValorUnidade");
                    Apelido(item, "ValorUnitario", "Preco");
                    Apelido(item, "ValorTotal", "Total");
                    Apelido(item, "QuantidadeLiquida", "Quantidade");
                    var codItem = Banco.Insere("TAB_NotasItens", item);
                    codItens[item.TryGetValue("CodProdutos", out var produto) ? Convert.ToString(produto) : ""] = codItem;
                    codItens["Item " + (item.TryGetValue("Item", out var i) && !(i is DBNull) ? Convert.ToInt32(i) : linhas.IndexOf(linha) + 1)] = codItem;
                }
                foreach (var linha in Banco.Linhas(pagamentos))
                {
                    var pagamento = new Dictionary<string, object>(Banco.Valores(linha), StringComparer.OrdinalIgnoreCase) { ["CodNotas"] = codNotas };
                    Apelido(pagamento, "Tipo", "CodFormasPagamento");
                    Banco.Insere("TAB_NotasFormasPagamento", pagamento);
                }
                // A lot names its item by product (PDVSinc) or by item number (the PDV).
                string Chave(DataRow l) => l.Table.Columns.Contains("CodProdutos") ? Convert.ToString(l["CodProdutos"]) : l.Table.Columns.Contains("Item") ? "Item " + l["Item"] : "";
                foreach (var linha in Banco.Linhas(lotes).Where(l => codItens.ContainsKey(Chave(l))))
                    Banco.Insere("TAB_NotasItensLote", new Dictionary<string, object>(Banco.Valores(linha), StringComparer.OrdinalIgnoreCase) { ["CodNotasItens"] = codItens[Chave(linha)] });
                return numero.ToString();
            }
            catch (Exception ex) { return Erro(ex); }
        }

        /// <summary>Records an order (TAB_Pedidos and its items) and answers its code.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public string GravaPedido(int CodEmpresas, int CodPedidos, int Numero, DateTime DataEmissao, char TipoPedido, int Status, int CodClientes, int CodNaturezaOperacao, int CodFuncionarios, string Observacoes, string NumeroOrigem, int CodBancos, int TipoFrete, decimal ValorFrete, int TipoEntrega, DataSet dsItens, int CodCondicoes, int CodUsuario)
        {
            try
            {
                var itens = Banco.Linhas(dsItens).ToList();
                var cod = Banco.Insere("TAB_Pedidos", new Dictionary<string, object>
                {
                    ["CodEmpresas"] = CodEmpresas, ["Numero"] = Numero, ["DataEmissao"] = DataEmissao, ["Data"] = DataEmissao, ["Tipo"] = TipoPedido.ToString(), ["Status"] = Status,
                    ["CodClientes"] = CodClientes, ["CodNaturezaOperacao"] = CodNaturezaOperacao, ["CodFuncionarios"] = CodFuncionarios, ["Observacoes"] = Observacoes, ["NumeroOrigem"] = NumeroOrigem,
                    ["CodBancos"] = CodBancos, ["TipoFrete"] = TipoFrete, ["ValorFrete"] = ValorFrete, ["TipoEntrega"] = TipoEntrega, ["CodCondicoes"] = CodCondicoes, ["CodUsuariosCriacao"] = CodUsuario,
                    ["ValorTotalProdutos"] = itens.Sum(i => ValorDe(i, "Quantidade") * ValorDe(i, "ValorUnidade"))
                });
                for (var n = 0; n < itens.Count; n++)
                {
                    var item = Banco.Valores(itens[n]);
                    item["CodPedidos"] = cod;
                    item["Item"] = n + 1;
                    item["ValorTotal"] = ValorDe(itens[n], "Quantidade") * ValorDe(itens[n], "ValorUnidade");
                    Banco.Insere("TAB_PedidosItens", item);
                }
                return cod.ToString();
            }
            catch (Exception ex) { return Erro(ex); }
        }

        /// <summary>Adds the items to the user's open pre-sale (a new one when there is none); "" when done.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public string GravaItensPreVenda(DataSet ds, int CodUsuario)
        {
            try
            {
                var aberta = Banco.Valor("SELECT max(Cod) FROM TAB_PreVenda WHERE CodUsuariosUltimaAlteracao = @Usuario AND isnull(Emitido, 0) = 0 AND isnull(Status, 0) = 0", new[] { P("Usuario", CodUsuario) });
                var cod = aberta == null || aberta is DBNull
                    ? Banco.Insere("TAB_PreVenda", new Dictionary<string, object> { ["Data"] = DateTime.Now, ["CodUsuariosUltimaAlteracao"] = CodUsuario, ["Status"] = 0, ["Emitido"] = 0 })
                    : Convert.ToInt32(aberta);
                foreach (var linha in Banco.Linhas(ds))
                {
                    var item = Banco.Valores(linha);
                    item["CodPreVenda"] = cod;
                    Apelido(item, "Preco", "PrecoUnitario");
                    Banco.Insere("TAB_PreVendaItens", item);
                }
                Banco.Executa("UPDATE TAB_PreVenda SET TotalVenda = (SELECT sum(Total) FROM TAB_PreVendaItens WHERE CodPreVenda = @Cod) WHERE Cod = @Cod", new[] { P("Cod", cod) });
                return "";
            }
            catch (Exception ex) { return Erro(ex); }
        }

        #endregion

        #region Caixa do terminal em rede

        private int Usuario => AuthenticationValue?.CodUsuario ?? 0;

        /// <summary>The logged user's open till (Status 1).</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataTable RetornaCaixaAberto() =>
            Banco.Tabela("SELECT Cod, CodEmpresas, CodBancos, DataAbertura, HoraAbertura, DataFechamento, HoraFechamento, CodUsuariosCriacao, DataCriacao, Status " +
                         "FROM TAB_FinanceiroBancosCaixaFechamento WHERE Status = 1 AND CodUsuariosCriacao = @Usuario", new[] { P("Usuario", Usuario) });

        /// <summary>Opens the logged user's till with its opening balance and answers its code.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public string AbrirCaixa(int CodEmpresas, int CodBancos, decimal Valor)
        {
            try
            {
                if (CodEmpresas == 0) return "Erro: Empresa não Informada! Verifique.";
                if (CodBancos == 0) return "Erro: Banco não Informado! Verifique.";
                if (Valor < 0) return "Erro: Valor Informado para Abrir o Caixa é Inválido! Verifique.";
                if (RetornaCaixaAberto().Rows.Count > 0) return "Erro: Usuário já possui um Caixa Aberto, Não é Possível Abrir Outro! Verifique.";
                var cod = Banco.Insere("TAB_FinanceiroBancosCaixaFechamento", new Dictionary<string, object>
                {
                    ["IDGuid"] = Guid.NewGuid(), ["CodEmpresas"] = CodEmpresas, ["CodBancos"] = CodBancos, ["DataAbertura"] = DateTime.Today, ["HoraAbertura"] = DateTime.Now.ToString("HH:mm"),
                    ["CodUsuariosCriacao"] = Usuario, ["DataCriacao"] = DateTime.Now, ["Status"] = 1
                });
                Lanca(cod, false, Valor, "Saldo Inicial Caixa", 0);
                return cod.ToString();
            }
            catch (Exception ex) { return Erro(ex); }
        }

        private static void Lanca(int caixa, bool sangria, decimal valor, string observacao, int tipoLancamento) =>
            Banco.Insere("TAB_FinanceiroBancosCaixaFechamentoLancamento", new Dictionary<string, object>
            {
                ["IDGuid"] = Guid.NewGuid(), ["CodFinanceiroBancosCaixaFechamento"] = caixa, ["TipoSangriaSuprimento"] = sangria, ["Data"] = DateTime.Today,
                ["Hora"] = DateTime.Now.ToString("HH:mm"), ["Valor"] = valor, ["Observacao"] = observacao, ["TipoLancamento"] = tipoLancamento
            });

        /// <summary>The status of a till ("" when it is not there).</summary>
        private static string Status(int caixa) =>
            Convert.ToString(Banco.Valor("SELECT Status FROM TAB_FinanceiroBancosCaixaFechamento WHERE Cod = @Cod", new[] { P("Cod", caixa) }));

        [WebMethod, SoapHeader("AuthenticationValue")]
        public string Suprimento(int CodFinanceiroBancosCaixaFechamento, decimal Valor, string Observacao, int TipoLancamento) =>
            LancaNoCaixa(CodFinanceiroBancosCaixaFechamento, false, Valor, Observacao, TipoLancamento);

        /// <summary>A withdrawal from the till; no receipt is rendered, so "" when done.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public object Sangria(int CodFinanceiroBancosCaixaFechamento, decimal Valor, string Observacao, int TipoLancamento, ModoImpressao ModoImpressao, int numeroViasSangria) =>
            LancaNoCaixa(CodFinanceiroBancosCaixaFechamento, true, Valor, Observacao, TipoLancamento);

        /// <summary>A supply or withdrawal of a till that is there and not closed; "" when done.</summary>
        private static string LancaNoCaixa(int caixa, bool sangria, decimal valor, string observacao, int tipoLancamento)
        {
            var lancamento = sangria ? "a Sangria" : "o Suprimento";
            try
            {
                if (valor <= 0) return "Erro: Valor Informado para " + lancamento + " é Inválido! Verifique.";
                var status = Status(caixa);
                if (status == "") return "Erro: Não Foi Encontrado o Caixa do Usuário. Tente novamente.";
                if (status == "2") return "Erro: Não é Possível Lançar " + lancamento + ", pois o Caixa esta Fechado!";
                Lanca(caixa, sangria, valor, observacao, tipoLancamento);
                return "";
            }
            catch (Exception ex) { return Erro(ex); }
        }

        /// <summary>Closes the till (Status 2) now.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public string FecharCaixa(int CodFinanceiroBancosCaixaFechamento)
        {
            try
            {
                var status = Status(CodFinanceiroBancosCaixaFechamento);
                if (status == "") return "Erro: Não Foi Encontrado o Caixa do Usuário. Tente novamente.";
                if (status == "2") return "Erro: O Caixa já está Fechado!";
                Banco.Executa("UPDATE TAB_FinanceiroBancosCaixaFechamento SET Status = 2, DataFechamento = @Data, HoraFechamento = @Hora WHERE Cod = @Cod",
                              new[] { P("Data", DateTime.Today), P("Hora", DateTime.Now.ToString("HH:mm")), P("Cod", CodFinanceiroBancosCaixaFechamento) });
                return "";
            }
            catch (Exception ex) { return Erro(ex); }
        }

        /// <summary>Records the blind count of an open till (replaces it when Cod is given); "" when done.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public string GravarLancamentoCaixaCego(MV_LancamentosCaixaCego mv_LancamentoCaixaCego)
        {
            try
            {
                var cego = mv_LancamentoCaixaCego;
                if (cego.CodFinanceiroBancosCaixaFechamento <= 0) return "Erro: Caixa não informado.";
                if (new[] { cego.ValorDinheiro, cego.ValorCheque, cego.ValorCartaoCredito, cego.ValorCartaoDebito, cego.ValorAPrazo, cego.ValorPix }.Any(v => v < 0))
                    return "Erro: Forma de pagamento deve ser maior ou igual a zero.";
                if (Status(cego.CodFinanceiroBancosCaixaFechamento) != "1") return "Erro: Caixa não encontrado para fazer lançamentos.";
                var valores = typeof(MV_LancamentosCaixaCego).GetFields().ToDictionary(f => f.Name, f => f.GetValue(cego));
                if (cego.Cod > 0) Banco.Atualiza("TAB_FinanceiroBancosCaixaCego", cego.Cod, valores);
                else Banco.Insere("TAB_FinanceiroBancosCaixaCego", valores);
                return "";
            }
            catch (Exception ex) { return Erro(ex); }
        }

        /// <summary>The blind count of the till.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataTable RetornaCaixaCego(int codCaixa) =>
            Banco.Tabela("SELECT CodUsuarios, CodFinanceiroBancosCaixaFechamento, CodBancos, CodEmpresas, ValorDinheiro, ValorCheque, ValorCartaoCredito, ValorCartaoDebito, ValorAPrazo, ValorPix " +
                         "FROM TAB_FinanceiroBancosCaixaCego WHERE CodFinanceiroBancosCaixaFechamento = @Cod", new[] { P("Cod", codCaixa) });

        /// <summary>The till with its user's and bank's names.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataTable PesquisaCaixaLançamento(int codCaixa) =>
            Banco.Tabela("SELECT f.Cod, f.CodBancos, f.CodEmpresas, f.CodUsuariosCriacao, usu.Descricao AS DescricaoUsuarios, bc.Descricao AS DescricaoBancos FROM TAB_FinanceiroBancosCaixaFechamento f " +
                         "INNER JOIN TAB_Usuarios usu ON usu.Cod = f.CodUsuariosCriacao INNER JOIN TAB_Bancos bc ON bc.Cod = f.CodBancos WHERE f.Cod = @Cod", new[] { P("Cod", codCaixa) });

        #endregion

        #region NFC-e do terminal em rede

        /// <summary>
        /// The company's NFC-e (model 65) invoices not yet authorised nor cancelled (of the terminal, when given),
        /// with the columns of the pending list (the customer name typed on the note, else the customer's).
        /// </summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet RetornaNFCePendentes(int CodEmpresas, int CodTerminal) =>
            Conjunto(Banco.Tabela("SELECT n.Cod, n.NumeroNota, n.Modelo, n.DataEmissao, n.CodClientes, CASE isnull(n.NomeCli, '') WHEN '' THEN cli.Descricao ELSE n.NomeCli END AS Cliente, n.ValorContabil " +
                                  "FROM TAB_Notas n LEFT JOIN TAB_Clientes cli ON cli.Cod = n.CodClientes WHERE n.CodEmpresas = @CodEmpresas AND n.Modelo = '65' " +
                                  "AND isnull(n.NFeProtocoloEnvio, '') = '' AND isnull(n.Situacao, 'N') <> 'C'" + (CodTerminal > 0 ? " AND n.CodTerminal = @CodTerminal" : "") + " ORDER BY n.NumeroNota",
                                  new[] { P("CodEmpresas", CodEmpresas), P("CodTerminal", CodTerminal) }));

        /// <summary>The customer's last invoice in the company.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet RetornaUltimaNotaCliente(int codClientes, int codEmpresas) =>
            Conjunto(Banco.Tabela("SELECT TOP 1 * FROM TAB_Notas WHERE CodClientes = @CodClientes AND CodEmpresas = @CodEmpresas ORDER BY DataEmissao DESC, Cod DESC",
                                  new[] { P("CodClientes", codClientes), P("CodEmpresas", codEmpresas) }));

        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet RetornaDadosNF(int CodNotas) => Banco.Carrega("TAB_Notas", ("Cod", CodNotas));

        /// <summary>The invoice's items under the names of the terminal's sale items.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet RetornaDadosNFItens(int CodNotas) =>
            Conjunto(Banco.Tabela("SELECT it.*, it.QuantidadeLiquida AS Quantidade, isnull(pro.Descricao, '') AS Descricao, isnull(pro.UnidadeVenda, '') AS Unidade FROM TAB_NotasItens it " +
                                  "LEFT JOIN TAB_Produtos pro ON pro.Cod = it.CodProdutos WHERE it.CodNotas = @Cod ORDER BY it.Cod", new[] { P("Cod", CodNotas) }));

        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet RetornaDadosNFPagamentos(int CodNotas) =>
            Conjunto(Banco.Tabela("SELECT *, Tipo AS CodFormasPagamento FROM TAB_NotasFormasPagamento WHERE CodNotas = @Cod ORDER BY Data, Cod", new[] { P("Cod", CodNotas) }));

        #endregion

        #region Pré-venda

        /// <summary>
        /// Records a pre-sale (a new one when CodPreVenda is 0, else replaces that one's items, parcels and lots)
        /// and answers its code.
        /// </summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public string GravaPreVenda(int CodEmpresas, DateTime DataEmissao, int CodClientes, int CodTerminal, int CodVendedores, int CodPreVenda, string NumeroControle, string Observacoes, int codNaturezaOperacao, DataSet dsItens, DataSet dsParcelas, bool Imprime, string Origem, DataSet dsLotes, string DescricaoConsumidorFinal, string CPFCNPJConsumidorFinal, decimal ValorFrete, string CodStatusPreVenda, int FormasPagamento, int CodCondicoes, decimal ValorDesconto, decimal PercentualDesconto, decimal ValorAcrescimo, decimal PercentualAcrescimo, decimal ValorDescontoPromocoes, bool mobile, int codCondicoesPagamento, int CodVendedorAuxiliar, int CodUsuario)
        {
            try
            {
                var itens = Banco.Linhas(dsItens).ToList();
                var cabecalho = new Dictionary<string, object>
                {
                    ["CodEmpresas"] = CodEmpresas, ["Data"] = DataEmissao, ["CodClientes"] = CodClientes, ["CodTerminal"] = CodTerminal, ["CodFuncionarios"] = CodVendedores,
                    ["NumeroControle"] = NumeroControle, ["Observacoes"] = Observacoes, ["CodNaturezaOperacao"] = codNaturezaOperacao, ["Origem"] = Origem,
                    ["DescricaoConsumidorFinal"] = DescricaoConsumidorFinal,
                    ["ValorFrete"] = ValorFrete, ["CodCondicoes"] = CodCondicoes != 0 ? CodCondicoes : codCondicoesPagamento, ["ValorDesconto"] = ValorDesconto,
                    ["CodUsuariosUltimaAlteracao"] = CodUsuario != 0 ? CodUsuario : AuthenticationValue?.CodUsuario ?? 0, ["DataUltimaAlteracao"] = DateTime.Now,
                    ["TotalVenda"] = itens.Sum(i => ValorDe(i, "ValorTotal", "Total")), ["Status"] = int.TryParse(CodStatusPreVenda, out var status) ? status : 0, ["Emitido"] = 0
                };
                if (CodPreVenda > 0)
                {
                    Banco.Atualiza("TAB_PreVenda", CodPreVenda, cabecalho);
                    Banco.Executa("DELETE FROM TAB_PreVendaItensLote WHERE CodPreVendaItens IN (SELECT Cod FROM TAB_PreVendaItens WHERE CodPreVenda = @Cod); " +
                                  "DELETE FROM TAB_PreVendaItens WHERE CodPreVenda = @Cod; DELETE FROM TAB_PreVendaFormasPagamento WHERE CodPreVenda = @Cod", new[] { P("Cod", CodPreVenda) });
                }
                else CodPreVenda = Banco.Insere("TAB_PreVenda", cabecalho);

                var lotes = Banco.Linhas(dsLotes).ToList();
                for (var n = 0; n < itens.Count; n++)
                {
                    var item = Banco.Valores(itens[n]);
                    item["CodPreVenda"] = CodPreVenda;
                    Apelido(item, "Preco", "ValorUnitario");
                    Apelido(item, "Total", "ValorTotal");
                    Apelido(item, "DescricaoProduto", "Descricao");
                    Apelido(item, "CodTabelaPreco", "CodProdutosPrecosTipos");
                    var codItem = Banco.Insere("TAB_PreVendaItens", item);
                    var numero = item.TryGetValue("Item", out var i) && !(i is DBNull) ? Convert.ToInt32(i) : n + 1;
                    foreach (var lote in lotes.Where(l => Convert.ToInt32(l["Item"]) == numero))
                        Banco.Insere("TAB_PreVendaItensLote", new Dictionary<string, object> { ["CodPreVendaItens"] = codItem, ["Lote"] = lote["Lote"], ["Quantidade"] = lote["Quantidade"] });
                }
                foreach (var parcela in Banco.Linhas(dsParcelas))
                {
                    var valores = Banco.Valores(parcela);
                    valores["CodPreVenda"] = CodPreVenda;
                    Apelido(valores, "Tipo", "CodFormasPagamento");
                    Banco.Insere("TAB_PreVendaFormasPagamento", valores);
                }
                return CodPreVenda.ToString();
            }
            catch (Exception ex) { return Erro(ex); }
        }

        private static decimal ValorDe(DataRow linha, params string[] colunas)
        {
            var coluna = colunas.FirstOrDefault(c => linha.Table.Columns.Contains(c));
            return coluna == null || linha[coluna] is DBNull ? 0 : Convert.ToDecimal(linha[coluna]);
        }

        /// <summary>Gives the value of the caller's column under the name of the ERP's column, when that is missing.</summary>
        private static void Apelido(IDictionary<string, object> valores, string coluna, string doChamador)
        {
            if (!valores.ContainsKey(coluna) && valores.TryGetValue(doChamador, out var valor)) valores[coluna] = valor;
        }

        /// <summary>Marks the pre-sale finished by the terminal.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public string SetaStatusEmitido(int CodPreVenda, int CodTerminal)
        {
            try
            {
                return Banco.Executa("UPDATE TAB_PreVenda SET Emitido = 1, Status = 1 WHERE Cod = @Cod", new[] { P("Cod", CodPreVenda) }) == 0 ? "Erro: Pré-venda " + CodPreVenda + " não encontrada." : "";
            }
            catch (Exception ex) { return Erro(ex); }
        }

        /// <summary>Pre-sales of the company not yet finished nor cancelled, with the columns of the pending list.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet RetornaPreVendasPendentes(int CodOrdensServicosStatus, int CodEmpresas, bool UsarNumeroAtendimento) =>
            Conjunto(Banco.Tabela("SELECT pre.Cod, pre.NumeroControle, pre.NumeroControle AS NumeroControleOrdenacao, pre.CodClientes, isnull(cli.Descricao, pre.DescricaoConsumidorFinal) AS Cliente, " +
                                  "isnull(cli.CNPJ, isnull(cli.CPF, '')) AS CPFCNPJ, pre.CodNaturezaOperacao, pre.CodFuncionarios, 0 AS CodFuncionariosAuxiliar, '' AS VendedorAux, " +
                                  "isnull(pre.Observacoes, '') AS Observacao, 'PV' AS Origem, 0 AS FaturarPeloValorLiquido, 0 AS CodCondicoesPagamento, " +
                                  "isnull(pre.TotalVenda, 0) AS TotalVenda, isnull(pre.TotalVenda, 0) - isnull(pre.ValorDesconto, 0) + isnull(pre.ValorFrete, 0) AS ValorLiquido, " +
                                  "isnull(pre.ValorDesconto, 0) AS DescontoValor, 0 AS DescontoPercentual, 0 AS AcrescimoValor, " +
                                  "isnull(pre.ValorFrete, 0) AS ValorFrete, 0 AS ValorDescontoPromocoes " +
                                  "FROM TAB_PreVenda pre LEFT JOIN TAB_Clientes cli ON cli.Cod = pre.CodClientes " +
                                  "WHERE isnull(pre.Emitido, 0) = 0 AND isnull(pre.Status, 0) = 0 AND pre.CodEmpresas = @CodEmpresas ORDER BY pre.Cod", new[] { P("CodEmpresas", CodEmpresas) }));

        /// <summary>Items of a pre-sale under the names the terminal's sale items have.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet RetornaPreVendaItens(int CodPreVenda, string Origem, int CodEmpresas) =>
            Conjunto(Banco.Tabela("SELECT it.*, it.Preco AS ValorUnitario, it.Total AS ValorTotal, it.DescontoValor AS ValorDesconto, isnull(pro.Descricao, '') AS Descricao, " +
                                  "isnull(pro.UnidadeVenda, '') AS Unidade FROM TAB_PreVendaItens it LEFT JOIN TAB_Produtos pro ON pro.Cod = it.CodProdutos WHERE it.CodPreVenda = @Cod ORDER BY it.Cod",
                                  new[] { P("Cod", CodPreVenda) }));

        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet RetornaPreVendaTitulos(int CodPreVenda, string Origem) =>
            Conjunto(Banco.Tabela("SELECT *, Tipo AS CodFormasPagamento FROM TAB_PreVendaFormasPagamento WHERE CodPreVenda = @Cod ORDER BY Data, Cod", new[] { P("Cod", CodPreVenda) }));

        /// <summary>The pre-sale print layout of the ERP's settings.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public int RetornaLayoutPreVenda()
        {
            var conf = Banco.Carrega("TAB_ConfiguradorGeral").Tables[0];
            return conf.Rows.Count == 0 || !conf.Columns.Contains("LayoutPreVenda") || conf.Rows[0]["LayoutPreVenda"] is DBNull ? 0 : Convert.ToInt32(conf.Rows[0]["LayoutPreVenda"]);
        }

        #endregion
    }
}
