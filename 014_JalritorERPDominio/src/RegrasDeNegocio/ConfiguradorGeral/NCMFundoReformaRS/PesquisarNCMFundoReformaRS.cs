/*
 * Fetches one NCM entry of the Fundo Reforma RS configuration by key using the context's Find, and
 * throws a business rule error instead of returning null when the key has no row, so callers can
 * use the result directly.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;



namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.NCMFundoReformaRS
{
    public class PesquisarNCMFundoReformaRS
    {

        private DataBaseEntities db;

        public PesquisarNCMFundoReformaRS(DataBaseEntities db = null)
        {
            if (db != null)
            {
                this.db = db;
            }
            else
            {
                this.db = new DataBaseEntities();
            }
        }

        public TAB_ConfiguradorGeralNCMFundoReformaRS Pesquisar(int cod)
        {
            var NCM = db.TAB_ConfiguradorGeralNCMFundoReformaRS.Find(cod);
            if (NCM == null)
                throw new RegraDeNegocioException("NCM não encontrado.");

            return NCM;
        }
   
    }
}
