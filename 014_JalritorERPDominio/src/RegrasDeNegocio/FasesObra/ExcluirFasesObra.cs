/*
 * Deletes one work-phase configuration by code after it passes delete validation.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.FasesObra
{
    public class ExcluirFasesObra
    {
        DataBaseEntities _db;
        public ExcluirFasesObra(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Throws RegraDeNegocioException when the code does not exist; validation runs before
        /// Remove, so a failing check leaves the context unchanged. With persisteEntidade false the
        /// removal stays pending until the caller saves the shared context.
        /// </summary>
        public void Excluir(int cod, bool persisteEntidade)
        {
            var fasesObraLocalizada = _db.TAB_ConfiguradorFasesObra.Find(cod);

            if (fasesObraLocalizada == null)
                throw new RegraDeNegocioException("Não foi possível remover, fase da obra não encontrada.");

            fasesObraLocalizada.Validar(TipoDeValidacao.TipoDelete, _db);

            _db.TAB_ConfiguradorFasesObra.Remove(fasesObraLocalizada);

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
