/*
 * Entity Framework entity storing one value, as a string, for a specific field of a product item.
 * Only the field definition has a navigation, while CodPreVendaItens is a plain key column.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;
    using System.Data.Entity.Spatial;
    
    public class TAB_OrdensServicosNewProdutosCamposEspecificos
    {
        public int Cod { get; set; }
        public Nullable<int> CodPreVendaItens { get; set; }
        public Nullable<int> CodCamposEspecificos { get; set; }
        public string Valor { get; set; }
    
        public virtual TAB_CamposEspecificos TAB_CamposEspecificos { get; set; }
    }
}
