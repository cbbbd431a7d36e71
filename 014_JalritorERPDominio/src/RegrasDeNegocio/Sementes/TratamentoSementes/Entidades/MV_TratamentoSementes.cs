/*
 * Flat row for a seed-treatment record. MV_TratamentoSementesFiltros filters this shape by
 * product, treatment, lot, harvest and treatment date. Edit is a nullable flag.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TratamentoSementes.Entidades
{
    public class MV_TratamentoSementes
    {
        public int Cod { get; set; }
        public int Numero { get; set; }
        public int CodEmpresas { get; set; }
        public int CodProdutos { get; set; }
        public int CodSementesTratamentos { get; set; }
        public string Lote { get; set; }
        public int QuantidadeTratada { get; set; }
        public DateTime DataTratamento { get; set; }
        public string DescricaoSementesTratamentos { get; set; }
        public string DescricaoProduto { get; set; }
        public string Safra { get; set; }
        public bool? Edit { get; set; }
    }
}
