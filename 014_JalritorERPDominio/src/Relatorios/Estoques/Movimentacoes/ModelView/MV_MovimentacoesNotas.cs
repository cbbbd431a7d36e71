/*
 * Holds one invoice's header data and two totals as plain serializable properties with no logic of
 * its own.
 */
using System;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView
{
    /// <summary>
    /// One invoice of the movements report, with its items' total quantity and value.
    /// </summary>
    [Serializable]
    public class MV_MovimentacoesNotas
    {
        public int CodNotas { get; set; }
        public int CodEmpresas { get; set; }
        public long NumeroNota { get; set; }
        public int CodClientes { get; set; }
        public DateTime DataEmissao { get; set; }
        public string Cliente { get; set; }
        public int CodNaturezaOperacao { get; set; }
        public string NaturezaOperacao { get; set; }
        public int CodFuncionarios { get; set; }
        public string Funcionario { get; set; }
        public string Cidade { get; set; }
        public string CPFCNPJ { get; set; }
        public string MensagemNota { get; set; }
        public string MotivoCancelamento { get; set; }
        /// <summary>
        /// Nothing here sums the items. Both totals read 0 until whoever builds the row sets them.
        /// </summary>
        public decimal QuantidadeTotal { get; set; }
        public decimal ValorTotal { get; set; }
    }
}
