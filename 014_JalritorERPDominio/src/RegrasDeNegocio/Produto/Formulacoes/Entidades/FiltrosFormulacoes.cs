/*
 * Filter values for the formulation listing, by product or else by user.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Formulacoes.Entidades
{
    public class FiltrosFormulacoes
    {
        public FiltrosFormulacoes()
        {
        }

        public int? CodProdutos { get; set; }

        public int? CodUsuarios { get; set; }
    }
}
