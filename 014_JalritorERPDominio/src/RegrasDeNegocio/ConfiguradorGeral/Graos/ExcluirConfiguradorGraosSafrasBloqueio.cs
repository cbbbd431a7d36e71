/*
 * Deletes one harvest-block setting by key. A missing row raises a business-rule exception. The
 * entity's Excluir validation runs before removal, so an exception it throws stops the delete.
 * With persisteEntidade false, the removal stays pending in the context until the caller calls
 * SaveChanges.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.Graos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.Graos
{
    public class ExcluirConfiguradorGraosSafrasBloqueio
    {
        DataBaseEntities db;

        public ExcluirConfiguradorGraosSafrasBloqueio(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public void Excluir(int codConfiguradorGraosSafrasBloqueio, bool persisteEntidade = true)
        {
            // Find looks in the context's tracked entities before it queries the database.
            TAB_ConfiguradorGraosSafrasBloqueio tab_ConfiguradorGraosSafrasBloqueio = db.TAB_ConfiguradorGraosSafrasBloqueio.Find(codConfiguradorGraosSafrasBloqueio);
            if (tab_ConfiguradorGraosSafrasBloqueio == null)
                throw new RegraDeNegocioException("Registro não encontrado para realizar a exclusão.");
            tab_ConfiguradorGraosSafrasBloqueio.Validar(TipoDeValidacao.Excluir);
            db.TAB_ConfiguradorGraosSafrasBloqueio.Remove(tab_ConfiguradorGraosSafrasBloqueio);
            // Skipping the save lets a caller batch this delete with other changes on a shared
            // context.
            if (persisteEntidade)
                db.SaveChanges();
        }
    }
}
