/*
 * Pairs a required CodBancos value with nullable CodUsuarios and CodUsuariosGrupos values and two
 * bool flags, plus references to TAB_Bancos, TAB_Usuarios and TAB_UsuariosGrupos objects.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    
    public partial class TAB_UsuariosBancos
    {
        public int Cod { get; set; }
        public Nullable<int> CodUsuarios { get; set; }
        public Nullable<int> CodUsuariosGrupos { get; set; }
        public int CodBancos { get; set; }
        /// <summary>
        /// Both flags are false on a new instance.
        /// </summary>
        public bool RealizaMovimentacao { get; set; }
        public bool EmissaoBoletos { get; set; }
    
        public virtual TAB_Bancos TAB_Bancos { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
        public virtual TAB_UsuariosGrupos TAB_UsuariosGrupos { get; set; }
    }
}
