/*
 * Sets how product variations are registered on a store platform: not informed (0), simple
 * variation (1), or double variation (2).
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum TipoCadastroVariacaoProdutoTrayCommerce
    {
        [Description("Não informado")]
        NaoInformado = 0,
        [Description("Cadastrar variação simples")]
        VariacaoSimples = 1,
        [Description("Cadastrar variação dupla")]
        VariacaoDupla = 2
    }
}
