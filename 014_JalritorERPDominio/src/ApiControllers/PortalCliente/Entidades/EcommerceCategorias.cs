/*
 * Category row with a position number, where the nullable CodCategoriaPai lets a category have no
 * parent.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades
{
    class EcommerceCategorias
    {
        public int Cod { get; set; }
        public int? CodCategoriaPai { get; set; }
        public string Descricao { get; set; }
        public int NivelPosicao { get; set; }
    }
}
