/*
 * Identifies a pre-sale by its code, company code and status code.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.RotinasAutomaticas.Entidades
{
    public class MV_PreVenda
    {
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public int CodStatus { get; set; }
    }
}
