/*
 * Input for a manual commercial value adjustment. GravarValorComercial requires MotivoAcerto and
 * writes it to the history row.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.ValorComercial.Entidades
{
    public class ValorComercial
    {
        public int CodEmpresas { get; set; }
        public int CodProdutos { get; set; }
        public decimal Valor { get; set; }
        public decimal ValorMedio { get; set; }
        public DateTime DataHistoricoMovimento { get; set; }
        public string MotivoAcerto { get; set; }
    }
}
