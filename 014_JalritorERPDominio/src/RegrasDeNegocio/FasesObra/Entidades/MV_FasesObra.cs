/*
 * View model of a work phase used by both the search and save paths.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.FasesObra.Entidades
{
    public class MV_FasesObra
    {
        /// <summary>
        /// Tells GravarFasesObra to update the existing record by Cod instead of inserting.
        /// </summary>
        public bool Edit { get; set; }
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public Tipo Tipo { get; set; }
    }
}
