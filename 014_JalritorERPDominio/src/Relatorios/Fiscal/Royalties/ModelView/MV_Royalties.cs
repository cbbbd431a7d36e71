/*
 * One invoice row of the royalties report: company, note number, a nature flag, the issuing
 * client, the issue date, and the royalty, product, net and quantity figures bound to the
 * MV_Royalties data source.
 */
using Evvavex.Cryptography;
using Evvavex.Util;
using System;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.Royalties.ModelView
{
    public class MV_Royalties
    {
        public string Empresa { get; set; }
        public long NumeroNota { get; set; }
        public bool NaturezaTipo { get; set; }
        public int CodClientes { get; set; }
        public string Emitente { get; set; }
        public DateTime DataEmissao { get; set; }
        public decimal ValorRoyalties { get; set; }
        public decimal ValorProdutos { get; set; }
        public decimal ValorLiquido { get; set; }
        public decimal Quantidade { get; set; }
    }
}
