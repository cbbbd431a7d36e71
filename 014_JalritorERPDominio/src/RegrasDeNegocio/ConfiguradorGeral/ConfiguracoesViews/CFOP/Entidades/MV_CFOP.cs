/*
 * Carries a CFOP row between the listing, the save method and the caller; Edit selects update over
 * insert.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.ConfiguracoesViews.CFOP.Entidades
{
    public class MV_CFOP
    {
        public bool Edit { get; set; }
        public int Cod { get; set; }
        public string CFOP { get; set; }

        public string DescricaoOperacao { get; set; }
    }
}
