/*
 * Builds the future-delivery purchase or sale report, with remittances listed under each origin
 * note and an optional product summary, and renders it through a report viewer that runs in a
 * separate AppDomain. Gerar checks the filters, then fills the instance lists in a fixed order:
 * filter captions, movements, origin notes, remittances, product summary. GerarRelatorio and the
 * subreport handler then read those lists. The later loaders call Count on
 * listCompraVendaFuturaMovimento, so it must be filled before them. Every rendering path unloads
 * the AppDomain that GerarRelatorio stores in _casPolicyEnabledDomain.
 */
using Evvavex.Cryptography;
using Evvavex.Util;
using LinqKit;
using Microsoft.Reporting.WebForms;
using Jalritor.ERP.Dominio.Relatorios.Filtros;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.Report;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Linq.Expressions;
using System.Web;
using System.Web.UI;
using static Jalritor.ERP.Dominio.Repositorio.Enumeradores.Enumeradores;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.CompraVendaEntregaFutura
{
    [global::System.Serializable()]
    public partial class RemessaEntregaFutura
    {
        /// <summary>
        /// Marked NonSerialized, so after deserialization this field and the context below are
        /// null.
        /// </summary>
        [NonSerialized]
        private UpdatePanel _upp;
        [NonSerialized]
        private DataBaseEntities _db = null;
        /// <summary>
        /// Written through the out parameter in GerarRelatorio and unloaded in the finally blocks
        /// of Gerar and GerarBytes.
        /// </summary>
        private AppDomain _casPolicyEnabledDomain = null;

        private FiltrosCompraVendaEntregaFutura filtros;
        private List<Filtro> listFiltros;

        /// <summary>
        /// Raw movement rows, the one source from which the three lists below are derived.
        /// </summary>
        private List<MV_CompraVendaFuturaMovimento> listCompraVendaFuturaMovimento = null;
        private List<MV_CompraVendaFutura> listCompraVendaFutura = null;
        private List<MV_CompraVendaFuturaRemessa> listCompraVendaFuturaRemessas = null;
        private List<MV_ResumoProdutos> resumoProdutos = null;

        /// <summary>
        /// Uses the context the caller passes in, so queries can share it, and creates a new
        /// context only when none is given.
        /// </summary>
        public RemessaEntregaFutura(UpdatePanel upp, DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();

            _upp = upp;
            listFiltros = new List<Filtro>();
        }

        /// <summary>
        /// Validation runs before any loading and throws warning exceptions whose attribute list
        /// names the offending filter fields.
        /// </summary>
        public void Gerar(FiltrosCompraVendaEntregaFutura filtros)
        {
            this.filtros = filtros;
            // Reset on every call so captions from an earlier run on the same instance do not pile
            // up.
            listFiltros = new List<Filtro>();

            List<AttributeValidation> listAttributeValidation = new List<AttributeValidation>();

            if (filtros.CodEmpresas == null || filtros.CodEmpresas.Count == 0)
            {
                listAttributeValidation = new List<AttributeValidation>();
                listAttributeValidation.Add(new AttributeValidation(nameof(filtros.CodEmpresas)));

                throw new RegraDeNegocioException("Selecione pelo menos uma empresa", listAttributeValidation).asWarning();
            }

            // A note number lifts the date requirement. With NumeroNota 123 and no dates the check
            // passes. With NumeroNota null or 0 and only DataInicial set, it throws and lists
            // DataFinal alone.
            if ((filtros.NumeroNota == null || filtros.NumeroNota == 0) && (!filtros.DataInicial.HasValue || !filtros.DataFinal.HasValue))
            {
                listAttributeValidation = new List<AttributeValidation>();
                if (!filtros.DataInicial.HasValue) listAttributeValidation.Add(new AttributeValidation(nameof(filtros.DataInicial)));
                if (!filtros.DataFinal.HasValue) listAttributeValidation.Add(new AttributeValidation(nameof(filtros.DataFinal)));

                throw new RegraDeNegocioException("Informe o período inicial e final.", listAttributeValidation).asWarning();
            }

            CarregaFiltros();

            CarregaMovimento();

            CarregaCompraVenda();

            CarregaCompraVendaRemessas();

            CarregaResumoProdutos();

            // Checked after all loaders run; the list is empty whenever no movement matched,
            // because origin notes come only from movements.
            if (listCompraVendaFutura.Count == 0)
                throw new RegraDeNegocioException("Nenhuma movimentação encontrada.").asWarning();

            try
            {
                GerarRelatorio(filtros);
            }
            catch (RegraDeNegocioException ex)
            {
                // Only the message is carried over, so the rethrown exception loses the warning
                // flag and the attribute list of the original.
                throw new RegraDeNegocioException(ex.Message);
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(new GerarReport().RetornaErro(ex));
            }
            finally
            {
                AppDomain.Unload(_casPolicyEnabledDomain);
            }
        }

        /// <summary>
        /// Does not run the validation or the loaders, so it renders whatever lists an earlier
        /// Gerar call left on this instance. GerarRelatorio still sends its output through
        /// GerarReport to the update panel before this method renders the bytes a second time.
        /// </summary>
        public byte[] GerarBytes(FiltrosCompraVendaEntregaFutura filtros)
        {
            byte[] array;
            try
            {
                array = GerarRelatorio(filtros).GerarBytes();
            }
            catch (RegraDeNegocioException ex)
            {
                array = null;
                throw new RegraDeNegocioException(ex.Message);
            }
            catch (Exception ex)
            {
                array = null;
                throw new RegraDeNegocioException(new GerarReport().RetornaErro(ex));
            }
            finally
            {
                AppDomain.Unload(_casPolicyEnabledDomain);
            }

            return array;
        }

        /// <summary>
        /// Assembles the report definition, data sources, subreports and parameters, renders once,
        /// and passes the stream to GerarReport for the update panel. It returns the viewer so
        /// GerarBytes can render it again.
        /// </summary>
        private Relatorios.Impressao.ReportViewer GerarRelatorio(FiltrosCompraVendaEntregaFutura filtros)
        {
            var _rv = new Relatorios.Impressao.ReportViewer().CarregaRelatorioAppDomain(out _casPolicyEnabledDomain);

            this.filtros = filtros;

            _rv.ReportDefinition = Rec_CompraVendaEntregaFutura.CompraVendaEntregaFutura;

            List<Util.Report.ReportDataSource> listDataSource = new List<Util.Report.ReportDataSource>();
            List<Util.Report.SubreportDefinition> listSubDefinition = new List<Util.Report.SubreportDefinition>();
            Dictionary<string, string> listReportParameter = new Dictionary<string, string>();

            listDataSource.Add(new Jalritor.ERP.Dominio.Relatorios.Impressao.ReportDataSource("MV_CompraVendaFutura", listCompraVendaFutura));
            listDataSource.Add(new Jalritor.ERP.Dominio.Relatorios.Impressao.ReportDataSource("MV_ResumoProdutos", resumoProdutos));

            listSubDefinition.Add(new Jalritor.ERP.Dominio.Relatorios.Impressao.SubreportDefinition("CompraVendaEntregaFuturaRemessas", Rec_CompraVendaEntregaFutura.CompraVendaEntregaFuturaRemessas));
            listSubDefinition.Add(new Jalritor.ERP.Dominio.Relatorios.Impressao.SubreportDefinition("Filtro", Relatorios.Filtros.Rec_Filtro.Filtro));

            _rv.ModoImpressao = filtros.ModoImpressao;

            // The logo comes from the first selected company and falls back to the session user's
            // company when none is selected.
            if (filtros.CodEmpresas != null && filtros.CodEmpresas.Count > 0)
                _rv.CodEmpresaLogo = filtros.CodEmpresas[0];
            else
                _rv.CodEmpresaLogo = _db.SessionUser.CodEmpresa.Int();

            _rv.caminhoSistema = HttpContext.Current.Server.MapPath("");

            listReportParameter.Add("TipoCompraVenda", filtros.TipoCompraVenda.ToString());
            // Total of the remittance values, in which returns are already negative. Remittances
            // of 100 and 50 plus a return of 30 give 120.
            listReportParameter.Add("ValorTotalNotasReferenciadas", ((decimal?)listCompraVendaFuturaRemessas.Sum(x => x.Valor)).Decimal().ToString());
            listReportParameter.Add("MostraResumoProdutos", filtros.MostrarResumoProdutos.ToString());

            listSubDefinition.Add(new Jalritor.ERP.Dominio.Relatorios.Impressao.SubreportDefinition("Filtro", Relatorios.Filtros.Rec_Filtro.Filtro));
            _rv.ReportDataSource = listDataSource;
            _rv.SubreportDefinition = listSubDefinition;
            _rv.ReportParameter = listReportParameter;
            // Subreport data is supplied on demand by LocalReport_SubreportProcessing rather than
            // up front.
            _rv.SubreportProcessing = new SubreportProcessingEventHandler(LocalReport_SubreportProcessing);


            var exportedFile = new MemoryStream(_rv.GerarBytes());
            new GerarReport(_upp).asAbrirReportAppDomain(_rv.mimeType, _rv.extension).Gerar(exportedFile);

            return _rv;
        }

        /// <summary>
        /// Maps each movement to one remittance row, one to one, and keeps CodNotasOrigem so the
        /// subreport handler can link each row to its origin note.
        /// </summary>
        private void CarregaCompraVendaRemessas()
        {
            listCompraVendaFuturaRemessas = new List<MV_CompraVendaFuturaRemessa>();
            if (listCompraVendaFuturaMovimento.Count > 0)
            {
                var query = Enumerable.Empty<MV_CompraVendaFuturaRemessa>().AsEnumerable();

                query = listCompraVendaFuturaMovimento.Select(mov => new MV_CompraVendaFuturaRemessa
                {
                    CodNotasOrigem = mov.CodNotasOrigem,
                    CodNotas = mov.CodNotas,
                    NumeroNota = mov.NumeroNota,
                    Data = mov.Data,
                    CodNaturezaOperacao = mov.CodNaturezaOperacao,
                    NaturezaOperacao = mov.NaturezaOperacao,
                    CodProduto = mov.CodProdutos.GetValueOrDefault(),
                    Produto = mov.Produto,
                    Quantidade = mov.Quantidade,
                    Valor = mov.Devolucao.GetValueOrDefault() ? mov.Valor * -1 : mov.Valor
                });

                listCompraVendaFuturaRemessas = query.ToList();
            }
        }

        /// <summary>
        /// Collapses movements into one row per origin note. Header fields and the origin value
        /// come from the first movement in each group and are not summed. Three movements of note
        /// 10 give one row that carries note 10's ValorOrigem once.
        /// </summary>
        private void CarregaCompraVenda()
        {
            listCompraVendaFutura = new List<MV_CompraVendaFutura>();
            if (listCompraVendaFuturaMovimento.Count > 0)
            {
                var query = Enumerable.Empty<MV_CompraVendaFutura>().AsEnumerable();

                query = listCompraVendaFuturaMovimento.GroupBy(mov => new
                {
                    mov.CodNotasOrigem
                }, mov => new
                {
                    mov
                })
                .Select(g => new MV_CompraVendaFutura
                {
                    CodNotas = g.Key.CodNotasOrigem,
                    CodCliente = g.Select(x => x.mov.CodClientes).FirstOrDefault(),
                    Cliente = g.Select(x => x.mov.Cliente).FirstOrDefault(),
                    CodNaturezaOperacao = g.Select(x => x.mov.CodNaturezaOperacaoOrigem).FirstOrDefault(),
                    NaturezaOperacao = g.Select(x => x.mov.NaturezaOperacaoOrigem).FirstOrDefault(),
                    NumeroNota = g.Select(x => x.mov.NumeroNotaOrigem).FirstOrDefault(),
                    Data = g.Select(x => x.mov.DataOrigem).FirstOrDefault(),
                    Valor = g.Select(x => x.mov.ValorOrigem).FirstOrDefault()
                });

                listCompraVendaFutura = query.ToList();
            }
        }

        /// <summary>
        /// Builds the per-product summary only when MostrarResumoProdutos is set, and otherwise
        /// leaves an empty list so the report data source is never null.
        /// </summary>
        private void CarregaResumoProdutos()
        {
            resumoProdutos = new List<MV_ResumoProdutos>();
            if (filtros.MostrarResumoProdutos && listCompraVendaFuturaMovimento != null && listCompraVendaFuturaMovimento.Count > 0)
            {
                // The contracted quantity repeats on every movement of the same note and product.
                // Grouping by that pair and taking the first value counts it once per origin note.
                // This query is deferred and is enumerated again for each product group below.
                var movimentacoesVendaCompraFutura = listCompraVendaFuturaMovimento.GroupBy(mov => new
                {
                    mov.CodNotasOrigem,
                    mov.CodProdutos
                }, mov => new
                {
                    mov
                })
                .Select(g => new
                {
                    Produto = g.Key.CodProdutos.GetValueOrDefault(),
                    QuantidadeVendaFutura = g.Select(x => x.mov.QuantidadeVendaFutura).FirstOrDefault()
                });

                var query = Enumerable.Empty<MV_ResumoProdutos>().AsEnumerable();

                query = listCompraVendaFuturaMovimento.GroupBy(mov => new
                {
                    mov.CodProdutos
                }, mov => new
                {
                    mov
                })
                .Select(g => new MV_ResumoProdutos
                {
                    CodProdutos = g.Key.CodProdutos.GetValueOrDefault(),
                    Produto = g.Select(x => x.mov.Produto).FirstOrDefault(),
                    QuantidadeEntregue = g.Sum(x => x.mov.TipoMovimento == (int)TIPOMOVIMENTO.Saida ? x.mov.Quantidade : 0) - g.Sum(x => x.mov.TipoMovimento == (int)TIPOMOVIMENTO.Entrada ? x.mov.Quantidade : 0),
                    QuantidadeVendaFutura = movimentacoesVendaCompraFutura.Where(x => x.Produto == g.Key.CodProdutos).Sum(x => x.QuantidadeVendaFutura) - g.Sum(x => x.mov.TipoMovimento == (int)TIPOMOVIMENTO.Pendente ? x.mov.Quantidade : 0),
                    UnidadeProduto = g.Select(x => x.mov.UnidadeProduto).FirstOrDefault()
                });

                resumoProdutos = query.ToList();
            }
        }

        /// <summary>
        /// Builds the movement predicate with LinqKit, starting from True and narrowing it with And
        /// for each active filter. Lambdas that read filtros and the permission objects are
        /// evaluated when the query runs, not here.
        /// </summary>
        private Expression<Func<MV_CompraVendaFuturaMovimento, bool>> MontaFiltros()
        {
            Expression<Func<MV_CompraVendaFuturaMovimento, bool>> Where = PredicateBuilder.True<MV_CompraVendaFuturaMovimento>();

            Permissao permissao = new Permissao(_db);

            // Only movements whose Situacao is "N" are kept.
            Where = Where.And(x => x.Situacao.Equals("N"));

            // Restricts rows to the three movement types that the summary arithmetic in
            // CarregaResumoProdutos handles.
            var tipoMovimento = new List<int>() { (int)TIPOMOVIMENTO.Entrada, (int)TIPOMOVIMENTO.Saida, (int)TIPOMOVIMENTO.Pendente };

            Where = Where.And(x => tipoMovimento.Contains(x.TipoMovimento));

            // Any value other than Compra falls through to Venda.
            if (filtros.TipoCompraVenda == TipoCompraVenda.Compra)
                Where = Where.And(x => x.TipoCompraVenda == (int)TipoCompraVenda.Compra);
            else
                Where = Where.And(x => x.TipoCompraVenda == (int)TipoCompraVenda.Venda);

            // Seller visibility rules apply only when the user chose no sellers and is not allowed
            // to see records of all employees. An explicit seller list replaces these rules.
            if ((filtros.CodVendedores == null || filtros.CodVendedores.Count == 0) && _db.UsuarioPermissoes.PermiteVisualizarRegistrosFuncionarios != PermiteVisualizarRegistrosFuncionarios.DeTodosFuncionarios)
            {
                MV_PermissaoUsuarioFuncionarios mV_PermissaoUsuarioFuncionarios = new RegrasDeNegocio.Usuario.Permissao(_db).PermissaoFuncionarios(true);

                // Enabled employees limits rows to the listed sellers, while blocked employees
                // excludes them. A null seller is compared as 0.
                if (mV_PermissaoUsuarioFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados)
                    Where = Where.And(x => mV_PermissaoUsuarioFuncionarios.QueryFuncionarios.Contains(x.CodVendedores ?? 0));
                else if (mV_PermissaoUsuarioFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.BloquearFuncionarios)
                    Where = Where.And(x => !mV_PermissaoUsuarioFuncionarios.QueryFuncionarios.Contains(x.CodVendedores ?? 0));
            }

            // With no company chosen, rows are limited to the companies the user has permission
            // for; otherwise the explicit list below applies.
            if (filtros.CodEmpresas == null || filtros.CodEmpresas.Count == 0)
            {
                var empresas = permissao.QueryEmpresas();
                Where = Where.And(x => empresas.Contains(x.CodEmpresas));
            }

            if (filtros.CodEmpresas != null && filtros.CodEmpresas.Count > 0)
                Where = Where.And(x => filtros.CodEmpresas.Contains(x.CodEmpresas));

            if (filtros.CodClientes != null && filtros.CodClientes.Count > 0)
            {
                Where = Where.And(x => filtros.CodClientes.Contains(x.CodClientes));
            }

            if (filtros.CodProdutosGrupos != null && filtros.CodProdutosGrupos.Count > 0)
                Where = Where.And(x => filtros.CodProdutosGrupos.Contains(x.CodProdutosGrupos ?? 0));

            if (filtros.CodProdutos != null && filtros.CodProdutos.Count > 0)
                Where = Where.And(x => filtros.CodProdutos.Contains(x.CodProdutos ?? 0));

            if (filtros.CodProdutosMarcas != null && filtros.CodProdutosMarcas > 0)
                Where = Where.And(x => x.CodProdutosMarcas == filtros.CodProdutosMarcas);

            // Keeps a movement only if a product-supplier link exists for the chosen supplier and
            // the movement's product. The check runs as a subquery against the same context.
            if (filtros.CodFornecedores != null && filtros.CodFornecedores > 0)
                Where = Where.And(x => (from pfor in _db.TAB_ProdutosFornecedores
                                            where
                                            (pfor.CodClientes == filtros.CodFornecedores && pfor.CodProdutos == x.CodProdutos)
                                            select pfor.Cod).Any());

            if (filtros.CodVendedores != null && filtros.CodVendedores.Count > 0)
                Where = Where.And(x => filtros.CodVendedores.Contains(x.CodVendedores ?? 0));

            if (filtros.CodVendedoresAuxiliar != null && filtros.CodVendedoresAuxiliar > 0)
                Where = Where.And(x => x.CodVendedoresAuxiliar == filtros.CodVendedoresAuxiliar);

            // Both date limits are inclusive.
            if (filtros.DataInicial.HasValue)
                Where = Where.And(x => x.Data >= filtros.DataInicial);
            if (filtros.DataFinal.HasValue)
                Where = Where.And(x => x.Data <= filtros.DataFinal);

            // The note number is matched against the origin note, so all remittances of that note
            // are returned.
            if (filtros.NumeroNota != null && filtros.NumeroNota > 0)
                Where = Where.And(x => x.NumeroNotaOrigem == filtros.NumeroNota);

            return Where;
        }

        /// <summary>
        /// Fills the caption rows shown by the Filtro subreport, using the display names carried in
        /// the filter object for each active code filter.
        /// </summary>
        private void CarregaFiltros()
        {
            // There is no null check, because Gerar has already rejected a null or empty company
            // list.
            if (filtros.CodEmpresas.Count > 0)
                listFiltros.Add(new Filtro("Empresa(s):", string.Join(",", filtros.Empresas.Select(x => x))));
            if (filtros.CodClientes != null && filtros.CodClientes.Count > 0)
                listFiltros.Add(new Filtro("Cliente(s):", string.Join(",", filtros.Clientes.Select(x => x))));
            if (filtros.CodProdutosGrupos != null && filtros.CodProdutosGrupos.Count > 0)
                listFiltros.Add(new Filtro("Grupo(s):", string.Join(",", filtros.ProdutosGrupos.Select(x => x))));
            if (filtros.CodProdutos != null && filtros.CodProdutos.Count > 0)
                listFiltros.Add(new Filtro("Produto(s):", string.Join(",", filtros.Produtos.Select(x => x))));
            if (filtros.CodProdutosMarcas != null && filtros.CodProdutosMarcas > 0)
                listFiltros.Add(new Filtro("Marca:", filtros.ProdutosMarca));
            // Round-trips the date through its string form to print it as dd/MM/yyyy.
            if (filtros.DataInicial.HasValue)
                listFiltros.Add(new Filtro("Data Inicial:", ConversorHelper.Date(filtros.DataInicial.ToString()).ToString("dd/MM/yyyy")));
            if (filtros.DataFinal.HasValue)
                listFiltros.Add(new Filtro("Data Final:", ConversorHelper.Date(filtros.DataFinal.ToString()).ToString("dd/MM/yyyy")));
            if (filtros.CodFornecedores != null && filtros.CodFornecedores > 0)
                listFiltros.Add(new Filtro("Fornecedor:", filtros.Fornecedor));
            if (filtros.CodVendedores != null && filtros.CodVendedores.Count > 0)
                listFiltros.Add(new Filtro("Vendedor:", string.Join(",", filtros.Vendedor.Select(x => x))));
            if (filtros.CodVendedoresAuxiliar != null && filtros.CodVendedoresAuxiliar > 0)
                listFiltros.Add(new Filtro("Vendedor Auxiliar:", filtros.VendedorAuxiliar));
            // The caption names the note as a purchase or sale note, using the enum description of
            // TipoCompraVenda.
            if (filtros.NumeroNota != null && filtros.NumeroNota > 0)
                listFiltros.Add(new Filtro(string.Format("Nota Fiscal de {0}:", EnumHelper.RetornaDescricaoDoEnumerado(filtros.TipoCompraVenda, true)), filtros.NumeroNota.ToString()));
        }

        /// <summary>
        /// Called by the viewer for each subreport instance and picks the data by the subreport
        /// path.
        /// </summary>
        private void LocalReport_SubreportProcessing(object sender, SubreportProcessingEventArgs e)
        {
            if (e.ReportPath == nameof(Rec_Filtro.Filtro))
            {
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource(nameof(Rec_Filtro.Filtro), listFiltros));
            }
            else if (e.ReportPath == nameof(Rec_CompraVendaEntregaFutura.CompraVendaEntregaFuturaRemessas))
            {
                // The first parameter of the remittance subreport carries the origin note code.
                // Only that note's remittances are passed, ordered by note number.
                int codNotasOrigem = e.Parameters[0].Values[0].Int();
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("MV_CompraVendaFuturaRemessa", listCompraVendaFuturaRemessas.Where(x => x.CodNotasOrigem == codNotasOrigem).OrderBy(x => x.NumeroNota).ToList()));
            }
        }
    }
}
