using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Maps scale cameras; images point to their camera through CodGraosBalancaCameras.
    /// </summary>
    internal class TAB_GraosBalancaCamerasMap : EntityTypeConfiguration<TAB_GraosBalancaCameras>
    {
        public TAB_GraosBalancaCamerasMap()
        {

            //Nome da tabela
            this.ToTable("TAB_GraosBalancaCameras");

            //Chave primária.
            this.HasKey(s => s.Cod);

            // Optional link without cascade: images may lack a camera, and deleting a camera with
            // images fails.
            this.HasMany(e => e.TAB_RomaneiosImagens)
                .WithOptional(e => e.TAB_GraosBalancaCameras)
                .HasForeignKey(e => e.CodGraosBalancaCameras)
                .WillCascadeOnDelete(false);
        }
    }
}
