/*
 * Read model for one lot line: lot code, quantity, optional manufacture and expiry dates, and a
 * LoteDetalhe number.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Lote.Entidades
{
    public class MV_ItensLote
    {
        public int Cod { get; set; }
        public string Lote { get; set; }
        public decimal Quantidade { get; set; }
        public DateTime? Fabricacao { get; set; }
        public DateTime? Validade { get; set; }
        public int LoteDetalhe { get; set; }
    }
}
