/*
 * Carries the settings for an inventory query as plain properties with no logic of their own. Only
 * the two flags and NcmsCests get starting values.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDICMSIPI.Entidades;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.Inventario.Entidades
{
    public class Filtros
    {
        /// <summary>
        /// Both flags start as false, so a new instance leaves these options off until a caller
        /// sets them.
        /// </summary>
        public bool CreditoDecreto54308 { get; set; } = false;
        /// <summary>
        /// Filtro Gestão de Armazenagem de Grãos
        /// </summary>
        public bool ControlaGraos { get; set; } = false;
        /// <summary>
        /// NcmsCests starts as an empty list, so callers can add to it without a null check. NCMs,
        /// CESTs and FamiliaGrupoProdutos stay null until they are set.
        /// </summary>
        public Filtros()
        {
            NcmsCests = new System.Collections.Generic.List<MV_NCMCEST>();
        }
        public int CodEmpresas { get; set; }
        public DateTime Data { get; set; }
        public string TipoMotivoInventario { get; set; }
        public string TipoCustoInventario { get; set; }
        public string CodLocaisDeTerceiros { get; set; }
        public string CodLocaisEmTerceiros { get; set; }
        public string ControlaCliente { get; set; }
        public int CodPrecosDeposito { get; set; }
        public List<string> NCMs { get; set; }
        public List<string> CESTs { get; set; }
        public List<string> FamiliaGrupoProdutos { get; set; }
        public List<MV_NCMCEST> NcmsCests { get; set; }
    }
}
