/*
 * Carries the filter choices for a seed-production report as settable properties with no logic of
 * their own. Most criteria come as an integer code paired with a text name, alongside a date
 * range, a print mode and a flag for showing inputs.
 */
using Jalritor.Util;
using System;
using System.Web;

namespace Jalritor.ERP.Dominio.Relatorios.ProducoesSementes.ModelView
{
    public class FiltrosProducoesSementes
    {
        public int CodEmpresas { get; set; }
        public string Empresas { get; set; }
        public int CodProdutosOrigem { get; set; }
        public string ProdutosOrigem { get; set; }
        public int CodProdutosLote { get; set; }
        public string ProdutosLote { get; set; }
        public int CodProducoesSementesEtapas { get; set; }
        public string ProducoesSementesEtapas { get; set; }
        public int CodProducoesSementesStatus { get; set; }
        public string ProducoesSementesStatus { get; set; }
        public int CodProdutor { get; set; }
        public string Produtor { get; set; }
        public string Safra { get; set; }
        public string Lote { get; set; }
        public string Situacao { get; set; }
        public byte UtilizaControleEtapasProducoesSementes { get; set; }
        public ModoImpressao ModoImpressao { get; set; }
        /// <summary>
        /// Not nullable, so a date left unset reads as DateTime.MinValue, not null.
        /// </summary>
        public DateTime DataInicial { get; set; }
        public DateTime DataFinal { get; set; }
        public bool MostrarInsumos { get; set; }
    }
}
