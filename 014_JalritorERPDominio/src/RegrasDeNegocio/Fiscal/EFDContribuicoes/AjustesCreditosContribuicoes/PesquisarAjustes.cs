/*
 * Loads a single credit adjustment (M110/M510) or contribution adjustment (M220/M620) by its key
 * through the shared or a newly created context. A missing row becomes a business-rule exception
 * with a message for the user instead of a null return.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.AjustesCreditosContribuicoes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.AjustesCreditosContribuicoes
{
    public class PesquisarAjustes
    {
        private DataBaseEntities _db = null;

        public PesquisarAjustes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_EFDContribuicoesM110M510 PesquisarCredito(int cod)
        {
            // Find checks the entities the context is already tracking before it queries the
            // database, so a row added earlier on a shared context and not yet saved can be found
            // here.
            var ajuste = _db.TAB_EFDContribuicoesM110M510.Find(cod);
            if (ajuste == null)
                throw new RegraDeNegocioException("Ajuste de crédito pesquisado não foi encontrado.");

            return ajuste;
        }

        public TAB_EFDContribuicoesM220M620 PesquisarContribuicao(int cod)
        {
            var ajuste = _db.TAB_EFDContribuicoesM220M620.Find(cod);
            if (ajuste == null)
                throw new RegraDeNegocioException("Ajuste de contribuição pesquisado não foi encontrado.");

            return ajuste;
        }
    }
}
