/*
 * Price-table record. PrazoMaximo and PrazoMaximoData are both nullable and independent, so
 * either, both or neither may be set. DataBasePreco has no JsonIgnore and is serialized.
 */
using System;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    public class ProdutoPrecoTipo
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public int CodEmpresa { get; set; }
        public int? PrazoMaximo { get; set; }
        public DateTime? PrazoMaximoData { get; set; }
        public decimal PercentualDescontoMaximo { get; set; }
        public bool PossuiAcesso { get; set; }
        public bool UtilizarPrecoCorrigido { get; set; }
        public DateTime? DataBasePreco { get; set; }
        public bool TabelaExclusivaClientesVinculadosAPP { get; set; }
    }
}
