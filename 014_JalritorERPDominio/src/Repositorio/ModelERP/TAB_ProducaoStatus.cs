/*
 * Lookup row pairing an integer Cod with a Descricao text.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProducaoStatus
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
    }
}
