/*
 * Inserts or updates one map-summary rate row from an MV_MapaResumoAliquota. When Editar is set,
 * the stored row is loaded by Cod, overwritten and marked Modified. Otherwise a new entity is
 * filled and added. Validar runs on the filled entity before it is marked or added, with Inclusao
 * or Edicao to match. SaveChanges is called only when persisteEntidade is true, so callers sharing
 * one context can stage several saves and commit them together.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelPAF;
using Jalritor.ERP.Dominio.RegrasDeNegocio.MapaResumo.Aliquotas.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.MapaResumo.Aliquotas
{
    public class GravarAliquota
    {
        DataBaseEntities db;

        public GravarAliquota(DataBaseEntities db = null)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        public paf_TAB_MapaResumoAliquotas Gravar(MV_MapaResumoAliquota aliquota, bool persisteEntidade)
        {
            try
            {
                paf_TAB_MapaResumoAliquotas mra = new paf_TAB_MapaResumoAliquotas();
                TipoDeValidacao tipoValidacao = TipoDeValidacao.Inclusao;

                // Se for editar, pesquisa o registro na base para atualizar
                if (aliquota.Editar)
                {
                    // Find returns null when no row has this Cod. On an insert, Cod is never read.
                    mra = db.paf_TAB_MapaResumoAliquotas.Find(aliquota.Cod);

                    if (mra == null)
                        throw new RegraDeNegocioException("Alíquota não foi encontrada, não foi possível realizar a atualização.");

                    tipoValidacao = TipoDeValidacao.Edicao;
                }
                mra.CodMapaResumo = aliquota.CodMapaResumo;
                mra.PosicaoAliquotaECF = aliquota.PosicaoAliquotaECF;
                mra.AliquotaPercentual = aliquota.AliquotaPercentual;
                mra.ValorVendido = aliquota.ValorVendido;
                mra.AliquotaICMS = aliquota.AliquotaICMS;

                // For an insert, a validation failure here happens before Add, so the new entity
                // never enters the context.
                mra.Validar(tipoValidacao, db);

                if (aliquota.Editar)
                    db.Entry(mra).State = System.Data.Entity.EntityState.Modified;
                else
                    db.paf_TAB_MapaResumoAliquotas.Add(mra);

                // When this is false, the insert or update stays pending in the context until the
                // caller saves.
                if (persisteEntidade)
                    db.SaveChanges();

                return mra;
            }
            catch (RegraDeNegocioException erroPrevisto)
            {
                // Only business-rule errors are caught. Each is rethrown with the same message and
                // the original kept as the inner exception. Other exceptions pass through
                // unchanged.
                throw new RegraDeNegocioException(erroPrevisto.Message, erroPrevisto);
            }
        }
    }
}
