/*
 * Flat read model holding the three columns the document-type query takes from each row.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECF.TiposDocumentos.Entidades
{
    public class MV_ECFTiposDocumentos
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public bool UsadoPAFECF { get; set; }
    }
}
