/*
 * Links a CodPlanoContas value to a TAB_ContabilidadeDreItens row through CodContabilidadeDreItens
 * and its navigation, tagged with a Tipo string and an optional RegistroInicialECD flag.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    
    public partial class TAB_ContabilidadeDreContas
    {
        public int Cod { get; set; }
        public Nullable<int> CodContabilidadeDreItens { get; set; }
        public Nullable<int> CodPlanoContas { get; set; }
        public Nullable<bool> RegistroInicialECD { get; set; }
        public string Tipo { get; set; }
    
        public virtual TAB_ContabilidadeDreItens TAB_ContabilidadeDreItens { get; set; }
    }
}
