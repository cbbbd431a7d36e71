using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Clientes.Entidades;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Clientes
{
    /// <summary>
    /// Classe responsável por consultar os clientes que vão ser utilizadas nas regras do ICMS
    /// </summary>
    public sealed class ConsultarRegrasICMSClientes
    {
        #region " Atributos "

        private readonly DataBaseEntities _db;

        #endregion

        #region " Construtores "

        /// <summary>
        /// Construtor da classe que consulta os clientes que vão ser utilizadas nas regras do ICMS
        /// </summary>
        public ConsultarRegrasICMSClientes(DataBaseEntities db)
        {
            // With no context supplied, the class opens its own. Its results are then not tracked
            // by any context the caller holds.
            _db = db ?? new DataBaseEntities();
        }

        #endregion

        #region " Métodos Públicos "

        /// <summary>
        /// Returns a deferred query that runs against _db only when enumerated, so the context must
        /// still be alive then. The inner join drops links whose customer row is missing. Cod is
        /// the link key, not the customer code, and is the value Excluir expects.
        /// </summary>
        public IQueryable<MV_ClientesRegrasICMS> CarregarDadosClientes(int codRegrasICMS)
        {
            var dadosBase = from remp in _db.TAB_RegrasICMSClientes
                            join cli in _db.TAB_Clientes on remp.CodClientes equals cli.Cod
                            where remp.CodRegrasICMS == codRegrasICMS
                            orderby remp.Cod
                            select new MV_ClientesRegrasICMS()
                            {
                                Cod = remp.Cod,
                                CodClientes = cli.Cod,
                                Descricao = cli.Descricao
                            };

            return dadosBase;
        }

        #endregion
    }
}
