namespace Jalritor.EFDReinf
{
    /// <summary>
    /// The event classes of this library, by which the processing result of a batch is asked.
    /// </summary>
    public enum TipoEvento
    {
        InfoContribuinte,
        TomadorServicos,
        PrestadorServicos,
        ComercializacaoProdutorRural,
        AquisicaoProdutorRural,
        Abertura,
        Fechamento,
        PagamentoBeneficiarioPessoaFisica,
        PagamentoBeneficiarioPessoaJuridica,
        AberturaFechamentoR4000,
        Exclusao
    }
}
