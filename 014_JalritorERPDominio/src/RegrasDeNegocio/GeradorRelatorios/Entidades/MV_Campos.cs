/*
 * Plain data holder for one field's settings, with no logic or validation; every member is an
 * auto-property that callers fill and read.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Entidades
{
    public class MV_Campos
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public int CodTipoRegistro { get; set; }
        /// <summary>
        /// Unlike the other codes these two are nullable, so either owner code may be left unset.
        /// </summary>
        public int? CodIndicadoresNewDashboards { get; set; }
        public int? CodGeradorRelatorios { get; set; }
        public int CodComponente { get; set; }
        public int CodTipoComponente { get; set; }
        public int CodTipoCampo { get; set; }
        public int Ordem { get; set; }
        public bool PermiteMultiplaSelecaoItens { get; set; }
        /// <summary>
        /// Nullable flags: null means unset, which differs from false; MV_Componentes carries flags
        /// of the same names.
        /// </summary>
        public bool? CarregarInscricoesCliente { get; set; }
        public bool? CarregarGrupoEconomicoCliente { get; set; }
    }
}
