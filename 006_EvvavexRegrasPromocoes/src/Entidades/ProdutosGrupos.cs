/*
 * Pairs a group code with a nullable parent group code, which null leaves unset.
 */
namespace Evvavex.RegrasPromocoes.Entidades
{
    public class ProdutosGrupos
    {
        public int Cod { get; set; }
        public int? CodGrupoPai { get; set; }
    }
}
