/*
 * Holds a QuantidadeAcessos count together with CodUsuarios, CodMenu and a date, plus references
 * to TAB_Usuarios and TAB_Menu objects.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    
    public partial class TAB_Acessos
    {
        public int Cod { get; set; }
        public int CodUsuarios { get; set; }
        public System.DateTime Data { get; set; }
        public int CodMenu { get; set; }
        /// <summary>
        /// Starts at zero on a new instance.
        /// </summary>
        public int QuantidadeAcessos { get; set; }
    
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
        public virtual TAB_Menu TAB_Menu { get; set; }
    }
}
