/*
 * Holds batch data as plain properties. Both DateTime fields read DateTime.MinValue and both
 * decimals read 0 until set.
 */
using System;

namespace Jalritor.NF_e.Entidade
{
    public class NFeMedicamento
    {
        public string Med_NumLote { get; set; }
        public decimal Med_QtdLote { get; set; }
        public DateTime Med_DataFabricacao { get; set; }
        public DateTime Med_DataValidade { get; set; }
        public decimal Med_PrecoMaxConsumidor { get; set; }
        public string Med_ProdutoAnvisa { get; set; }
        public string Med_MotivoIsencaoAnvisa { get; set; }
    }
}
