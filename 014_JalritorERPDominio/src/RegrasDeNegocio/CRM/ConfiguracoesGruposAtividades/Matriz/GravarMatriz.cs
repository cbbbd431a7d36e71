/*
 * Creates or updates a matrix from MV_Matriz. A positive Cod loads and updates the existing row;
 * any other value builds a new row tied to the given activity group. The description is passed
 * through ConversorHelper.String, the entity is validated for the chosen mode and then marked
 * modified or added. It is saved only when the caller asks.
 */
using System.Data.Entity;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesGruposAtividades.Matriz.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesGruposAtividades.Matriz
{
    public class GravarMatriz
    {
        private DataBaseEntities _db;

        public GravarMatriz(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public crm_TAB_AtividadesGruposMatriz Gravar(MV_Matriz matriz, bool PersisteEntidade)
        {
            try
            {
                // On update this object is replaced by the tracked row; on insert it is used as
                // is, for example Cod 0 takes the else branch.
                crm_TAB_AtividadesGruposMatriz entidade  = new crm_TAB_AtividadesGruposMatriz();
                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Incluir;

                if (matriz.Cod > 0)
                {
                    entidade = _db.crm_TAB_AtividadesGruposMatriz.Find(matriz.Cod);
                    if (entidade == null)
                        throw new RegraDeNegocioException("Matriz não foi encontrada, não foi possível realizar a atualização.");

                    tipoDeValidacao = TipoDeValidacao.Alterar;
                }
                else
                {
                    // The group is copied only for new matrices, so an update keeps the row's
                    // original group.
                    entidade.CodAtividadesGrupos = matriz.CodAtividadesGrupos;
                    tipoDeValidacao = TipoDeValidacao.Incluir;
                }

                entidade.Descricao = ConversorHelper.String(matriz.Descricao);

                entidade.Validar(tipoDeValidacao, _db);

                // Setting the state to Modified makes EF update every mapped column of the row on
                // save, not only the changed ones.
                if (matriz.Cod > 0)
                    _db.Entry(entidade).State = EntityState.Modified;
                else
                    _db.crm_TAB_AtividadesGruposMatriz.Add(entidade);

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
