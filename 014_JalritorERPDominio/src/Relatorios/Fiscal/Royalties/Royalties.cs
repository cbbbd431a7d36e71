/*
 * Produces the royalties report. Rows from CarregarDadosRelatorio fill a ReportViewer bound to the
 * RL_Royalties definition, which Gerar renders into the UpdatePanel and GerarBytes returns as
 * bytes. An empty result stops with a warning instead of producing an empty report.
 */
using Jalritor.ERP.Dominio.Relatorios.Fiscal.Royalties.ModelView;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.UI;
using Jalritor.Util.UI.Mensagens.Exception;
namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.Royalties
{
    public partial class Royalties
    {
        UpdatePanel _upp;
        DataBaseEntities _db = null;
        /// <summary>
        /// Holds the rows of the latest GerarRelatorio call and is replaced on each call.
        /// </summary>
        List<MV_Royalties> _royalties = new List<MV_Royalties>();

        /// <summary>
        /// Uses the given entity context if there is one; otherwise creates its own.
        /// </summary>
        public Royalties(UpdatePanel upp, DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
            _upp = upp;
        }

        public void Gerar(FiltrosRoyalties filtros)
        {
            GerarRelatorio(filtros).Gerar(_upp);
        }

        public byte[] GerarBytes(FiltrosRoyalties filtros)
        {
            return GerarRelatorio(filtros).GerarBytes();
        }

        private ReportViewer GerarRelatorio(FiltrosRoyalties filtros)
        {

            _royalties = CarregarDadosRelatorio(filtros).ToList();

            // With no rows, a RegraDeNegocioException marked as a warning is thrown, so neither
            // Gerar nor GerarBytes renders anything.
            if (_royalties.Count == 0)
                throw new RegraDeNegocioException("Nenhuma nota encontrada.").asWarning();

            ReportViewer rv = new ReportViewer();
            rv.ReportDefinition = Rec_Royalties.RL_Royalties;

            rv.ReportDataSource.Add(new ReportDataSource("MV_Royalties", _royalties));

            rv.Width = 21M;
            rv.CodEmpresaLogo = filtros.CodEmpresas;
            rv.ModoImpressao = filtros.ModoImpressao;
            return rv;
        }
    }
}
