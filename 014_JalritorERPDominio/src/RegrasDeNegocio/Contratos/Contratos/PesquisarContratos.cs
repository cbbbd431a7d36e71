using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Contratos.Contratos
{
    /// <summary>
    /// Regra de pesquisa de contrato.
    /// </summary>
    public class PesquisarContratos
    {
        private DataBaseEntities _db;

        public PesquisarContratos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Pesquisar contrato pelo código da tabela TAB_Contratos; a missing code is reported as a
        /// business exception, never as a null return.
        /// </summary>
        public TAB_Contratos Pesquisar(int cod)
        {
            TAB_Contratos contrato = _db.TAB_Contratos.Find(cod);

            if (contrato == null)
                throw new RegraDeNegocioException("Contrato pesquisado não foi encontrado.");

            return contrato;
        }
    }
}
