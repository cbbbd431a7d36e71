/*
 * Stores a new DePara record by mapping the view model to an entity, validating it for saving
 * against the same context, then adding and committing it.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.AlertaFinanceiro.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.AlertaFinanceiro.DePara
{
    public class GravarDePara
    {
        private DataBaseEntities _db;
        /// <summary>
        /// Uses the given context or creates one.
        /// </summary>
        public GravarDePara(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public void Gravar(MV_RotinasAutomaticasAlertaFinanceiroDePara mvDePara)
        {
            var entidade = mvDePara
                .MapearEntidade();

            entidade.Validar(TipoDeValidacao.Gravar, _db);

            _db.TAB_RotinasAutomaticasAlertaFinanceiroDePara
                .Add(entidade);

            _db.SaveChanges();
        }
    }
}
