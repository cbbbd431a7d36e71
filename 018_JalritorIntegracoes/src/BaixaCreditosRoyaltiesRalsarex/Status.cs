using System.ComponentModel;

namespace Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex
{
    /// <summary>
    /// State of a seed-royalty credit write-off at the service, as the ERP keeps it with each load
    /// and billing authorisation (stored as a number, so members keep their values).
    /// </summary>
    public enum Status
    {
        [Description("Sem registro")]
        SemRegistro = 0,
        [Description("Não registrado")]
        NaoRegistrado = 1,
        [Description("Processando registro")]
        ProcessandoRegistro = 2,
        [Description("Registro confirmado")]
        ConfirmadoRegistro = 3,
        [Description("Processando cancelamento")]
        ProcessandoCancelamento = 4,
        [Description("Cancelado")]
        Cancelado = 5,
        [Description("Rejeitado")]
        Rejeitado = 6,
        [Description("Para baixar")]
        ParaBaixar = 7,
        [Description("Baixa efetiva por quantidade")]
        BaixaEfetivaPorQuantidade = 8,
        [Description("Aprovado")]
        Aprovado = 9,
        [Description("Recusado")]
        Recusado = 10,
        [Description("Sucesso")]
        Sucesso = 11,
        [Description("Falha na integração")]
        FalhaIntegracao = 12
    }
}
