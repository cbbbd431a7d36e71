/*
 * Loads one work-phase configuration by code and throws RegraDeNegocioException when it does not
 * exist. Find returns an entity already tracked by the context without a new query.
 */
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.ApuracaoICMS.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.FasesObra
{
    public class PesquisarFasesObra
    {
        DataBaseEntities _db;
        public PesquisarFasesObra(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_ConfiguradorFasesObra Pesquisar(int cod)
        {
            var fasesObraLocalizada = _db.TAB_ConfiguradorFasesObra.Find(cod);

            if (fasesObraLocalizada == null)
                throw new RegraDeNegocioException("Pesquisa da Fase de Obra não encontrada, realize a pesquisa novamente.");

            return fasesObraLocalizada;
        }

    }
}
