/*
 * Exposes the stored stock-to-tax-authority records as a query of MV_EstoqueFisco view models.
 * CarregarDados returns an IQueryable without running it. Callers can add filters, sorting or
 * paging, which EF translates into the SQL that runs when the query is enumerated. The projection
 * copies every column one to one.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.BlocoX.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelPAF;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.PAF
{
    internal class ConsultarEstoqueFisco
    {
        private DataBaseEntities db;

        /// <summary>
        /// Uses the given context or creates a new one. The returned query stays bound to this
        /// context, so the context must still be alive when the query is enumerated.
        /// </summary>
        public ConsultarEstoqueFisco(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public IQueryable<MV_EstoqueFisco> CarregarDados()
        {
            IQueryable<MV_EstoqueFisco> consulta = from est in db.paf_TAB_EstoqueFisco
                                                   select new MV_EstoqueFisco()
                                                   {
                                                       Cod = est.Cod,
                                                       CodEmpresas = est.CodEmpresas,
                                                       DataReferencia = est.DataReferencia,
                                                       DataEnvioFisco = est.DataEnvioFisco,
                                                       NomeArquivoEstoque = est.NomeArquivoEstoque,
                                                       NumeroRecibo = est.NumeroRecibo,
                                                       StatusEnvio = est.StatusEnvio,
                                                       ArquivoBlocoXEstoque = est.ArquivoBlocoXEstoque,
                                                       MensagemRetorno = est.MensagemRetorno
                                                   };

            return consulta;
        }
    }
}
