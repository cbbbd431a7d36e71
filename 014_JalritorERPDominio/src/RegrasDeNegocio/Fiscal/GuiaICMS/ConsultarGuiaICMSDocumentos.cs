/*
 * Reads ICMS guide document rows through one database context, which the caller can pass in or
 * which the constructor creates. CarregarDados joins each guide-document row to its note and that
 * note's client, and filters by guide or, when no guide is given, by user. It then sorts by a
 * named column and returns a query that has not run yet. RetornaDocumentosUsuario loads the
 * current session user's documents that are not yet linked to any guide.
 */
using Jalritor.ERP.Dominio.Repositorio;
using System.Collections.Generic;
using System.Linq;
using System.Data.Entity;
using LinqKit;
using System;
using System.Web.UI;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaICMS.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaICMS
{
    public class ConsultarGuiaICMSDocumentos
    {
        private DataBaseEntities _db;

        public ConsultarGuiaICMSDocumentos(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }
        /// <summary>
        /// The query only runs when the caller enumerates it, so the caller can still add paging or
        /// projection to it.
        /// </summary>
        public IQueryable<MV_GuiaICMSDocumentos> CarregarDados(FiltrosGuiaICMSDocumentos filtros)
        {
            // These are inner joins, so a document with no matching note, or whose note has no
            // matching client, is left out of the results.
            var data = (from gd in _db.TAB_ICMGuiasDocumentos
                        join nt in _db.TAB_Notas on gd.CodNotas equals nt.Cod
                        join cli in _db.TAB_Clientes on nt.CodClientes equals cli.Cod
                        select new MV_GuiaICMSDocumentos
                        {
                            Cod = gd.Cod,
                            NumeroNota = nt.NumeroNota,
                            CodClientes = nt.CodClientes,
                            Cliente = cli.Descricao,
                            Data = DbFunctions.TruncateTime((DateTime?)nt.DataEmissao),
                            CodICMGuias = gd.CodICMGuias,
                            ValorAjuste = gd.ValorAjuste,
                            ValorNota = nt.ValorContabil,
                            CodUsuarios = gd.CodUsuarios
                        });

            // The query starts from an always-true predicate so each filter below can be added
            // with And. If no filter applies, every joined row is returned.
            var predicate = PredicateBuilder.True<MV_GuiaICMSDocumentos>();

            // A CodICMGuias of zero or less means no guide filter.
            if (filtros.CodICMGuias > 0)
                predicate = predicate.And(x => x.CodICMGuias == filtros.CodICMGuias);
            // The user filter applies only when CodICMGuias is exactly 0. For example, guide 5
            // with user 3 filters by guide 5 only, while guide 0 with user 3 returns user 3's
            // documents. A negative CodICMGuias applies neither filter.
            if (filtros.CodUsuarios > 0 && filtros.CodICMGuias == 0)
                predicate = predicate.And(x => x.CodUsuarios == filtros.CodUsuarios);

            // AsExpandable lets LinqKit expand the combined predicate into an expression Entity
            // Framework can translate.
            data = data.AsExpandable().Where(predicate);

            // seta ordem, padrão é o campo data descendente caso a ordem e ordem dirção não seja setado
            String Ordem = "";
            // Ordem and DirecaoOrdem fall back separately. For example, Ordem "Cliente" with no
            // direction sorts by client in descending order.
            SortDirection DirecaoOrdem = SortDirection.Descending;

            // Se a proprieade Ordem e DirecaoOrdem está preenchida, usa os valores da consulta
            if (!String.IsNullOrEmpty(filtros.Ordem))
                Ordem = filtros.Ordem;
            if (filtros.DirecaoOrdem.HasValue)
                DirecaoOrdem = filtros.DirecaoOrdem.Value;

            // Ordem must match a case exactly, including letter case. Any other value sorts by
            // Data descending and ignores DirecaoOrdem.
            switch (Ordem)
            {
                case "NumeroNota":
                    if (DirecaoOrdem == SortDirection.Ascending)
                        data = data.OrderBy(x => x.NumeroNota);
                    else
                        data = data.OrderByDescending(x => x.NumeroNota);
                    break;
                case "Cliente":
                    if (DirecaoOrdem == SortDirection.Ascending)
                        data = data.OrderBy(x => x.Cliente);
                    else
                        data = data.OrderByDescending(x => x.Cliente);
                    break;
                case "Data":
                    if (DirecaoOrdem == SortDirection.Ascending)
                        data = data.OrderBy(x => x.Data);
                    else
                        data = data.OrderByDescending(x => x.Data);
                    break;
                case "ValorAjuste":
                    if (DirecaoOrdem == SortDirection.Ascending)
                        data = data.OrderBy(x => x.ValorAjuste);
                    else
                        data = data.OrderByDescending(x => x.ValorAjuste);
                    break;
                case "ValorNota":
                    if (DirecaoOrdem == SortDirection.Ascending)
                        data = data.OrderBy(x => x.ValorNota);
                    else
                        data = data.OrderByDescending(x => x.ValorNota);
                    break;
                default:
                    data = data.OrderByDescending(x => x.Data);
                    break;
            }
            return data;
        }

        /// <summary>
        /// Returns an empty list when edit is true.
        /// </summary>
        public List<GuiaICMSDocumentos> RetornaDocumentosUsuario(bool edit)
        {
            List<GuiaICMSDocumentos> retorno = new List<GuiaICMSDocumentos>();

            if (!edit)
            {
                // The filter keeps the session user's documents that have no guide yet. ToList
                // runs the query at once. A missing note code becomes 0, and the rows come back as
                // new GuiaICMSDocumentos objects, not tracked entities.
                retorno.AddRange(_db.TAB_ICMGuiasDocumentos
                    .Where(d => d.CodUsuarios == _db.SessionUser.Cod
                                && d.CodICMGuias == null)
                               .Select(d => new GuiaICMSDocumentos
                               {
                                   Cod = d.Cod,
                                   CodICMGuias = null,
                                   CodNotas = d.CodNotas ?? 0,
                                   ValorAjuste = d.ValorAjuste
                               })
                               .ToList());
            }
            return retorno;
        }
    }
}
