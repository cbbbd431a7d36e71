/*
 * Deletes a credit adjustment (M110/M510 table) or a contribution adjustment (M220/M620 table) by
 * key. Each delete looks the row up, runs the entity's exclusion validation and then removes it.
 * The caller can share its context and hold back the save to group several changes in one
 * SaveChanges.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.AjustesCreditosContribuicoes
{
    public class ExcluirAjustes
    {
        private DataBaseEntities _db = null;

        /// <summary>
        /// A context passed in is shared with the caller, so removals made with persisteEntidade
        /// false are written only when the owner of that context saves.
        /// </summary>
        public ExcluirAjustes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void ExcluirCredito(int codAjuste, bool persisteEntidade = true)
        {
            try
            {
                // The exclusion rules run before Remove, so a validation failure leaves the row
                // tracked and untouched.
                var ajuste = _db.TAB_EFDContribuicoesM110M510.Find(codAjuste);
                if (ajuste == null)
                    throw new RegraDeNegocioException("Ajuste não foi encontrado para realizar a exclusão.");

                ajuste.Validar(TipoDeValidacao.Exclusao, _db);
                _db.TAB_EFDContribuicoesM110M510.Remove(ajuste);
                if (persisteEntidade)
                    _db.SaveChanges();
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

        public void ExcluirContribuicao(int codAjuste, bool persisteEntidade = true)
        {
            try
            {
                var ajuste = _db.TAB_EFDContribuicoesM220M620.Find(codAjuste);
                if (ajuste == null)
                    throw new RegraDeNegocioException("Ajuste não foi encontrado para realizar a exclusão.");

                ajuste.Validar(TipoDeValidacao.Exclusao, _db);
                _db.TAB_EFDContribuicoesM220M620.Remove(ajuste);
                if (persisteEntidade)
                    _db.SaveChanges();
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
