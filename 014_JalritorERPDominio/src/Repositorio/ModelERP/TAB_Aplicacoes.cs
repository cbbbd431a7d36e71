/*
 * Plain data class: an integer key, a description, an optional parent key CodPai and a Nivel
 * string.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_Aplicacoes
    {
        public TAB_Aplicacoes()
        {
        }

        public int Cod { get; set; }
        public string Descricao { get; set; }
        public int? CodPai { get; set; }
        public string Nivel { get; set; }
    }
}
