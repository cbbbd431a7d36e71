/*
 * Loads one client-visit image by primary key and raises a business error when no row matches.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Visitas.ClientesVisitasImagens
{
    public class PesquisarImagem
    {
        private DataBaseEntities db { get; set; }

        public PesquisarImagem(DataBaseEntities db)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        /// <summary>
        /// Find first looks at entities the context already tracks before querying, so an image
        /// added but not yet saved can also be returned.
        /// </summary>
        public TAB_ClientesVisitasImagens Pesquisar(int codImagensVisita)
        {
            TAB_ClientesVisitasImagens tabClientesVisitasImagens = db.TAB_ClientesVisitasImagens.Find(codImagensVisita);

            if (tabClientesVisitasImagens == null)
                throw new RegraDeNegocioException("Não foi possível encontrar a Imagem informada");

            return tabClientesVisitasImagens;
        }
    }
}
