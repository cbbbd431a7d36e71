/*
 * Maps the TAB_ProdutosPeneiras entity to its table with primary key Cod. It sets no column sizes
 * or relations, so EF conventions decide the rest.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity;
    using System.Data.Entity.ModelConfiguration;
    using System.ComponentModel.DataAnnotations.Schema;
    using Evvavex.RegrasPromocoes;

    [TipoMapeamento(EntidadeRaiz = false)]
    internal class TAB_ProdutosPeneirasMap : EntityTypeConfiguration<TAB_ProdutosPeneiras>
    {
        public TAB_ProdutosPeneirasMap()
        {
            this.ToTable("TAB_ProdutosPeneiras");

            this.HasKey(s => s.Cod);
        }
    }


}
