/*
 * Reads, deletes and saves the entry criteria of a matrix through Entity Framework. Each class
 * uses the DataBaseEntities context passed to it, or creates one when the argument is null.
 * Sharing one context lets callers run deletes and saves with PersisteEntidade false and then
 * commit them all with one SaveChanges. CarregarDados returns rows as MV_CriterioEntrada.
 * GravarCriteriosEntrada turns such a row back into an entity, inserting when Cod is zero or less
 * and updating otherwise.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesGruposAtividades.Matriz.Criterios.Entrada.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesGruposAtividades.Matriz.Criterios.Entrada
{
    public class ConsultarCriteriosEntrada
    {
        private DataBaseEntities _db;

        public ConsultarCriteriosEntrada(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }
        /// <summary>
        /// Builds the query but does not run it; it runs when enumerated, so the context must still
        /// be alive then. With pesquisarInativos true (the default), both active and inactive
        /// criteria are returned; with false, only Ativo ones. Results are ordered by Cod.
        /// </summary>
        public IQueryable<MV_CriterioEntrada> CarregarDados(int codAtividadesGruposMatriz,bool pesquisarInativos = true)
        {
            IQueryable<MV_CriterioEntrada> resultado = null;

            resultado = _db.crm_TAB_AtividadesGruposMatrizCriteriosEntrada.AsNoTracking()
                    .Where(criterios => criterios.CodAtividadesGruposMatriz == codAtividadesGruposMatriz && (pesquisarInativos || criterios.Ativo))
                        .OrderBy(criterios => criterios.Cod)
                            .Select(criterios => new MV_CriterioEntrada()
                            {
                                Cod = criterios.Cod,
                                CodAtividadesGruposMatriz = criterios.CodAtividadesGruposMatriz,
                                Descricao = criterios.Descricao,
                                Ativo = criterios.Ativo
                            });

            return resultado;
        }
    }
    public class ExcluirCriteriosEntrada
    {
        private DataBaseEntities _db;

        public ExcluirCriteriosEntrada(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }
        /// <summary>
        /// Looks the criterion up by key, runs its delete validation against the same context, then
        /// marks it removed. With PersisteEntidade false the removal stays pending until the caller
        /// saves the context.
        /// </summary>
        public void Excluir(int codAtividadesGruposMatrizCriterios, bool PersisteEntidade)
        {
            try
            {
                crm_TAB_AtividadesGruposMatrizCriteriosEntrada entidade = _db.crm_TAB_AtividadesGruposMatrizCriteriosEntrada.Find(codAtividadesGruposMatrizCriterios);
                if (entidade == null)
                    throw new RegraDeNegocioException("Critério não foi encontrado, não foi possível realizar a exclusão.");

                entidade.Validar(Util.TipoDeValidacao.Deletar, _db);

                _db.crm_TAB_AtividadesGruposMatrizCriteriosEntrada.Remove(entidade);

                if (PersisteEntidade)
                    _db.SaveChanges();
            }
            catch (RegraDeNegocioException e)
            {
                // Rethrows with the same message and the caught exception as the inner one;
                // exceptions of other types pass through unwrapped.
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
    public class GravarCriteriosEntrada
    {
        private DataBaseEntities _db;
        public GravarCriteriosEntrada(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// When Cod is above zero, the existing row is loaded and validated as an edit, and a
        /// missing row aborts. Otherwise a new entity takes the matrix code and is validated as an
        /// insert. Only Descricao and Ativo are copied in both cases, so an update never moves a
        /// criterion to another matrix.
        /// </summary>
        public crm_TAB_AtividadesGruposMatrizCriteriosEntrada Gravar(MV_CriterioEntrada criterio, bool PersisteEntidade)
        {
            try
            {
                crm_TAB_AtividadesGruposMatrizCriteriosEntrada entidade = new crm_TAB_AtividadesGruposMatrizCriteriosEntrada();
                Util.TipoDeValidacao tipoDeValidacao = Util.TipoDeValidacao.Inserir;

                if (criterio.Cod > 0)
                {
                    entidade = _db.crm_TAB_AtividadesGruposMatrizCriteriosEntrada.Find(criterio.Cod);
                    if (entidade == null)
                        throw new RegraDeNegocioException("Critério não foi encontrado, não foi possível realizar a atualização.");

                    tipoDeValidacao = Util.TipoDeValidacao.Editar;
                }
                else
                {
                    entidade.CodAtividadesGruposMatriz = criterio.CodAtividadesGruposMatriz;
                    tipoDeValidacao = Util.TipoDeValidacao.Inserir;
                }

                entidade.Descricao = Evvavex.Util.ConversorHelper.String(criterio.Descricao);
                entidade.Ativo = criterio.Ativo;

                entidade.Validar(tipoDeValidacao, _db);

                // An entity loaded by Find is already tracked; setting it to Modified marks all
                // its properties as changed, so every column is written on save. A new entity is
                // added to the set instead.
                if (criterio.Cod > 0)
                    _db.Entry(entidade).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.crm_TAB_AtividadesGruposMatrizCriteriosEntrada.Add(entidade);

                if (PersisteEntidade)
                    _db.SaveChanges();

                return entidade;
            }
            catch (RegraDeNegocioException e)
            {
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
