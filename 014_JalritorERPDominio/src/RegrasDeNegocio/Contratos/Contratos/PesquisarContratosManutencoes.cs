using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Contratos.Contratos
{
    /// <summary>
    ///  Regra de pesquisa de manutenções do contrato.
    /// </summary>
    public class PesquisarContratosManutencoes
    {
        /// <summary>
        /// Contexto de acesso a Entidade.
        /// </summary>
        private DataBaseEntities _db;

        /// <summary>
        /// Regra de pesquisa de manutenções do contrato.
        /// </summary>
        /// <param name="db">Conexão fornecida pelo chamador.</param>
        public PesquisarContratosManutencoes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Pesquisar manutenções do contrato relacionados ao código do contrato.
        /// </summary>
        /// <param name="codContratos">Código do contrato</param>
        public List<TAB_ContratosManutencoes> Pesquisar(int codContratos)
        {
            // ToList runs the query here, so the result no longer depends on the context.
            List<TAB_ContratosManutencoes> contratosManu = _db.TAB_ContratosManutencoes.Where(manu => manu.CodContratos == codContratos).ToList();

            // An empty result is treated as an error. Callers get an exception, never an empty
            // list.
            if (!contratosManu.Any())
                throw new RegraDeNegocioException("Não foram encontradas manutenções para o contrato pesquisado.");

            return contratosManu;
        }
    }
}
