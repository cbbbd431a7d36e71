/*
 * One sale-type entry: an integer indicative and the gross revenue for that type.
 */
using System.Xml.Serialization;

namespace Jalritor.EFDReinf.Entidade
{
    public class ComercializacaoProdutorRuralTipos : IEntidade
    {
        public ComercializacaoProdutorRuralTipos() { }
        public int indicativoComercializacao { get; set; }
        public decimal valorReceitaBruta { get; set; }
    }
}
