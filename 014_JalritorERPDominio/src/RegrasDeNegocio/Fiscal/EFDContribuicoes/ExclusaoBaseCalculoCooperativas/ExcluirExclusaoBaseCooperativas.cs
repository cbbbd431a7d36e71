/*
 * Deletes one cooperative base-exclusion row by key after validation. It saves at once unless the
 * caller defers SaveChanges to share one unit of work.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ExclusaoBaseCalculoCooperativas
{
    public class ExcluirExclusaoBaseCooperativas
    {
        private DataBaseEntities _db;

        public ExcluirExclusaoBaseCooperativas(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int codAjuste, bool persisteEntidade = true)
        {
            try
            {
                var exclusao = _db.TAB_EFDContribuicoesExclusaoBaseCooperativa.Find(codAjuste);

                if (exclusao == null)
                    throw new RegraDeNegocioException("Registro da Exclusão da Base não foi encontrado para realizar a exclusão.");

                // Validation runs before Remove, so a rejection leaves the row tracked and not
                // deleted.
                exclusao.Validar(TipoDeValidacao.Excluindo, _db);

                _db.TAB_EFDContribuicoesExclusaoBaseCooperativa.Remove(exclusao);

                if (persisteEntidade)
                    _db.SaveChanges();

            }
            catch (RegraDeNegocioException ex)
            {
                // Rethrows business-rule errors with the same message and the original as the
                // inner exception; other exceptions pass through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

    }
}
