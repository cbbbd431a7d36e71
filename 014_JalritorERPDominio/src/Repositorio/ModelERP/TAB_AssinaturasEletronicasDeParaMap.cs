/*
 * Maps TAB_AssinaturasEletronicasDePara to the table of the same name with Cod as its key; all
 * other columns follow Entity Framework conventions.
 */
using System.Data.Entity.ModelConfiguration;


namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_AssinaturasEletronicasDeParaMap : EntityTypeConfiguration<TAB_AssinaturasEletronicasDePara>
    {
        public TAB_AssinaturasEletronicasDeParaMap()
        {
            // table / schema mapping
            this.ToTable("TAB_AssinaturasEletronicasDePara");
            this.HasKey(s => s.Cod);
        }
    }
}
