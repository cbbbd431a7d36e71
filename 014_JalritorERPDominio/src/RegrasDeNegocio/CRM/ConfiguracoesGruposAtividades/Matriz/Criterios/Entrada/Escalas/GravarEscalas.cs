/*
 * Inserts or updates an entry-criterion scale from an MV_Escala, validating it against the context
 * and saving only when asked.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesGruposAtividades.Matriz.Criterios.Entrada.Escalas.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesGruposAtividades.Matriz.Criterios.Entrada.Escalas
{
    public class GravarEscalas
    {
        private DataBaseEntities _db;
        public GravarEscalas(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public Repositorio.ModelCRM.crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalas Gravar(MV_Escala mvEscala, bool PersisteEntidade)
        {
            try
            {
                Repositorio.ModelCRM.crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalas entidade = new Repositorio.ModelCRM.crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalas();
                Util.TipoDeValidacao tipoDeValidacao = Util.TipoDeValidacao.Inserir;

                // When Cod is above zero this is an update: the existing row is loaded and
                // validated as an edit, and a missing row aborts. Otherwise a new entity is bound
                // to the criterion in CodAtividadesGruposMatrizCriterios and validated as an
                // insert.
                if (mvEscala.Cod > 0)
                {
                    entidade = _db.crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalas.Find(mvEscala.Cod);
                    if (entidade == null)
                        throw new RegraDeNegocioException("Escala não foi encontrada, não foi possível realizar a atualização.");
                    tipoDeValidacao = Util.TipoDeValidacao.Editar;
                }
                else
                {
                    entidade.CodAtividadesGruposMatrizCriteriosEntrada = mvEscala.CodAtividadesGruposMatrizCriterios;
                    tipoDeValidacao = Util.TipoDeValidacao.Inserir;
                }

                // These fields are overwritten in both branches. The owning criterion is set only
                // on insert, so an update keeps the scale under its original criterion.
                entidade.Descricao = Evvavex.Util.ConversorHelper.String(mvEscala.Descricao);
                entidade.Peso = Evvavex.Util.ConversorHelper.Int(mvEscala.Peso);
                entidade.Ativo = mvEscala.Ativo;

                entidade.Validar(tipoDeValidacao, _db);

                // A loaded entity is marked Modified, so all its columns are written; a new entity
                // is added to the set. With PersisteEntidade false, nothing reaches the database
                // until the caller saves this context.
                if (mvEscala.Cod > 0)
                    _db.Entry(entidade).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalas.Add(entidade);

                if (PersisteEntidade)
                    _db.SaveChanges();

                return entidade;
            }
            catch (RegraDeNegocioException e)
            {
                // Rethrows with the same message and the caught exception as the inner one;
                // exceptions of other types propagate unchanged.
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
