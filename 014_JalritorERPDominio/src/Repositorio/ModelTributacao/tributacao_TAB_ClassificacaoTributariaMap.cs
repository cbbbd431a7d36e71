/*
 * Maps tributacao_TAB_ClassificacaoTributaria onto table TAB_ClassificacaoTributaria in schema
 * tributacao for Entity Framework, with Cod as the primary key.
 */
using Jalritor.ERP.Dominio;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelTributacao
{
    class tributacao_TAB_ClassificacaoTributariaMap : EntityTypeConfiguration<tributacao_TAB_ClassificacaoTributaria>
    {
        public tributacao_TAB_ClassificacaoTributariaMap()
        {
            this.ToTable("TAB_ClassificacaoTributaria", "tributacao");
            // Cod matches no Entity Framework key naming convention, so the key has to be declared
            // here.
            this.HasKey(s => s.Cod);
        }
    }
}
