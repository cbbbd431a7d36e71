using System.ComponentModel;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    /// <summary>
    /// How variations are registered at Tray Commerce; zero means not set.
    /// </summary>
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
