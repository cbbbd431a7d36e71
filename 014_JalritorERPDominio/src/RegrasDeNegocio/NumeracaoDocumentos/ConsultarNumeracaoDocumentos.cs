/*
 * Builds a deferred query over document-numbering rows joined to their company's description. It
 * narrows the rows by optional document types, company and year, then orders them by a column
 * chosen by name. The constructor uses the DataBaseEntities context it is given or creates its
 * own. The query is only composed here; it runs when the caller enumerates the returned
 * IQueryable.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.NumeracaoDocumentos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System;
using System.Linq;
using LinqKit;
using Evvavex.Util;
using System.Collections.Generic;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.NumeracaoDocumentos
{
    public class ConsultarNumeracaoDocumentos
    {
        private Repositorio.DataBaseEntities db;

        /// <summary>
        /// Passing a context lets this query share it with other operations; leaving it null gives
        /// this instance a private context.
        /// </summary>
        public ConsultarNumeracaoDocumentos(Repositorio.DataBaseEntities db = null)
        {
            if (db == null)
                this.db = new Repositorio.DataBaseEntities();
            else
                this.db = db;
        }

        public IQueryable<MV_NumeracaoDocumentos> CarregarDados(List<TipoNumeracaoDocumento> tipoDocumentos, int? CodEmpresas, int? Ano,
           string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            // This is an inner join, so a numbering row whose company code has no matching
            // TAB_Empresas row never appears in the result.
            var consulta = from nd in db.TAB_NumeracaoDocumentos
                           join emp in db.TAB_Empresas on nd.CodEmpresas equals emp.Cod
                           select new MV_NumeracaoDocumentos
                           {
                               Cod = nd.Cod,
                               CodEmpresas = nd.CodEmpresas,
                               TipoDocumento = nd.TipoDocumento,
                               DescricaoEmpresa = emp.Descricao,
                               Ano = nd.Ano,
                               Numero = nd.Numero,
                           };

            // PredicateBuilder.True starts from a predicate that accepts every row, so with no
            // filters the whole joined set is returned.
            var predicate = LinqKit.PredicateBuilder.True<MV_NumeracaoDocumentos>();

            // A null or empty list means no type filter, not "match nothing".
            if (tipoDocumentos != null && tipoDocumentos.Any())
            {
                predicate = predicate.And(x => tipoDocumentos.Contains(x.TipoDocumento));
            }

            // The company and year filters are added only when ConversorHelper.Int gives a
            // positive value for them.
            if (ConversorHelper.Int(CodEmpresas) > 0)
            {
                predicate = predicate.And(x => x.CodEmpresas == CodEmpresas);
            }

            if (ConversorHelper.Int(Ano) > 0)
            {
                predicate = predicate.And(x => x.Ano == Ano);
            }

            // AsExpandable lets LinqKit expand the combined predicate so the query provider can
            // translate it.
            consulta = consulta.AsExpandable().Where(predicate);


            // Any other ordem, including the default empty string, falls to descending by Numero
            // and ignores direcaoOrdem; for example, ordem "Ano" with Ascending orders by year
            // from low to high.
            switch (ordem)
            {
                case "DescricaoEmpresa":
                    if (direcaoOrdem == SortDirection.Ascending)
                        consulta = consulta.OrderBy(x => x.DescricaoEmpresa);
                    else
                        consulta = consulta.OrderByDescending(x => x.DescricaoEmpresa);
                    break;
                case "Ano":
                    if (direcaoOrdem == SortDirection.Ascending)
                        consulta = consulta.OrderBy(x => x.Ano);
                    else
                        consulta = consulta.OrderByDescending(x => x.Ano);
                    break;

                case "Numero":
                    if (direcaoOrdem == SortDirection.Ascending)
                        consulta = consulta.OrderBy(x => x.Numero);
                    else
                        consulta = consulta.OrderByDescending(x => x.Numero);
                    break;
                default:
                    consulta = consulta.OrderByDescending(x => x.Numero);
                    break;
            }

            return consulta;
        }

    }
}
