/*
 * Looks up one message by key with Find on its context and throws a RegraDeNegocioException
 * instead of returning null; the GravarMensagem updates depend on this.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Mensagens
{
    public class PesquisarMensagem
    {
        DataBaseEntities db;
        public PesquisarMensagem(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public TAB_Mensagens Pesquisar(int cod)
        {
            // Find returns an entity already tracked by this context before querying the database.
            TAB_Mensagens m = db.TAB_Mensagens.Find(cod);
            if(m == null) throw new RegraDeNegocioException("Mensagem pesquisada não foi encontrada."); 
            return m;


        }


    }

}
