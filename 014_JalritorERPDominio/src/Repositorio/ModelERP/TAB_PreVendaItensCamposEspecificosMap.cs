/*
 * Maps TAB_PreVendaItensCamposEspecificos to the table of the same name for Entity Framework 6,
 * configuring only Cod as its primary key.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_PreVendaItensCamposEspecificosMap : EntityTypeConfiguration<TAB_PreVendaItensCamposEspecificos>
    {
        public TAB_PreVendaItensCamposEspecificosMap()
        {
            ToTable(@"TAB_PreVendaItensCamposEspecificos");

            HasKey(s => s.Cod);
        }
    }
}
