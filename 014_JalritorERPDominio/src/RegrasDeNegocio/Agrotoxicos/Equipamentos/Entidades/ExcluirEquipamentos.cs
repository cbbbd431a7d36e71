/*
 * Deletes one equipment record by key, running the entity's delete validation first. It can stage
 * the removal on a shared context without saving it.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Equipamentos.Entidades
{
    public class ExcluirEquipamentos
    {
        private DataBaseEntities _db;
        public ExcluirEquipamentos(DataBaseEntities db)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// With persisteEntidade false, the removal only happens when the owner of the context
        /// calls SaveChanges.
        /// </summary>
        public void Excluir(int cod, bool persisteEntidade)
        {
            try
            {
                agrotoxico_TAB_Equipamentos tipoEquipamento = _db.agrotoxico_TAB_Equipamentos.Find(cod);
                if (tipoEquipamento == null)
                    throw new RegraDeNegocioException("Equipamento não foi encontrado para realizar a exclusão.");

                // Validation runs before Remove, so a RegraDeNegocioException thrown here leaves
                // the context unchanged.
                tipoEquipamento.Validar(TipoDeValidacao.Excluir, _db);
                _db.agrotoxico_TAB_Equipamentos.Remove(tipoEquipamento);
                if(persisteEntidade) _db.SaveChanges();
            }
            catch (RegraDeNegocioException ex)
            {
                // Only business-rule exceptions are rewrapped. All other exceptions pass through
                // unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
