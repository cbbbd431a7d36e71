/*
 * Plain data row pairing a UF and NCM with an optional AliquotaFCP and FinalidadeTributacao;
 * either of these may be null.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    
    public partial class TAB_ConfiguracaoFCP
    {
        public int Cod { get; set; }
        public string UF { get; set; }
        public string NCM { get; set; }
        public Nullable<decimal> AliquotaFCP { get; set; }
        public Nullable<byte> FinalidadeTributacao { get; set; }
    }
}
