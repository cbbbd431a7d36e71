/*
 * View model carrying a count of purchase billings.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.Entidades
{
    public class MV_Faturamentos
    {
        public int Compras { get; set; }
    }
}
