/*
 * Maps the VIEW_TipoEstoqueControlarCliente view as an entity whose key combines TipoEstoque and
 * ControlaCliente; no property types are overridden.
 */
using System.Data.Entity.Core.Metadata.Edm;
using System.Data.Entity.ModelConfiguration.Configuration;
using System.Data.Entity.ModelConfiguration.Conventions;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class VIEW_TipoEstoqueControlarClienteMap :
        EntityTypeConfiguration<VIEW_TipoEstoqueControlarCliente>
    {
        public VIEW_TipoEstoqueControlarClienteMap()
        {
            ToTable("VIEW_TipoEstoqueControlarCliente");

            // With both columns in the key, the same TipoEstoque can appear once for each
            // ControlaCliente value.
            HasKey(s => new {s.TipoEstoque, s.ControlaCliente});
        }
    }
}
