/*
 * Holds the Cod and Nome of one paf_TAB_ECFMarcas row, as ConsultarMarcas fills it.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECF.Marcas.Entidades
{
    public class MV_ECFMarca
    {
        public int Cod { get; set; }
        public string Nome { get; set; }

    }
}
