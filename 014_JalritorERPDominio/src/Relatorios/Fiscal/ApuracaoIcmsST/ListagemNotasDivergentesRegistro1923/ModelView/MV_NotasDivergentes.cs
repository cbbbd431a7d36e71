/*
 * Row type for the divergent-notes report, bound under the data source name MV_NotasDivergentes.
 * DivergenteGia is a text value, not a boolean.
 */
using System;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.ListagemNotasDivergentesRegistro1923.ModelView
{
    public class MV_NotasDivergentes
    {
        public int CodNotas { get; set; }
        public int CodNotasItens { get; set; }
        public int CodNotasItensVenda { get; set; }
        public int NumeroNota { get; set; }
        public DateTime Data { get; set; }
        public int CodProdutos { get; set; }
        public string Produto { get; set; }
        public string CST { get; set; }
        public string Modelo { get; set; }
        public decimal Quantidade { get; set; }
        public string DivergenteGia { get; set; }
    }
}
