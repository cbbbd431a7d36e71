/*
 * Maps TAB_ProducoesSementesItensInscricoesCampos to its table with Cod as key; its required link
 * to the item is configured in TAB_ProducoesSementesItensMap.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ProducoesSementesItensInscricoesCamposMap : EntityTypeConfiguration<TAB_ProducoesSementesItensInscricoesCampos>
    {
        public TAB_ProducoesSementesItensInscricoesCamposMap()
        {
            ToTable("TAB_ProducoesSementesItensInscricoesCampos");
            HasKey(s => s.Cod);
        }
    }
}
