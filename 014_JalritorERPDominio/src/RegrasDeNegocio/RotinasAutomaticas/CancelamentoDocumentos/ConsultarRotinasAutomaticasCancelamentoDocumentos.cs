/*
 * Builds a deferred query over document-cancellation routine configurations, newest code first,
 * projecting each into a view with its linked company codes, company descriptions and document
 * type. The result is then narrowed to configurations linked to at least one company from the
 * permission check on the same context, or linked to no company at all. Nothing runs against the
 * database until the caller enumerates the returned query.
 */
using System.Linq;
using System.Linq.Expressions;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.CancelamentoDocumentos.Entidades;
using LinqKit;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.CancelamentoDocumentos
{
    /// <summary>
    /// Regras referente a consulta de cancelamento de documentos
    /// </summary>
    public class ConsultarRotinasAutomaticasCancelamentoDocumentos
    {
        DataBaseEntities db;
        /// <summary>
        /// Reuses a supplied context so this query can share it with other work; otherwise opens
        /// its own.
        /// </summary>
        public ConsultarRotinasAutomaticasCancelamentoDocumentos(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public IQueryable<MV_ConsultaRotinasAutomaticasCancelamentoDocumentos> CarregarDados()
        {
            //JOINS
            var query = db.TAB_RotinasAutomaticasCancelamentoDocumentos.OrderByDescending(doc => doc.Cod).Select(doc => new MV_ConsultaRotinasAutomaticasCancelamentoDocumentos
            {
                Cod = doc.Cod,
                CodEmpresas = db.TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas.Where(emp => emp.CodRotinasAutomaticasCancelamentoDocumentos == doc.Cod).Select(emp => emp.CodEmpresas).ToList(),
                Empresas = db.TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas.Where(emp => emp.CodRotinasAutomaticasCancelamentoDocumentos == doc.Cod).Select(emp => emp.TAB_Empresas.Descricao).ToList(),
                TipoDocumento = doc.TipoDocumento,
            });

            var queryEmpresaUsuario = new Permissao(db).Empresas();
            var predicado = PredicateBuilder.True<MV_ConsultaRotinasAutomaticasCancelamentoDocumentos>();
            // A configuration with no linked companies passes whatever the user's permitted
            // companies are.
            predicado = predicado.And(x => x.CodEmpresas.Any(p => queryEmpresaUsuario.Contains(p)) || x.CodEmpresas.Count == 0);
            // AsExpandable lets LinqKit expand the PredicateBuilder expression so the query
            // provider can translate it.
            query = query.AsExpandable().Where(predicado);

            return query;
        }
    }
}
