/*
 * Input model for saving a harvest block. Edit chooses between updating the row with Cod and
 * inserting a new one.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.Graos;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.Graos.Entidades
{
    public class ConfiguradorGraosSafrasBloqueio
    {
        public bool Edit { get; set; }
        public int Cod { get; set; }
        public int? CodEmpresas { get; set; }
        public int Safra { get; set; }
    }
}
