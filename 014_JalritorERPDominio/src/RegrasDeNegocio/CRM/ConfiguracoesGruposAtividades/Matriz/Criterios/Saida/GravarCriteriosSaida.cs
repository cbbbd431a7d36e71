/*
 * Inserts or updates one exit criterion from its view model. A positive Cod selects the existing
 * row for update; otherwise a new entity is created under the given matrix. Both paths copy the
 * weight range and priority, validate in the matching mode, attach the entity as modified or
 * added, and save only when asked. The method returns the entity.
 */
using System.Data.Entity;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesGruposAtividades.Matriz.Criterios.Saida.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesGruposAtividades.Matriz.Criterios.Saida
{
    public class GravarCriteriosSaida
    {
        private DataBaseEntities _db;

        public GravarCriteriosSaida(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public crm_TAB_AtividadesGruposMatrizCriteriosSaida Gravar(MV_CriterioSaida criterioSaida, bool PersisteEntidade)
        {
            try
            {
                // This object is discarded on the update path, where the tracked row returned by
                // Find replaces it.
                crm_TAB_AtividadesGruposMatrizCriteriosSaida entidade = new crm_TAB_AtividadesGruposMatrizCriteriosSaida();
                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Incluir;

                if (criterioSaida.Cod > 0)
                {
                    entidade = _db.crm_TAB_AtividadesGruposMatrizCriteriosSaida.Find(criterioSaida.Cod);
                    if (entidade == null)
                        throw new RegraDeNegocioException("Critério de saida não foi encontrado, não foi possível realizar a atualização.");

                    tipoDeValidacao = TipoDeValidacao.Alterar;
                }
                else
                {
                    // The parent matrix is set only on insert, so an update never moves a
                    // criterion to another matrix.
                    entidade.CodAtividadesGruposMatriz = criterioSaida.CodAtividadesGruposMatriz;
                    tipoDeValidacao = TipoDeValidacao.Incluir;
                }

                entidade.ValorInicialFaixaPeso = criterioSaida.ValorInicialFaixaPeso;
                entidade.ValorFinalFaixaPeso = criterioSaida.ValorFinalFaixaPeso;
                entidade.CodAtividadesPrioridades = criterioSaida.CodAtividadesPrioridades;

                // Validation runs after every field is copied, so it sees the final values; the
                // mode tells it whether the row is new or existing.
                entidade.Validar(tipoDeValidacao, _db);

                if (criterioSaida.Cod > 0)
                    _db.Entry(entidade).State = EntityState.Modified;
                else
                    _db.crm_TAB_AtividadesGruposMatrizCriteriosSaida.Add(entidade);

                if (PersisteEntidade)
                    _db.SaveChanges();

                return entidade;
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
