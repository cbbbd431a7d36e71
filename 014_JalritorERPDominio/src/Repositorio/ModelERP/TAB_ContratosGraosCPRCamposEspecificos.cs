/*
 * Stores one text Valor with nullable CodPreVendaItens and CodCamposEspecificos keys, plus a
 * virtual TAB_CamposEspecificos reference that stays null until set.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    
    public partial class TAB_ContratosGraosCPRCamposEspecificos
    {
        public int Cod { get; set; }
        public Nullable<int> CodPreVendaItens { get; set; }
        public Nullable<int> CodCamposEspecificos { get; set; }
        public string Valor { get; set; }
    
        public virtual TAB_CamposEspecificos TAB_CamposEspecificos { get; set; }
    }
}
