/*
 * Maps VIEW_SenhasLiberacaoValida through ToTable like a table. HasKey on Cod gives Entity
 * Framework the key it needs to track each row.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class VIEW_SenhasLiberacaoValidaMap : EntityTypeConfiguration<VIEW_SenhasLiberacaoValida>
    {
        public VIEW_SenhasLiberacaoValidaMap()
        {
            ToTable("VIEW_SenhasLiberacaoValida");

            HasKey(s => s.Cod);
        }
    }
}
