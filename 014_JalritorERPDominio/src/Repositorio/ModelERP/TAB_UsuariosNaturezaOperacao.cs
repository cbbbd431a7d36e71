/*
 * Pairs a required CodNaturezaOperacao value with nullable CodUsuariosGrupos and CodUsuarios
 * values and two bool flags, plus references to the related objects.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    
    public partial class TAB_UsuariosNaturezaOperacao
    {
        public int Cod { get; set; }
        public int CodNaturezaOperacao { get; set; }
        public Nullable<int> CodUsuariosGrupos { get; set; }
        public Nullable<int> CodUsuarios { get; set; }
        /// <summary>
        /// Both flags start false on a new instance.
        /// </summary>
        public bool BloquearLancamento { get; set; }
        public bool BloquearConsulta { get; set; }
    
        public virtual TAB_NaturezaOperacao TAB_NaturezaOperacao { get; set; }
        public virtual TAB_UsuariosGrupos TAB_UsuariosGrupos { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
    }
}
