/*
 * Holds Ras_ batch fields only. Unset dates read DateTime.MinValue and unset numbers read 0.
 */
using System;

namespace Jalritor.NF_e.Entidade
{
    public class NFeRastreabilidade
    {
        public string Ras_NumLote { get; set; }
        public decimal Ras_QtdLote { get; set; }
        public DateTime Ras_DataFabricacao { get; set; }
        public DateTime Ras_DataValidade { get; set; }
        public int Ras_CodigoAgregacao { get; set; }
    }
}
