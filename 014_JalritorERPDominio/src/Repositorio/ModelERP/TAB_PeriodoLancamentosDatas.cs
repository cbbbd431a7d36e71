/*
 * Holds a date, two bool flags and an optional CodEmpresas value, with no references to other
 * objects.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    
    public partial class TAB_PeriodoLancamentosDatas
    {
        public int Cod { get; set; }
        public System.DateTime Data { get; set; }
        public bool Usuarios { get; set; }
        public bool Administradores { get; set; }
        public Nullable<int> CodEmpresas { get; set; }
    }
}
