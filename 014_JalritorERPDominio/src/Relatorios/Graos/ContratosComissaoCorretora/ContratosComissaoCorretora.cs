/*
 * Builds the contract commission report. GerarRelatorio stores the filter, checks it and records
 * the summary lines, then loads sale and/or purchase movements as chosen by TipoContrato.
 * GeraContratos turns those movements into contract rows, which go to a ReportViewer along with
 * the analysis type and a Filtro subreport. Gerar renders into the UpdatePanel given at
 * construction, and GerarBytes returns the rendered bytes. Work passes through instance fields in
 * a fixed order: filtros is set first, then listFiltros, listaMovimento and listaContratos are
 * filled, so the filter must be assigned before CarregaDadosRelatorio or MontaFiltros run.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using Jalritor.ERP.Dominio.Relatorios.Filtros;
using Rec_FiltroRelatorios = Jalritor.ERP.Dominio.Relatorios.Filtros.Rec_Filtro;
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Relatorios.Graos.ContratosComissaoCorretora.ModelView;
using System.Web.UI;
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using System.Data.Entity;
using LinqKit;

namespace Jalritor.ERP.Dominio.Relatorios.Graos.ContratosComissaoCorretora
{
    public partial class ContratosComissaoCorretora
    {
        private UpdatePanel upp;
        private FiltrosContratosComissaoCorretora filtros;
        private List<MV_Movimento> listaMovimento;
        private List<MV_Contratos> listaContratos;
        private List<Filtro> listFiltros;

        /// <summary>
        /// Context used for the session user and permission queries; the constructor creates its
        /// own when none is passed.
        /// </summary>
        private DataBaseEntities db = null;

        public ContratosComissaoCorretora(UpdatePanel upp, DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();

            this.upp = upp;
        }

        public void Gerar(FiltrosContratosComissaoCorretora filtros)
        {
            GerarRelatorio(filtros).Gerar(upp);
        }

        public byte[] GerarBytes(FiltrosContratosComissaoCorretora filtros)
        {
            return GerarRelatorio(filtros).GerarBytes();
        }

        /// <summary>
        /// Fills the data before the viewer is built, so a failed check or an empty result throws
        /// and no report is produced.
        /// </summary>
        private Relatorios.Impressao.ReportViewer GerarRelatorio(FiltrosContratosComissaoCorretora filtros)
        {
            this.filtros = filtros;

            CarregaDadosRelatorio();

            Relatorios.Impressao.ReportViewer rv = new Relatorios.Impressao.ReportViewer();
            rv.ReportDefinition = Rec_ContratosComissaoCorretora.ContratosComissaoCorretora;
            rv.ReportDataSource.Add(new Relatorios.Impressao.ReportDataSource("MV_Contratos", listaContratos));
            rv.ReportParameter.Add("TipoAnalise", filtros.TipoAnalise.RetornaIdDoEnumerado().ToString());
            rv.SubreportDefinition.Add(new Relatorios.Impressao.SubreportDefinition("Filtro", Rec_FiltroRelatorios.Filtro));
            rv.SubreportProcessing = LocalReport_SubreportProcessing;
            rv.ModoImpressao = filtros.ModoImpressao;
            // The logo company is the session's company code, falling back to 1 when that code is
            // not positive.
            rv.CodEmpresaLogo = db.SessionUser.CodEmpresa.Int() > 0 ? db.SessionUser.CodEmpresa.Int() : 1;
            return rv;
        }

       

        private void CarregaDadosRelatorio()
        {
            CarregaFiltros();

            IQueryable<MV_Movimento> movimentoContratosVenda = null;
            IQueryable<MV_Movimento> movimentoContratosCompra = null;
            IQueryable<MV_Movimento> movimentos = null;

            // 'V' loads sale movements, 'C' loads purchase movements and 'T' loads both.
            if (filtros.TipoContrato.Equals("V") || filtros.TipoContrato.Equals("T"))
            {
                movimentoContratosVenda = MovimentoContratosVenda();
            }

            if (filtros.TipoContrato.Equals("C") || filtros.TipoContrato.Equals("T"))
            {
                movimentoContratosCompra = MovimentoContratosCompraAF();
                // Purchase movements come from two queries joined with Concat, which keeps
                // duplicate rows, unlike Union.
                movimentoContratosCompra = movimentoContratosCompra.Concat(MovimentoContratosCompraNF());
            }

            if (movimentoContratosVenda != null) movimentos = movimentoContratosVenda;
            if (movimentoContratosCompra != null)
            {
                if (movimentos != null) movimentos = movimentos.Concat(movimentoContratosCompra);
                else movimentos = movimentoContratosCompra;

            }

            // The combined query runs against the database only here.
            listaMovimento = movimentos.ToList();
            if (listaMovimento.Count == 0)
                throw new RegraDeNegocioException("Nenhum registro encontrado.");

            //RETORNA cabeçalho dos contratos que contem o CPR
            listaContratos = GeraContratos(listaMovimento);
        }

        #region Movimentação

        /// <summary>
        /// Starts from PredicateBuilder.True so each And only narrows the result. Every query keeps
        /// Situacao "N" and companies the user is permitted to see, and then adds the optional
        /// company, broker or seller, and date limits.
        /// </summary>
        private System.Linq.Expressions.Expression<Func<MV_Movimento, bool>> MontaFiltros()
        {
            System.Linq.Expressions.Expression<Func<MV_Movimento, bool>> filtro = PredicateBuilder.True<MV_Movimento>();
            Permissao permissao = new Permissao(db);

            filtro = filtro.And(x => x.Situacao == "N");

            var empresas = permissao.QueryEmpresas();
            filtro = filtro.And(x => empresas.Contains(x.CodEmpresas));

            if (filtros.CodEmpresas.Count > 0)
                filtro = filtro.And(x => filtros.CodEmpresas.Contains(x.CodEmpresas));

            // Only the code that matches the chosen analysis type narrows the query.
            // CarregaFiltros has already rejected a missing code for that type.
            if (filtros.TipoAnalise == TipoAnalise.Corretora && filtros.CodClientesCorretora > 0)
                filtro = filtro.And(x => x.CodClientesCorretora == filtros.CodClientesCorretora);

            if (filtros.TipoAnalise == TipoAnalise.Vendedor && filtros.CodVendedores > 0)
                filtro = filtro.And(x => x.CodVendedores == filtros.CodVendedores);

            // Dates are compared after TruncateTime, so a DataFinal of day 10 still includes
            // movements at 23:59 on day 10.
            if (filtros.DataInicial.HasValue)
                filtro = filtro.And(x => DbFunctions.TruncateTime(x.Data) >= filtros.DataInicial);

            if (filtros.DataFinal.HasValue)
                filtro = filtro.And(x => DbFunctions.TruncateTime(x.Data) <= filtros.DataFinal);

            return filtro;
        }

      

        #endregion

        /// <summary>
        /// Type 0 means commission by value, and any other code means by bag quantity.
        /// </summary>
        private string RetornaTipoComissaoContrato(byte tipoComissao)
        {
            if (tipoComissao == 0)
                return "Valor";

            return "Quant.Sc";
        }

        /// <summary>
        /// Rebuilds the summary shown in the Filtro subreport on each run. It also throws when the
        /// analysis is by broker or seller and no code was given, before any query runs.
        /// </summary>
        private void CarregaFiltros()
        {
            listFiltros = new List<Filtro>();

            if (filtros.CodEmpresas != null && filtros.CodEmpresas.Count > 0)
                AdicionaFiltro("Empresa(s):", string.Join(",", filtros.Empresas));

            if (filtros.TipoAnalise == TipoAnalise.Corretora)
            {
                if (filtros.CodClientesCorretora.Int() > 0)
                    AdicionaFiltro("Corretora:", filtros.ClienteCorretora);
                else
                    throw new RegraDeNegocioException("Não foi informado a corretora.",
                                                        new Util.UI.Mensagens.AttributeValidation(nameof(filtros.CodClientesCorretora)));
            }

            if (filtros.TipoAnalise == TipoAnalise.Vendedor)
            {
                if (filtros.CodVendedores.Int() > 0)
                    AdicionaFiltro("Vendedor:", filtros.Vendedor);
                else
                    throw new RegraDeNegocioException("Não foi informado o vendedor.",
                                                       new Util.UI.Mensagens.AttributeValidation(nameof(filtros.CodVendedores)));
            }

            AdicionaFiltroData("Período:", filtros.DataInicial.ToString().DateNull(), filtros.DataFinal.ToString().DateNull());
            AdicionaFiltro("Tipo do Contrato:", filtros.TipoContratoDescricao);
        }

        private void AdicionaFiltro(string filtroDescricao, string filtroValor)
        {
            listFiltros.Add(new Filtro(filtroDescricao, filtroValor));
        }

        private void AdicionaFiltroData(string filtroDescricao, DateTime? DataInicial, DateTime? DataFinal)
        {
            listFiltros.Add(new Filtro(filtroDescricao, DataInicial, DataFinal));
        }

        /// <summary>
        /// Supplies the filter summary only to the subreport named "Filtro"; any other subreport
        /// gets no data source.
        /// </summary>
        private void LocalReport_SubreportProcessing(object sender, Microsoft.Reporting.WebForms.SubreportProcessingEventArgs e)
        {
            if (e.ReportPath == "Filtro")
            {
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("Filtro", listFiltros));
            }
        }






    }
}
