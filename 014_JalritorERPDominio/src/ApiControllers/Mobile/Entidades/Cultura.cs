/*
 * Plain record of a code, a description and a CodCulturaTipo reference, with no behaviour.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    public class Cultura
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public int CodCulturaTipo { get; set; }
    }
}
