namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.SenhaLiberacao
{
    /// <summary>
    /// What a release password is asked for: the document and the rule it lets pass.
    /// </summary>
    public enum TipoLiberacaoSenha
    {
        PrecoMinimoNF = 1,
        PrecoMinimoPedidos,
        PrecoMinimoPreVenda,
        PrecoMinimoOrdemServico,
        ClientesDevedoresNF,
        ClientesDevedoresPedidos,
        ClientesDevedoresPreVenda,
        ClientesDevedoresOrdemServico,
        LimiteCreditoNF,
        LimiteCreditoPedidos,
        LimiteCreditoPreVenda,
        LimiteCreditoOrdemSerico,
        BaixaTituloComDesconto,
        CancelamentoDocumentoNF,
        CancelamentoDocumentoCTe,
        CancelamentoDocumentoMDFe,
        CancelamentoDocumentoPedidos,
        CancelamentoDocumentoPreVenda,
        CancelamentoDocumentoOrdemServico,
        LiberacaoNaturezaNF,
        ExclusaoProdutosOrdemServico
    }
}
