/*
 * Flat product-group record holding its own code and description, its parent group's code and
 * description, a level string and a numeric position.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Entidades {
    public class ProdutosGrupos {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public int CodGrupoPai { get; set; }
        public string GrupoPai { get; set; }
        public string Nivel { get; set; }
        public int NivelPosicao { get; set; }

        public ProdutosGrupos() {
            
        }
    }
}
