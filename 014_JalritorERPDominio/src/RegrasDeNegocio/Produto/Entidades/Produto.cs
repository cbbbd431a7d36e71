/*
 * Plain product record with a code and a description, and no logic.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Entidades {
    public class Produto {
        public int Cod { get; set; }
        public string Descricao { get; set; }

        public Produto() {

        }
    }
}
