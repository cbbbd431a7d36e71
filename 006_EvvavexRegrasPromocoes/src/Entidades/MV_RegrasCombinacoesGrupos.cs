/*
 * Carries three byte values, for group, brand and price type, each limited to 0 to 255.
 */
namespace Evvavex.RegrasPromocoes.Entidades
{
    public class MV_RegrasCombinacoesGrupos
    {
        public byte CodProdutosGrupos { get; set; }
        public byte CodProdutosMarcas { get; set; }
        public byte CodProdutosPrecosTipos { get; set; }
    }
}
