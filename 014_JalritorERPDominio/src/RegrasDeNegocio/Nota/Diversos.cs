/*
 * Proposes and stores per-company note numbering by series, and lists and deletes tax entries tied
 * to notes that come from a fiscal document. ConfiguradorNumeracoesHelper reads the series of a
 * nature of operation, looks up the numbering row for that company and series, and proposes the
 * next number. AtualizaConfiguradorNumeracoes writes that proposal back into the context but
 * leaves saving to the caller. The query class builds a filtered, ordered query over tax rows
 * joined to products. The delete class validates, removes and saves one tax row. Both classes use
 * a context passed in by the caller, or create their own.
 */
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota
{
    public static class ConfiguradorNumeracoesHelper
    {
        /// <summary>
        /// The code must match an existing nature of operation: when none matches, FirstOrDefault
        /// yields null and reading serie.Serie throws.
        /// </summary>
        public static ConfiguradorNumeracoes RetornaConfiguradorNumeracoes(DataBaseEntities db, int codEmpresas, int codNaturezaOperacao)
        {
            var serie = (from nat in db.TAB_NaturezaOperacao
                         where nat.Cod == codNaturezaOperacao
                         select new
                         {
                             nat.Serie
                         }).FirstOrDefault();

            return RetornaConfiguradorNumeracoes(db, codEmpresas, serie.Serie);
        }
        private static ConfiguradorNumeracoes RetornaConfiguradorNumeracoes(DataBaseEntities db, int codEmpresas, string serie)
        {
            // A null, empty or blank series becomes "01", so the lookup and the fallback object
            // both use that value.
            if (string.IsNullOrWhiteSpace(serie))
                serie = "01";


            ConfiguradorNumeracoes numeroNota = new ConfiguradorNumeracoes();
            // Matches company and series exactly and takes the first matching row if there are
            // several.
            var config = db.TAB_ConfiguradorNumeracoes.Where(num => num.CodEmpresas == codEmpresas && num.Serie.Equals(serie)).FirstOrDefault();


            if (config != null)
            {
                numeroNota.Cod = config.Cod;
                numeroNota.CodEmpresas = config.CodEmpresas.GetValueOrDefault();
                numeroNota.Serie = config.Serie;
                numeroNota.Modelo = config.Modelo == null ? string.Empty : config.Modelo;
                // The stored Numero is the last number used, so the proposal is one higher: a
                // stored 41 gives 42, and a null stored value gives 0 + 1 = 1.
                numeroNota.Numero = config.Numero.GetValueOrDefault() + 1;
            }
            else
            {
                // Cod 0 marks a configuration with no row yet. AtualizaConfiguradorNumeracoes then
                // gets null from Find for that key, unless a row with Cod 0 exists, and inserts a
                // new row.
                numeroNota.Cod = 0;
                numeroNota.CodEmpresas = codEmpresas;
                numeroNota.Serie = serie;
                numeroNota.Modelo = "UN";
                numeroNota.Numero = 1;
            }

            return numeroNota;
        }
        /// <summary>
        /// Copies company, model, number and series onto the row with key numeroNota.Cod. It only
        /// changes the context without calling SaveChanges, so the caller must save, usually
        /// together with the note that consumed the number. The db reference is not reassigned.
        /// </summary>
        public static void AtualizaConfiguradorNumeracoes(ref DataBaseEntities db, ConfiguradorNumeracoes numeroNota)
        {
            var linha = db.TAB_ConfiguradorNumeracoes.Find(numeroNota.Cod);
            bool atualizar = true;
            if (linha == null)
            {
                var repo = new RepositorioEF<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_ConfiguradorNumeracoes> { Context = db };
                linha = new Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_ConfiguradorNumeracoes();
                // A new row gets its key from the repository's GetNext over Cod, run on the same
                // context, before it is added.
                linha.Cod = repo.GetNext(x => x.Cod);
                atualizar = false;
            }

            linha.CodEmpresas = numeroNota.CodEmpresas;
            linha.Modelo = numeroNota.Modelo;
            linha.Numero = numeroNota.Numero;
            linha.Serie = numeroNota.Serie;

            // An existing row is marked Modified as a whole, so all of its columns are written on
            // save.
            if (atualizar)
                db.Entry(linha).State = System.Data.Entity.EntityState.Modified;
            else
                db.TAB_ConfiguradorNumeracoes.Add(linha);
        }
    }
    public class ConsultarNotasImpostosProvenienteDocumentoFiscal
    {

        #region Atributos da Classe

        /// <summary>
        /// The context is shared with the caller when one is passed, so queries see the caller's
        /// tracked changes. Otherwise the instance owns a new context.
        /// </summary>
        private DataBaseEntities db;

        #endregion

        #region Construtores da Classe

        public ConsultarNotasImpostosProvenienteDocumentoFiscal(DataBaseEntities db = null)
        {
            if (db is null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        #endregion

        #region Métodos da Classe

        /// <summary>
        /// Returns a deferred query that runs only when enumerated. The inner join drops tax rows
        /// whose product code is null or has no matching product.
        /// </summary>
        public IQueryable<MV_ConsultarNotasImpostosProvenienteDocumentoFiscal> CarregarDados(FiltrosNotasImpostosProvenienteDocumentoFiscal filtros, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            var queryNotasImpostosProvenienteDocumentoFiscal = from imp in db.TAB_NotasImpostosProvenienteDocumentoFiscal
                                                               join prod in db.TAB_Produtos on imp.CodProdutos equals prod.Cod

                                                               select new MV_ConsultarNotasImpostosProvenienteDocumentoFiscal
                                                               {
                                                                   // Nullable numeric columns come back as 0 rather
                                                                   // than null, so sorting and display never see null
                                                                   // for those fields.
                                                                   Cod = imp.Cod,
                                                                   CodUsuarios = imp.CodUsuarios,
                                                                   CodNotas = imp.CodNotas,
                                                                   CodProdutos = imp.CodProdutos ?? 0,
                                                                   Produto = prod.Descricao,
                                                                   CodigoAjuste = imp.CodigoAjuste,
                                                                   Aliquota = imp.Aliquota ?? 0,
                                                                   Valor = imp.Valor ?? 0,
                                                                   ValorBase = imp.ValorBase ?? 0,
                                                               };
            // Starts from an always-true predicate so each And only narrows it. With no filters
            // set, every joined row is returned.
            System.Linq.Expressions.Expression<Func<MV_ConsultarNotasImpostosProvenienteDocumentoFiscal, bool>> filtro = PredicateBuilder.True<MV_ConsultarNotasImpostosProvenienteDocumentoFiscal>();

            // A filter value that is null or not positive is ignored rather than matched.
            if ((filtros.Cod ?? 0) > 0) filtro = filtro.And(x => x.Cod == filtros.Cod);
            if ((filtros.CodNotas ?? 0) > 0) filtro = filtro.And(x => x.CodNotas == filtros.CodNotas);
            if ((filtros.CodUsuarios ?? 0) > 0) filtro = filtro.And(x => x.CodUsuarios == filtros.CodUsuarios);



            // AsExpandable lets Entity Framework translate the LinqKit-composed predicate into
            // SQL.
            queryNotasImpostosProvenienteDocumentoFiscal = queryNotasImpostosProvenienteDocumentoFiscal.AsExpandable().Where(filtro);

            // Ordering set on the filters object takes precedence over the method arguments. For
            // example, an ordem of "Valor" with filtros.Ordem set to "Aliquota" sorts by Aliquota.
            if (!String.IsNullOrEmpty(filtros.Ordem)) ordem = filtros.Ordem;
            if (filtros.DirecaoOrdem.HasValue) direcaoOrdem = filtros.DirecaoOrdem.Value;

            // Names are matched case-sensitively. Any direction other than Ascending sorts
            // descending.
            switch (ordem)
            {
                case "Cod":
                    if (direcaoOrdem == SortDirection.Ascending)
                        queryNotasImpostosProvenienteDocumentoFiscal = queryNotasImpostosProvenienteDocumentoFiscal.OrderBy(x => x.Cod);
                    else
                        queryNotasImpostosProvenienteDocumentoFiscal = queryNotasImpostosProvenienteDocumentoFiscal.OrderByDescending(x => x.Cod);
                    break;
                case "CodProdutos":
                    if (direcaoOrdem == SortDirection.Ascending)
                        queryNotasImpostosProvenienteDocumentoFiscal = queryNotasImpostosProvenienteDocumentoFiscal.OrderBy(x => x.CodProdutos);
                    else
                        queryNotasImpostosProvenienteDocumentoFiscal = queryNotasImpostosProvenienteDocumentoFiscal.OrderByDescending(x => x.CodProdutos);
                    break;
                case "CodigoAjuste":
                    if (direcaoOrdem == SortDirection.Ascending)
                        queryNotasImpostosProvenienteDocumentoFiscal = queryNotasImpostosProvenienteDocumentoFiscal.OrderBy(x => x.CodigoAjuste);
                    else
                        queryNotasImpostosProvenienteDocumentoFiscal = queryNotasImpostosProvenienteDocumentoFiscal.OrderByDescending(x => x.CodigoAjuste);
                    break;
                case "Produto":
                    if (direcaoOrdem == SortDirection.Ascending)
                        queryNotasImpostosProvenienteDocumentoFiscal = queryNotasImpostosProvenienteDocumentoFiscal.OrderBy(x => x.Produto);
                    else
                        queryNotasImpostosProvenienteDocumentoFiscal = queryNotasImpostosProvenienteDocumentoFiscal.OrderByDescending(x => x.Produto);
                    break;
                case "Aliquota":
                    if (direcaoOrdem == SortDirection.Ascending)
                        queryNotasImpostosProvenienteDocumentoFiscal = queryNotasImpostosProvenienteDocumentoFiscal.OrderBy(x => x.Aliquota);
                    else
                        queryNotasImpostosProvenienteDocumentoFiscal = queryNotasImpostosProvenienteDocumentoFiscal.OrderByDescending(x => x.Aliquota);
                    break;
                case "Valor":
                    if (direcaoOrdem == SortDirection.Ascending)
                        queryNotasImpostosProvenienteDocumentoFiscal = queryNotasImpostosProvenienteDocumentoFiscal.OrderBy(x => x.Valor);
                    else
                        queryNotasImpostosProvenienteDocumentoFiscal = queryNotasImpostosProvenienteDocumentoFiscal.OrderByDescending(x => x.Valor);
                    break;
                case "ValorBase":
                    if (direcaoOrdem == SortDirection.Ascending)
                        queryNotasImpostosProvenienteDocumentoFiscal = queryNotasImpostosProvenienteDocumentoFiscal.OrderBy(x => x.ValorBase);
                    else
                        queryNotasImpostosProvenienteDocumentoFiscal = queryNotasImpostosProvenienteDocumentoFiscal.OrderByDescending(x => x.ValorBase);
                    break;
                // An empty or unknown column name ignores the chosen direction and sorts by Cod,
                // newest first.
                default:
                    queryNotasImpostosProvenienteDocumentoFiscal = queryNotasImpostosProvenienteDocumentoFiscal.OrderByDescending(x => x.Cod);
                    break;
            }

            return queryNotasImpostosProvenienteDocumentoFiscal;
        }

        #endregion

    }
    /// <summary>
    /// Deletes a single tax row through the context it holds, which is created when none is given.
    /// </summary>
    public class ExcluirNotasImpostosProvenienteDocumentoFiscal
    {
        #region Atributos da Classe

        private DataBaseEntities db;
        #endregion

        #region Construtores da Classe
        public ExcluirNotasImpostosProvenienteDocumentoFiscal(DataBaseEntities db = null)
        {
            if (db is null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }
        #endregion

        #region Métodos da Classe

        /// <summary>
        /// Looks up the row by primary key and runs its Excluir validation against the same context
        /// before removing it. It saves immediately, which also commits any other pending changes
        /// on a shared context.
        /// </summary>
        public void Excluir(int codNotasImposto)
        {
            try
            {
                var imposto = db.TAB_NotasImpostosProvenienteDocumentoFiscal.Find(codNotasImposto);
                // A missing key is reported as a business-rule error instead of being silently
                // ignored.
                if (imposto == null) throw new RegraDeNegocioException("Item do Imposto não encontrado para realizar a exclusão.");

                imposto.Validar(Jalritor.Util.TipoDeValidacao.Excluir, db);
                db.TAB_NotasImpostosProvenienteDocumentoFiscal.Remove(imposto);

                db.SaveChanges();
            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule errors are rethrown with the same message and the original as
                // inner exception. Other exception types pass through untouched.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
        #endregion

    }
}
