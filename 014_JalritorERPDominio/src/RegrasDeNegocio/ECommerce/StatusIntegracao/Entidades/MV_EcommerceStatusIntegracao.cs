/*
 * Pairs a status in the system with its status name on the integration side; Editar marks an
 * update of an existing row rather than an insert.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.StatusIntegracao.Entidades
{
    public class MV_EcommerceStatusIntegracao
    {
        public int Cod { get; set; }

        public string StatusSistema { get; set; }

        public string StatusIntegracao { get; set; }

        public bool Editar { get; set; }

        public MV_EcommerceStatusIntegracao()
        {
        }
    }
}
