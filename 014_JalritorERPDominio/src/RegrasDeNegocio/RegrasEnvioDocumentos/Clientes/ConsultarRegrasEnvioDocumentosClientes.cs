using RR = Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Clientes.Entidades;
using System.Linq.Expressions;
using LinqKit;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Clientes
{
    /// <summary>
    /// Classe para consulta de regras de envio de documentos - clientes
    /// </summary>
    public class ConsultarRegrasEnvioDocumentosClientes
    {
        /// <summary>
        /// Instância da classe de acesso aos dados
        /// </summary>
        private DataBaseEntities _db;

        /// <summary>
        /// Construtor padrão da classe
        /// </summary>
        /// <param name="db">Repositório gerenciador da instância da classe</param>
        public ConsultarRegrasEnvioDocumentosClientes(DataBaseEntities db = null)
        {
            // A context passed in is shared, so this query runs against the caller's unit of work.
            // Without one, the class creates and keeps its own context.
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Método para carregar lista de regras de envio de documentos
        /// </summary>
        /// <param name="codRegrasEnvioDocumentos">Código da regra de envio de documentos</param>
        /// <returns>Lista com marcação de clientes associadas a uma determinada regra de envio de documentos</returns>
        public IQueryable<MV_ClientesRegrasEnvioDocumentos> CarregarDadosClientes(int codRegrasEnvioDocumentos)
        {
            // The inner join drops any link whose CodClientes has no row in TAB_Clientes.
            // CodRegrasEnvioDocumentos is not projected, so it stays 0 in each result. Rows come
            // ordered by link key Cod.
            IQueryable<MV_ClientesRegrasEnvioDocumentos> query = _db.TAB_RegrasEnvioDocumentosClientes
                                          .Join(_db.TAB_Clientes,
                                                rcli => rcli.CodClientes,
                                                cli => cli.Cod,
                                                (rcli, cli) => new { rcli, cli })
                                         .Where(rcli => rcli.rcli.CodRegrasEnvioDocumentos == codRegrasEnvioDocumentos)
                                         .OrderBy(rcli => rcli.rcli.Cod)
                                         .Select(rcli => new MV_ClientesRegrasEnvioDocumentos()
                                         {
                                             Cod = rcli.rcli.Cod,
                                             CodClientes = rcli.cli.Cod,
                                             Descricao = rcli.cli.Descricao
                                         });

            // The query is deferred and only runs when enumerated, so the context must still be
            // alive then.
            return query;
        }
    }
}
