using System.ComponentModel;

namespace Jalritor.Integracoes.IntermediadorPagamento.Entidades
{
    /// <summary>
    /// Whether a customer is a person (CPF) or a company (CNPJ).
    /// </summary>
    public enum TipoDePessoa
    {
        [Description("Física")]
        Fisica = 0,
        [Description("Jurídica")]
        Juridica = 1
    }
}
