/*
 * Fetches an agrotoxico_TAB_ART row by primary key.
 */
using Jalritor.Util.UI.Mensagens.Exception;
using Repositorio = Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ResponsavelTecnico
{
    public class PesquisarResponsavelTecnico
    {
        private Repositorio.DataBaseEntities _db;
        public PesquisarResponsavelTecnico(Repositorio.DataBaseEntities db = null)
        {
            if (db != null)
            {
                _db = db;
            }
            else
            {
                _db = new Repositorio.DataBaseEntities();
            }
        }

        public Repositorio.ModelAgrotoxico.agrotoxico_TAB_ART Pesquisar(int codResponsavelTecnico)
        {
            // Find returns an entity already tracked by the context before querying the database,
            // so a shared context gives back its in-memory version; a missing key throws
            // RegraDeNegocioException instead of returning null.
            var tabResponsavelTecnico = _db.agrotoxico_TAB_ART.Find(codResponsavelTecnico);
            if (tabResponsavelTecnico == null)
                throw new RegraDeNegocioException("Responsável técnico não encontrado, realize a pesquisa novamente.");

            return tabResponsavelTecnico;
        }
    }
}
