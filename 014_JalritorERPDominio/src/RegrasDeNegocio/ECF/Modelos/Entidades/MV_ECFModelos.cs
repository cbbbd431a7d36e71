/*
 * Holds the four columns of one paf_TAB_ECFModelos row, as ConsultarModelos fills them.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECF.Modelos.Entidades
{
    public class MV_ECFModelos
    {
        public int Cod { get; set; }
        public int CodECFMarcas { get; set; }
        public string Nome { get; set; }
        public string Tipo { get; set; }
    }
}
