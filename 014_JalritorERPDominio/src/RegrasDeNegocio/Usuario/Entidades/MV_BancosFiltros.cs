/*
 * Bundles criteria for a bank query: the company codes to look in, a set of yes/no conditions that
 * all start false, and an optional intermediary type.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades
{
    public class MV_BancosFiltros
    {
        public List<int> CodigosEmpresas { get; set; }
        public bool EmiteBoletos { get; set; } = false;
        public bool RealizaMovimentacao { get; set; } = false;
        public bool ControlarFechamentoCaixa { get; set; } = false;
        public bool PossuiIntermediadorPagamentoIDContaBancaria { get; set; } = false;
        public bool PossuiConvenioPagamento { get; set; } = false;
        public bool UtilizarPIX { get; set; } = false;
        /// <summary>
        /// Null leaves the intermediary type unset, since it has no default.
        /// </summary>
        public TipoDeIntermediadorPagamento? TipoDeIntermediadorPagamento { get; set; }
        public bool IntegracoesBancariasRetornos { get; set; } = false;
    }
}
