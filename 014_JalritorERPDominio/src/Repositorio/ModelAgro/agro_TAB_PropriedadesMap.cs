/*
 * Maps properties to agro.TAB_Propriedades keyed on Cod and makes each property the required
 * parent of activities, Empreendimentos, Talhoes and PropriedadesEmpresas, each linked by a
 * CodPropriedades column. None of these relationships cascade, so removing a property means first
 * removing or moving every dependent row.
 */
using System.Data.Entity.ModelConfiguration;


namespace Jalritor.ERP.Dominio.Repositorio.ModelAgro
{
    internal class agro_TAB_PropriedadesMap : EntityTypeConfiguration<agro_TAB_Propriedades>
    {
        public agro_TAB_PropriedadesMap()
        {
            this.ToTable("TAB_Propriedades", "agro");
            this.HasKey(s => s.Cod);

            // Together with the other maps, an activity row has required links to a property, a
            // Talhao, an Empreendimento, a status and a procedure.
            this.HasMany(e => e.agro_TAB_Atividades)
               .WithRequired(e => e.agro_TAB_Propriedades)
               .HasForeignKey(e => e.CodPropriedades)
               .WillCascadeOnDelete(false);

            this.HasMany(e => e.agro_TAB_Empreendimentos)
               .WithRequired(e => e.agro_TAB_Propriedades)
               .HasForeignKey(e => e.CodPropriedades)
               .WillCascadeOnDelete(false);

            this.HasMany(e => e.agro_TAB_Talhoes)
               .WithRequired(e => e.agro_TAB_Propriedades)
               .HasForeignKey(e => e.CodPropriedades)
               .WillCascadeOnDelete(false);

            this.HasMany(e => e.agro_TAB_PropriedadesEmpresas)
              .WithRequired(e => e.agro_TAB_Propriedades)
              .HasForeignKey(e => e.CodPropriedades)
              .WillCascadeOnDelete(false);
        }
    }
}
