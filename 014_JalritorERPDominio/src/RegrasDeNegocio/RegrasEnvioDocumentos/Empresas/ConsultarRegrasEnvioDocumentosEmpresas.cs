using RR = Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Empresas.Entidades;
using System.Linq.Expressions;
using LinqKit;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Empresas
{
    /// <summary>
    /// Classe para consulta de regras de envio de documentos - empresas
    /// </summary>
    public class ConsultarRegrasEnvioDocumentosEmpresas
    {
        /// <summary>
        /// Instância da classe de acesso aos dados
        /// </summary>
        private DataBaseEntities _db;

        /// <summary>
        /// Construtor padrão da classe
        /// </summary>
        /// <param name="db">Repositório gerenciador da instância da classe</param>
        public ConsultarRegrasEnvioDocumentosEmpresas(DataBaseEntities db = null)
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
        /// <returns>Lista com marcação de empresas associadas a uma determinada regra de envio de documentos</returns>
        public IQueryable<MV_EmpresasRegrasEnvioDocumentos> CarregarDadosEmpresas(int codRegrasEnvioDocumentos)
        {
            // The inner join drops any link whose CodEmpresas has no row in TAB_Empresas.
            // CodRegrasEnvioDocumentos is not projected, so it stays 0 in each result. Rows come
            // ordered by link key Cod.
            IQueryable<MV_EmpresasRegrasEnvioDocumentos> query = _db.TAB_RegrasEnvioDocumentosEmpresas
                                          .Join(_db.TAB_Empresas,
                                                remp => remp.CodEmpresas,
                                                emp => emp.Cod,
                                                (remp, emp) => new { remp, emp })
                                         .Where(remp => remp.remp.CodRegrasEnvioDocumentos == codRegrasEnvioDocumentos)
                                         .OrderBy(remp => remp.remp.Cod)
                                         .Select(remp => new MV_EmpresasRegrasEnvioDocumentos()
                                         {
                                             Cod = remp.remp.Cod,
                                             CodEmpresas = remp.emp.Cod,
                                             Descricao = remp.emp.Descricao
                                         });

            // The query is deferred and only runs when enumerated, so the context must still be
            // alive then.
            return query;
        }
    }
}
