/*
 * Builds a printable delivery-order report for one note. It runs raw SQL through _db to load the
 * note header, its items and its payment rows for Filtros.CodNotas. It then configures an
 * Impressao.ReportViewer with the main report definition, two subreports, computed totals and
 * configuration flags. Every public entry point stores the filters first and then calls
 * GerarImpressao, which loads all data before it reads any of it. The loaders and the report
 * builder share state through fields: the item loader fills the product and service totals used
 * for the net value. Subreport rows are served from the in-memory lists by
 * LocalReport_SubreportProcessing, filtered by the CodNotas parameter of each subreport instance.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;

using System.Text;
using System.Data;
using System.Data.SqlClient;
using System.Data.Common;
using System.IO;

using Jalritor.Util;
using Jalritor.Util.Report;
using Jalritor.Util.UI;
using Microsoft.Reporting.WebForms;

using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Jalritor.ERP.Dominio.Repositorio;

using System.Web.UI;

using System.Web.UI.WebControls;
using EL = Evvavex.Util;
using Jalritor.Boleto;

namespace Jalritor.ERP.Dominio.Relatorios.OrdemEntrega
{
    /// <summary>
    /// Holds the state of one report run. Each call to GerarImpressao replaces the three lists,
    /// resets the totals and creates a new viewer, so calling more than once on the same instance
    /// does not accumulate rows or amounts.
    /// </summary>
    public class OrdemEntrega
    {
        private string SQL;
        /// <summary>
        /// Only handed to report.Gerar, and it may be null when the caller passes none.
        /// </summary>
        private UpdatePanel upp;

        /// <summary>
        /// Source of both the raw SQL queries and the ConfGeral settings read throughout the
        /// report.
        /// </summary>
        DataBaseEntities _db;

        /// <summary>
        /// Header rows, one per printed copy (via) after CarregadtOrdem expands them; this list is
        /// the main data source.
        /// </summary>
        List<MV_OrdemEntrega> DadosOrdemEntrega;
        /// <summary>
        /// Items of the note, filtered per CodNotas when the items subreport asks for rows.
        /// </summary>
        List<MV_OrdemEntregaItem> ItensOrdemEntrega;
        /// <summary>
        /// Payment rows, filtered per CodNotas when the payments subreport asks for rows.
        /// </summary>
        List<MV_OrdemEntregaPagamento> PagamentosOrdemEntrega;

        MV_FiltrosOrdemEntrega Filtros;

        /// <summary>
        /// Filled by CarregadtOrdemItens from item totals, split by product family, and read by
        /// GerarImpressao for the net value.
        /// </summary>
        decimal ValorTotalProdutos = 0;
        decimal ValorTotalServicos = 0;

        /// <summary>
        /// Rebuilt by every GerarImpressao call, so the public methods must only use it after that
        /// call.
        /// </summary>
        Impressao.ReportViewer report;

        public OrdemEntrega(UpdatePanel upp = null, DataBaseEntities db = null)
        {
            this.upp = upp;
            // When no context is passed, a new DataBaseEntities is created here.
            this._db = db ?? new DataBaseEntities();

            DadosOrdemEntrega = new List<MV_OrdemEntrega>();
            ItensOrdemEntrega = new List<MV_OrdemEntregaItem>();
            PagamentosOrdemEntrega = new List<MV_OrdemEntregaPagamento>();
        }

        /// <summary>
        /// Returns the configured viewer control instead of rendering it.
        /// </summary>
        public  Microsoft.Reporting.WebForms.ReportViewer RetornaReportViewer(MV_FiltrosOrdemEntrega filtrosOrdemEntrega)
        {
            this.Filtros = filtrosOrdemEntrega;
            GerarImpressao();
            return report.RetornaReportViewer();
        }

        /// <summary>
        /// Renders the report through the UpdatePanel given to the constructor.
        /// </summary>
        public void Gerar(MV_FiltrosOrdemEntrega filtrosOrdemEntrega)
        {
            this.Filtros = filtrosOrdemEntrega;
            GerarImpressao();
            report.Gerar(upp);
        }

        /// <summary>
        /// Produces the rendered report as a byte array.
        /// </summary>
        public byte[] GerarBytes(MV_FiltrosOrdemEntrega filtrosOrdemEntrega)
        {
            this.Filtros = filtrosOrdemEntrega;
            GerarImpressao();
            return report.GerarBytes();
        }

        private void GerarImpressao()
        {
            // Must run before the viewer is built, because the net value below reads
            // DadosOrdemEntrega[0] and the totals that the loaders fill.
            CarregaDados();

            report = new Impressao.ReportViewer();

            // The names registered here must match the ReportPath strings tested in
            // LocalReport_SubreportProcessing, or that subreport receives no data source.
            report.SubreportDefinition.Add(new Impressao.SubreportDefinition("dsOrdemItens", Rec_OrdemEntrega.RL_OrdemEntregaItens));
            report.SubreportDefinition.Add(new Impressao.SubreportDefinition("dsOrdemFormasPagamento", Rec_OrdemEntrega.RL_OrdemEntregaFormasPagamento));

            report.ReportDataSource.Add(new Impressao.ReportDataSource("dsOrdemEntrega", DadosOrdemEntrega));


            // Uses only the first header row, because every row is a via copy of the same note.
            // Example: products 100, services 50, discount 10, royalties 0, funrural 2, senar 1,
            // freight 5, surcharge 3, expenses 4 gives 150 - 10 - 0 - 2 - 1 + 5 + 3 + 4 = 149.
            // With no header row, indexing [0] throws.
            decimal valorliquido = (ValorTotalProdutos + ValorTotalServicos) - DadosOrdemEntrega[0].ValorDesconto - EL.ConversorHelper.Decimal(DadosOrdemEntrega[0].ValorRoyalties) - EL.ConversorHelper.Decimal(DadosOrdemEntrega[0].ValorFunrural) - EL.ConversorHelper.Decimal(DadosOrdemEntrega[0].ValorSenar) + EL.ConversorHelper.Decimal(DadosOrdemEntrega[0].ValorFrete) + EL.ConversorHelper.Decimal(DadosOrdemEntrega[0].ValorAcrescimo) + EL.ConversorHelper.Decimal(DadosOrdemEntrega[0].ValorDespesas);
            report.ReportParameter.Add("ValorLiquido", Evvavex.Util.FormatHelper.Valor(valorliquido, 2, 2));
            report.ReportParameter.Add("ValorTotalProdutos", Evvavex.Util.FormatHelper.Valor(ValorTotalProdutos, 2, 2));
            report.ReportParameter.Add("ValorTotalServicos", Evvavex.Util.FormatHelper.Valor(ValorTotalServicos, 2, 2));
            // Configuration flags reach the report as text through ToString().
            // ImprimirCodigoBarraOrdemEntrega is a nullable bool (see its GetValueOrDefault use),
            // so a null value arrives as an empty string.
            report.ReportParameter.Add("ImprimirDadosEmpresaOrdemEntrega", _db.ConfGeral.ImprimirDadosEmpresaOrdemEntrega.ToString());
            report.ReportParameter.Add("NaoImprimirLocalAssinaturaOrdemEntrega", _db.ConfGeral.NaoImprimirLocalAssinaturaOrdemEntrega.ToString());
            report.ReportParameter.Add("ImprimirMarcaOrdemEntrega", _db.ConfGeral.ImprimirMarcaOrdemEntrega.ToString());
            report.ReportParameter.Add("ImprimirCodigoBarraOrdemEntrega", _db.ConfGeral.ImprimirCodigoBarraOrdemEntrega.ToString());
            report.ReportParameter.Add("ImprimirPesoOrdemEntrega", _db.ConfGeral.ImprimirPesoOrdemEntrega.ToString());


            report.ReportDefinition = Rec_OrdemEntrega.RL_OrdemEntrega;
            // Raised for each subreport instance the local report renders.
            report.SubreportProcessing = new SubreportProcessingEventHandler(LocalReport_SubreportProcessing);
            // The logo company is the first entry of the comma list, so "3,7" uses company 3.
            report.CodEmpresaLogo = EL.ConversorHelper.Int(Filtros.CodEmpresas.Split(',')[0]);
            report.AbrirNaPaginaLocal = Filtros.AbrirNaPaginaLocal;
            report.ModoImpressao = ModoImpressao.LocalReport;
        }

        /// <summary>
        /// Matches ReportPath against the two names registered in GerarImpressao. Any other path
        /// gets no data source.
        /// </summary>
        private void LocalReport_SubreportProcessing(object sender, SubreportProcessingEventArgs e)
        {
            if (e.ReportPath == "dsOrdemItens")
            {
                // The subreport passes the note code as its first CodNotas parameter value, and
                // only rows with that code are returned.
                int codNotas = EL.ConversorHelper.Int(e.Parameters["CodNotas"].Values[0]);
                var lista = ItensOrdemEntrega.Where(x => x.CodNotas == codNotas).ToList();
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("dsOrdemItens",lista));
            }
            else if (e.ReportPath == "dsOrdemFormasPagamento")
            {
                int codNotas = EL.ConversorHelper.Int(e.Parameters["CodNotas"].Values[0]);
                var lista = PagamentosOrdemEntrega.Where(x => x.CodNotas == codNotas).ToList();
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("dsOrdemFormasPagamento", lista));
            }
        }

        /// <summary>
        /// The order matters. The header must exist for the net value, and the item loader resets
        /// and fills the totals.
        /// </summary>
        private void CarregaDados()
        {
            CarregadtOrdem();
            CarregadtOrdemItens();
            CarregadtOrdemFormasPagamentos();
        }

        /// <summary>
        /// Loads the note header, with company, client, delivery address and amounts, then
        /// duplicates it once per configured via.
        /// </summary>
        private void CarregadtOrdem()
        {
            StringBuilder Query = new StringBuilder();

            // Via is fixed at 1 here and replaced per copy in the via loop below.
            Query.AppendLine("SELECT 1 AS Via, nt.Cod AS CodNotas, "); 
            Query.AppendLine("emp.RazaoSocial AS Empresa, ");
            Query.AppendLine("emp.Endereco + ' ' + CONVERT(VARCHAR, emp.EnderecoNr) AS EnderecoEmpresa, ");
            Query.AppendLine("emp.Bairro AS BairroEmpresa, ");
            Query.AppendLine("emp.CNPJ AS CNPJEmpresa, ");
            Query.AppendLine("emp.InscricaoEstadual AS IEEmpresa, ");
            Query.AppendLine("cidEmp.Descricao + ' / ' + cidEmp.Estado AS CidadeEmpresa, ");
            Query.AppendLine("emp.Cep AS CepEmpresa, ");
            Query.AppendLine("emp.Telefone AS TelefoneEmpresa, ");
            Query.AppendLine("emp.Email AS EmailEmpresa, ");

            // A configured title replaces the type-based one. Single quotes are doubled so the
            // text stays a SQL literal, for example Entrega d'Obra becomes 'Entrega d''Obra'.
            string descricaoOrdem = _db.ConfGeral.DescricaoOrdem; 
            if (!string.IsNullOrEmpty(descricaoOrdem))
            {
                Query.AppendLine("'" + descricaoOrdem.Replace("'", "''") + "' AS Titulo, ");
            }
            else
            {
                // Tipo 0 prints the receiving title and every other type prints the delivery
                // title.
                Query.AppendLine("CASE nt.Tipo WHEN 0 THEN 'Recebimento de Mercadoria' ELSE 'Ordem de Entrega' END AS Titulo, ");
            }


            // Situacao 'C' adds the cancelled suffix to the title. Other situations add nothing.
            Query.AppendLine("CASE nt.Situacao WHEN 'C' THEN ' (Cancelado)' ELSE '' END AS TituloCancelado, ");
            Query.AppendLine("nt.NumeroNota AS Numero, ");
            Query.AppendLine("nt.DataEmissao AS Data, ");
            Query.AppendLine("nat.Descricao AS Natureza, ");
            // When the company message is null or empty, the first row of TAB_ConfiguradorGeral
            // supplies it.
            Query.AppendLine("(CASE WHEN ISNULL(emp.MensagemOrdemEntrega, '') = '' THEN ");
            Query.AppendLine("(SELECT TOP 1 MsgOrdemEntrega FROM TAB_ConfiguradorGeral) ");
            Query.AppendLine("ELSE emp.MensagemOrdemEntrega END) AS ObservacaoCNF, ");
            Query.AppendLine("nt.MensagemNota AS Observacao, ");
            // An empty placeholder, filled after loading with the pre-sale codes of this note.
            Query.AppendLine("'' AS ObservacaoPV, ");            
            // Null amounts come back as 0, so the net-value arithmetic always has numbers.
            Query.AppendLine("ISNULL(nt.ValorRoyalties, 0) AS ValorRoyalties, ");
            Query.AppendLine("ISNULL(nt.ValorFunrural, 0) AS ValorFunrural, ");
            Query.AppendLine("ISNULL(nt.ValorSenar, 0) AS ValorSenar, ");
            Query.AppendLine("ISNULL(nt.ValorFrete, 0) AS ValorFrete, ");
            Query.AppendLine("ISNULL(nt.valordesconto, 0) AS valordesconto, ");
            Query.AppendLine("ISNULL(nt.ValorAcrescimo, 0) as ValorAcrescimo, ");
            Query.AppendLine("CONVERT(VARCHAR, cli.Cod) + ' - ' + cli.Descricao AS Cliente, ");
            Query.AppendLine("cli.NomeFantasia AS NomeFantasiaCliente, ");
            // TipoPessoa 0 takes the CPF and any other value takes the CNPJ. Both are formatted by
            // the loop after loading.
            Query.AppendLine("CASE cli.TipoPessoa WHEN 0 THEN cli.CPF ELSE cli.CNPJ END AS CPFCNPJ, ");
            Query.AppendLine("ISNULL(insc.Bairro, cli.Bairro) AS Bairro, ");
            Query.AppendLine("ISNULL(cli.CEP, '') AS CEP, ");
            // Uses the inscription address of the note when it is non-empty, otherwise the
            // client's own address.
            Query.AppendLine("CASE ISNULL(insc.Endereco, '') ");
            Query.AppendLine("WHEN '' THEN cli.Endereco + ' ' + cli.EnderecoNumero + ' ' + cli.EnderecoComplemento ");
            Query.AppendLine("ELSE insc.Endereco + ' ' + insc.EnderecoNumero + ' ' + insc.EnderecoComplemento END AS Endereco, ");
            Query.AppendLine("ISNULL(cidInsc.Descricao, cid.Descricao) AS Cidade, ");
            // The subquery has no ORDER BY, so when a client has several phones, which one appears
            // is up to the server.
            Query.AppendLine("(SELECT TOP 1 tel.Descricao FROM TAB_Telefones tel WHERE tel.CodCadastro = cli.Cod AND tel.Tabela = 'TAB_Clientes') AS Telefone, ");
            Query.AppendLine("fun.Descricao AS Vendedor, ");
            Query.AppendLine("ISNULL(nt.HoraEmissao, '') AS HoraEmissao, ");
            Query.AppendLine("nt.Situacao, ");
            // Shows "code - name" for the transporter. A missing transporter code is looked up as
            // 0, and no matching client yields ''.
            Query.AppendLine("ISNULL((SELECT CONVERT(VARCHAR, ISNULL(nt.CodTransportadores, 0)) + ' - ' + ISNULL(Descricao, '') ");
            Query.AppendLine("FROM TAB_Clientes WHERE Cod = ISNULL(nt.CodTransportadores, 0)), '') AS Transportador, ");
            Query.AppendLine("ISNULL(nt.ValorDespesas, 0) AS ValorDespesas, ");
            Query.AppendLine("cid.Estado AS UF ");
            // The inner joins mean a note lacking a nature, company, company city, client or
            // client city returns no header row.
            Query.AppendLine("FROM TAB_Notas nt ");
            Query.AppendLine("INNER JOIN TAB_NaturezaOperacao nat ON nat.Cod = nt.CodNaturezaOperacao "); 
            Query.AppendLine("INNER JOIN TAB_Empresas emp ON emp.Cod = nt.CodEmpresas ");
            Query.AppendLine("INNER JOIN TAB_Cidades cidEmp ON cidEmp.Cod = emp.CodCidades ");
            Query.AppendLine("INNER JOIN TAB_Clientes cli ON cli.Cod = nt.CodClientes ");
            Query.AppendLine("INNER JOIN TAB_Cidades cid ON cid.Cod = cli.CodCidades ");
            Query.AppendLine("LEFT JOIN TAB_ClientesInscricoes insc ON insc.Cod = nt.CodClientesInscricoes ");
            Query.AppendLine("LEFT JOIN TAB_Cidades cidInsc ON cidInsc.Cod = insc.CodCidades ");
            Query.AppendLine("LEFT JOIN TAB_Funcionarios fun ON fun.Cod = nt.CodVendedor ");
            Query.AppendLine(string.Format("WHERE nt.Cod = {0}", this.Filtros.CodNotas));

            string SQL = Query.ToString();

            // Columns are mapped to MV_OrdemEntrega properties by their aliases, so renaming an
            // alias needs a matching property.
            DadosOrdemEntrega = _db.Database.SqlQuery<MV_OrdemEntrega>(SQL).ToList();

            foreach (MV_OrdemEntrega f in DadosOrdemEntrega)
            {
                f.CPFCNPJ = EL.FormatHelper.CPF_CNPJ(f.CPFCNPJ);
                f.CEP = EL.FormatHelper.CEP(f.CEP);
                f.CNPJEmpresa = EL.FormatHelper.CPF_CNPJ(f.CNPJEmpresa);
            }

            // Pre-sale codes are joined with "/", for example 12 and 15 give "12/15". No pre-sale
            // gives "".
            SQL = string.Format("SELECT Cod FROM TAB_PreVenda WHERE CodNotas = {0}", Filtros.CodNotas);
            var RetornoPV = _db.Database.SqlQuery<int>(SQL);
            string codPV = string.Join("/", RetornoPV);
            // A value of 0 for the via count is raised to 1, so at least one copy is printed.
            int Vias = EL.ConversorHelper.Int(_db.ConfGeral.ViasOrdemEntrega);
            if (Vias == 0)
                Vias = 1;

            // The rows are copied before Clear, because the list is then rebuilt from those
            // copies. With Vias = 2 and one header row, the result has two rows with Via 1 and Via
            // 2.
            var ListaCopy = DadosOrdemEntrega.Select(x => x.Clone()).ToList();
            DadosOrdemEntrega.Clear();
            
            for (int i = 1; i <= Vias; i++)
            {
                foreach (var item in ListaCopy)
                {
                    // Each via takes its own Clone, so every added row can carry a different Via.
                    var daux = item.Clone();
                    daux.Via = i;
                    daux.ObservacaoPV = codPV;
                    DadosOrdemEntrega.Add(daux);
                }
            }
            
        }

        /// <summary>
        /// Loads the items of the note, optionally marks the ones sold below the table price, and
        /// sums the product and service totals.
        /// </summary>
        private void CarregadtOrdemItens()
        {
            // A null setting counts as false. When false, the net unit price and table price
            // columns are not selected at all.
            bool imprimirMarcacao = _db.ConfGeral.ImprimirMarcacaoProdutoValorMenorTabelaPreco.GetValueOrDefault();

            StringBuilder Query = new StringBuilder();

            Query.AppendLine("SELECT it.CodNotas, it.Cod AS CodItem, prod.Cod AS CodProdutos, prod.Referencia, ");
            Query.AppendLine("ISNULL(NULLIF(it.DescricaoProduto, ''), prod.Descricao) AS Produto, ");
            Query.AppendLine("ISNULL(it.ObservacoesNF, '') AS ObservacoesNF, ");
            Query.AppendLine("prod.UnidadeVenda AS Unidade, ");
            if (imprimirMarcacao)
            {
                // Net unit price is the unit price minus the discount and abatement spread over
                // the quantity. Example: unit 10, discount 4, abatement 2, quantity 4 gives 10 - 1
                // - 0.5 = 8.5.
                Query.AppendLine("ISNULL(it.ValorUnitario, 0) - (ISNULL(it.ValorDesconto, 0)/it.QuantidadeLiquida) - (ISNULL(it.ValorAbatimento, 0)/it.QuantidadeLiquida) AS ValorUnitarioLiquido, ");
                Query.AppendLine("it.PrecoTabela, ");
            }
            // Lot-controlled products list their lots as [lot - quantity]. Grade-controlled
            // products list [line / column - quantity], where the lot text is converted to INT to
            // find the grade type. Other products get ''. FOR XML PATH concatenates the entries,
            // SUBSTRING from position 2 removes the leading comma, and dots in quantities become
            // commas.
            Query.AppendLine("ISNULL(CASE ISNULL(prod.ControlarLote, 0) WHEN 1 THEN ");
            Query.AppendLine("ISNULL('NR. LOTE/SERIE: ' + SUBSTRING((SELECT ', ' + '[' + lts.Lote + ' - ' + REPLACE(CONVERT(VARCHAR, (lts.Quantidade)), '.', ',') + ']' ");
            Query.AppendLine("FROM TAB_NotasItensLote lts WHERE lts.CodNotasItens = it.Cod FOR XML PATH('')), 2, 999999999), '') ");
            Query.AppendLine("ELSE CASE ISNULL(prod.ControlarGrade, 0) WHEN 1 THEN ");
            Query.AppendLine("ISNULL('GRADE: ' + SUBSTRING((SELECT ', ' + '[' + ISNULL(gt.Linha, '') + ' / ' + ISNULL(gt.Coluna, '') + ' - ' + REPLACE(CONVERT(VARCHAR, (lt.Quantidade)), '.', ',') + ']' ");
            Query.AppendLine("FROM TAB_NotasItens it1 ");            
            Query.AppendLine("INNER JOIN TAB_NotasItensLote lt ON lt.CodNotasItens = it1.Cod ");
            Query.AppendLine("INNER JOIN TAB_ProdutosGradeTipo gt ON gt.Cod = CONVERT(INT, lt.Lote) ");
            Query.AppendLine("WHERE it1.Cod = it.Cod FOR XML PATH('')), 2, 999999999), '') END END, '') AS Lote, ");
            Query.AppendLine("grup.Familia, ped.Numero AS Pedido, ");
            // Each comma part is converted to int and rejoined. The list therefore never contains
            // a '.', so SQLLocalEstoque always builds its IN form here.
            string codEmpresas = string.Join(",", Filtros.CodEmpresas.ToString().Split(',').Select(c => EL.ConversorHelper.Int(c)));
            // Local is the first stock location of stock type 1 for the product within these
            // companies, or '' when none exists.
            Query.AppendLine(SQLLocalEstoque(codEmpresas, 1, "prod.cod") + " AS Local, ");
            Query.AppendLine("ISNULL(it.QuantidadeLiquida, 0) AS Quantidade, ISNULL(it.ValorUnitario, 0) AS ValorUnitario, ISNULL(it.ValorTotal, 0) As ValorTotal, ");
            Query.AppendLine("ISNULL(it.ValorDesconto, 0) AS ValorDesconto, ISNULL(it.CodRegrasPromocoes, 0) AS CodRegrasPromocoes, ");
            // Bar codes are only looked up when the setting is on. ORDER BY Tipo prefers a Tipo 0
            // code over a Tipo 1 code.
            if(_db.ConfGeral.ImprimirCodigoBarraOrdemEntrega.GetValueOrDefault())
            {
                Query.AppendLine("ISNULL((SELECT TOP 1 codBar.CodigoBarra FROM TAB_ProdutosCodigoBarra codBar ");
                Query.AppendLine("WHERE codBar.CodProdutos = prod.Cod AND codBar.Tipo IN (0,1) ORDER BY codBar.Tipo), '') AS EAN, ");
            }
            else
            {
                Query.AppendLine("'' AS EAN, ");
            }
            Query.AppendLine("ISNULL(marc.Descricao, '') AS Marca, ");
            // Total net weight of the line: unit weight times quantity, for example 0.5 × 4 = 2.
            Query.AppendLine("ISNULL(prod.PesoLiquido, 0) * ISNULL(it.QuantidadeLiquida, 0) As PesoLiquido ");
            Query.AppendLine("FROM TAB_NotasItens it ");  
            Query.AppendLine("INNER JOIN TAB_Produtos prod ON prod.Cod = it.CodProdutos ");
            Query.AppendLine("INNER JOIN TAB_ProdutosGrupos grup ON grup.Cod = prod.CodProdutosGrupos ");
            Query.AppendLine("LEFT JOIN TAB_ProdutosMarcas marc ON marc.Cod = prod.CodProdutosMarcas ");
            // Left joins keep items that have no brand or no order. Those items get an empty brand
            // and a null order number.
            Query.AppendLine("LEFT JOIN TAB_Pedidos ped ON ped.Cod = it.CodPedidos ");           
            Query.AppendLine(string.Format("WHERE it.CodNotas = {0}", Filtros.CodNotas));

            string SQL = Query.ToString();

            var lista = _db.Database.SqlQuery<MV_OrdemEntregaItem>(SQL).ToList();

            // The totals are reset before summing, so a second run on the same instance starts
            // from zero.
            ValorTotalServicos = 0;
            ValorTotalProdutos = 0;

            foreach (var item in lista)
            {
                // A "*" is prefixed to the product name when the net unit price is below the table
                // price, and only when the setting is on.
                if (imprimirMarcacao && item.ValorUnitarioLiquido < item.PrecoTabela)
                {
                    item.Produto = "*" + item.Produto;
                }

                // Family "09" adds to services and every other family adds to products. Example:
                // items of 30 in "09" and 70 elsewhere give services 30 and products 70.
                if (item.Familia == "09")
                    ValorTotalServicos += item.ValorTotal;
                else
                    ValorTotalProdutos += item.ValorTotal;
            }

            ItensOrdemEntrega = lista;
        }

        /// <summary>
        /// Loads the payment rows of the note, labelled by payment kind, and optionally renders bar
        /// code images for rows that have a code.
        /// </summary>
        private void CarregadtOrdemFormasPagamentos()
        {
            StringBuilder Query = new StringBuilder();

            // Only the else branch reads the title's bar code. In this branch every CB is '', so no
            // barcode image is ever produced under this setting.
            if (_db.ConfGeral.UtilizaFormasPagamento == (byte)UtilizaFormasPagamento.FormaPagamento)
            {
                // This branch combines several sources with UNION. Rows that are identical in
                // every column appear once.
                Query.AppendLine("SELECT pag.Cod, ");
                Query.AppendLine("pag.CodNotas, ");
                Query.AppendLine("pag.Valor, ");
                Query.AppendLine("pag.Data, ");
                // Tipo 1 with a bank whose TipoBanco is not 'H' is labelled with the bank name.
                // Tipo 1 with 'H' is labelled as a cheque in the next block.
                Query.AppendLine("'Dinheiro (' + b.Descricao + ')' AS FormaPagamento, ");
                Query.AppendLine("'' AS CB, ");
                Query.AppendLine("'' AS CBIMG ");                
                Query.AppendLine("FROM TAB_NotasFormasPagamento pag ");
                Query.AppendLine("INNER JOIN TAB_Bancos b ON b.Cod = pag.CodBancos ");
                Query.AppendLine(string.Format("WHERE pag.Tipo = 1 AND pag.CodNotas = {0} AND ISNULL(b.TipoBanco, '') <> 'H' ", Filtros.CodNotas));
                Query.AppendLine("UNION ");
                Query.AppendLine("SELECT pag.Cod, ");
                Query.AppendLine("pag.CodNotas, ");
                Query.AppendLine("pag.Valor, ");
                Query.AppendLine("pag.Data, ");
                Query.AppendLine("'Cheque' AS FormaPagamento, ");
                Query.AppendLine("'' AS CB, ");
                Query.AppendLine("'' AS CBIMG ");
                Query.AppendLine("FROM TAB_NotasFormasPagamento pag ");
                Query.AppendLine("INNER JOIN TAB_Bancos b ON b.Cod = pag.CodBancos ");
                Query.AppendLine(string.Format("WHERE pag.Tipo = 1 AND pag.CodNotas = {0} AND ISNULL(b.TipoBanco, '') = 'H' ", Filtros.CodNotas));
                Query.AppendLine("UNION ");
                // Tipo 2 rows are also labelled as cheques, without a bank join.
                Query.AppendLine("SELECT pag.Cod, ");
                Query.AppendLine("pag.CodNotas, ");
                Query.AppendLine("pag.Valor, ");
                Query.AppendLine("pag.Data, ");
                Query.AppendLine("'Cheque' AS FormaPagamento, ");
                Query.AppendLine("'' AS CB, ");
                Query.AppendLine("'' AS CBIMG ");
                Query.AppendLine("FROM TAB_NotasFormasPagamento pag ");
                Query.AppendLine(string.Format("WHERE pag.Tipo = 2 AND pag.CodNotas = {0} ", Filtros.CodNotas));
                Query.AppendLine("UNION ");
                // The left join on the card brand keeps a card payment whose brand is missing,
                // with an empty name.
                Query.AppendLine("SELECT pag.Cod, ");
                Query.AppendLine("pag.CodNotas, ");
                Query.AppendLine("pag.Valor, ");
                Query.AppendLine("pag.Data, ");
                Query.AppendLine("'Cartão (' + ISNULL(ban.Descricao, '') + ')' AS FormaPagamento, ");
                Query.AppendLine("'' AS CB, ");
                Query.AppendLine("'' AS CBIMG ");                
                Query.AppendLine("FROM TAB_NotasFormasPagamento pag ");
                Query.AppendLine("LEFT JOIN TAB_BandeirasCartao ban ON ban.Cod = pag.CodBandeirasCartao ");
                Query.AppendLine(string.Format("WHERE pag.Tipo = 3 AND pag.CodNotas = {0} ", Filtros.CodNotas));
                Query.AppendLine("UNION ");
                // Tipo 7 rows are labelled as returns.
                Query.AppendLine("SELECT fp.Cod, ");
                Query.AppendLine("fp.CodNotas, ");
                Query.AppendLine("fp.Valor, ");
                Query.AppendLine("fp.Data, ");
                Query.AppendLine("'Devolução' AS FormaPagamento, ");
                Query.AppendLine("'' AS CB, ");
                Query.AppendLine("'' AS CBIMG ");
                Query.AppendLine("FROM TAB_NotasFormasPagamento fp ");
                Query.AppendLine(string.Format("WHERE fp.Tipo = 7 AND fp.CodNotas = {0} ", Filtros.CodNotas));
                Query.AppendLine("UNION ");
                // Credit rows come from titles whose situation has Tipo 99 and that were paid
                // against this note. The title code is used as Cod.
                Query.AppendLine("SELECT tit.Cod, ");
                Query.AppendLine("pag.CodNotas, ");
                Query.AppendLine("pag.Valor, ");
                Query.AppendLine("pag.Data, ");
                Query.AppendLine("'Crédito/Adiantamento' AS FormaPagamento, ");
                Query.AppendLine("'' AS CB, ");
                Query.AppendLine("'' AS CBIMG ");
                Query.AppendLine("FROM TAB_FinanceiroTitulos tit ");
                Query.AppendLine("INNER JOIN TAB_FinanceiroTitulosPagamentos pag ON pag.CodFinanceiroTitulos = tit.Cod ");
                Query.AppendLine("INNER JOIN TAB_FinanceiroTitulosSituacao sit ON sit.Cod = tit.CodFinanceiroTitulosSituacao ");
                Query.AppendLine(string.Format("WHERE sit.Tipo = 99 AND pag.CodNotas = {0} ", Filtros.CodNotas));
                Query.AppendLine("UNION ");
                // Titles with a Boleto value and a non-empty NossoNumero are listed as boletos,
                // dated by their due date.
                Query.AppendLine("SELECT tit.Cod, ");
                Query.AppendLine("tit.CodNotas, ");
                Query.AppendLine("tit.Valor, ");
                Query.AppendLine("tit.DataVencimento AS Data, ");
                Query.AppendLine("'Boleto' AS FormaPagamento, ");
                Query.AppendLine("'' AS CB, ");
                Query.AppendLine("'' AS CBIMG ");
                Query.AppendLine("FROM TAB_FinanceiroTitulos tit ");
                Query.AppendLine("INNER JOIN TAB_Bancos b ON b.Cod = tit.CodBancos ");
                Query.AppendLine(string.Format("WHERE ISNULL(tit.Boleto, 0) > 0 AND ISNULL(tit.NossoNumero, '') <> '' AND tit.CodNotas = {0} ", Filtros.CodNotas));
                Query.AppendLine("UNION ");
                // Titles with no NossoNumero and no card brand are listed as term payments.
                Query.AppendLine("SELECT tit.Cod, ");
                Query.AppendLine("tit.CodNotas, ");
                Query.AppendLine("tit.Valor, ");
                Query.AppendLine("tit.DataVencimento AS Data, ");
                Query.AppendLine("'A Prazo' AS FormaPagamento, ");
                Query.AppendLine("'' AS CB, ");
                Query.AppendLine("'' AS CBIMG ");
                Query.AppendLine("FROM TAB_FinanceiroTitulos tit ");
                Query.AppendLine(string.Format("WHERE ISNULL(tit.NossoNumero, '') = '' AND ISNULL(tit.CodBandeirasCartao, 0) = 0 AND tit.CodNotas = {0} ", Filtros.CodNotas));
            }
            else
            {
                // This branch only reads titles. Only it fills CB, from the stored bar code.
                Query.AppendLine("SELECT tit.Cod, ");
                Query.AppendLine("tit.CodNotas, ");
                Query.AppendLine("tit.Valor, ");
                Query.AppendLine("tit.DataVencimento AS Data, ");
                Query.AppendLine("'Boleto' AS FormaPagamento, ");
                Query.AppendLine("ISNULL(tit.CodigoBarras, '') AS CB, ");
                Query.AppendLine("'' AS CBIMG ");
                Query.AppendLine("FROM TAB_FinanceiroTitulos tit ");
                Query.AppendLine("INNER JOIN TAB_Bancos b ON b.Cod = tit.CodBancos ");
                Query.AppendLine(string.Format("WHERE ISNULL(tit.Boleto, 0) > 0 AND ISNULL(tit.NossoNumero, '') <> '' AND tit.CodNotas = {0} ", Filtros.CodNotas));
                Query.AppendLine("UNION ");
                Query.AppendLine("SELECT tit.Cod, ");
                Query.AppendLine("tit.CodNotas, ");
                Query.AppendLine("tit.Valor, ");
                Query.AppendLine("tit.DataVencimento AS Data, ");
                Query.AppendLine("'À Prazo' AS FormaPagamento, ");
                Query.AppendLine("'' AS CB, ");
                Query.AppendLine("'' AS CBIMG ");
                Query.AppendLine("FROM TAB_FinanceiroTitulos tit ");
                Query.AppendLine(string.Format("WHERE ISNULL(tit.NossoNumero, '') = '' AND ISNULL(tit.CodBandeirasCartao, 0) = 0 AND tit.CodNotas = {0} ", Filtros.CodNotas));
            }


            // The ORDER BY sorts the whole UNION result, using the column names of its first
            // SELECT.
            Query.AppendLine("ORDER BY Data, Valor");

            var lista = _db.Database.SqlQuery<MV_OrdemEntregaPagamento>(Query.ToString()).ToList();

            // Images are generated only when the setting converts to a value above 0, and then
            // only for rows whose CB is non-empty.
            int GerarCB = EL.ConversorHelper.Int(_db.ConfGeral.GerarCBOrdemEntrega);

            if (GerarCB > 0) {
                foreach (MV_OrdemEntregaPagamento pg in lista)
                {
                    if (!string.IsNullOrEmpty(pg.CB))
                    {
                        pg.CBIMG = GeraCodigoBarra128(pg.CB);
                    }
                }
            }

            PagamentosOrdemEntrega = lista;
        }

        /// <summary>
        /// Draws a Code 128 bar code (height 50, N = 3) in black on white and returns it as Base64
        /// PNG text, which is stored in CBIMG. The drawn image is PNG-encoded through SkiaSharp,
        /// loaded back as a Bitmap, saved again as PNG to memory, and converted to Base64.
        /// </summary>
        public String GeraCodigoBarra128(String cod)
        {
            var oBarCode = new iTextSharp.text.pdf.Barcode128
            {
                Code = cod,
                BarHeight = 50,
                N = 3
            };

            using (var oBmp = new System.Drawing.Bitmap(new MemoryStream(SkiaSharp.SKImage.FromBitmap(oBarCode.CreateDrawingImage(System.Drawing.Color.Black, System.Drawing.Color.White)).Encode(SkiaSharp.SKEncodedImageFormat.Png, 100).ToArray())))
            using (var ms = new MemoryStream())
            {
                oBmp.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
                return System.Convert.ToBase64String(ms.ToArray());
            }
        }

        /// <summary>
        /// Returns a scalar subquery fragment to embed in a SELECT. It yields the first matching
        /// stock location, or '' when none matches. aliasProduto names the product column of the
        /// outer query. For codEmpresas "3,7" and tipoEstoque 1 the filter becomes IN (3,7) AND
        /// TipoEstoque = 1.
        /// </summary>
        public string SQLLocalEstoque(string codEmpresas, int tipoEstoque = 1, string aliasProduto = "prod.cod")
        {
            StringBuilder query = new StringBuilder();

            query.AppendLine(" (ISNULL(( ");
            query.AppendLine("  SELECT TOP 1 v1.LOCALESTOQUE ");
            query.AppendLine("  FROM VIEW_ProdutosEstoqueLocalEstoque v1 ");
            query.AppendLine("  WHERE v1.CODPRODUTOS = " + aliasProduto);
            if (codEmpresas.Contains(".")) //Empresa especificada por pedido
            {
                // The text is inserted as-is after '=', so the value must be a single SQL literal.
                query.AppendLine(" AND v1.CODEMPRESAS = " + codEmpresas);
            }
            else //Empresa definida por filial de operação do pedido
            {
                query.AppendLine(" AND v1.CODEMPRESAS IN (" + codEmpresas + ")");
            }
            // The stock type is appended as a plain number, 1 unless the caller passes another
            // value.
            query.AppendLine(" AND v1.TipoEstoque = " + tipoEstoque.ToString());
            query.AppendLine(" ), '')) ");

            return query.ToString();
        }
    }
}
