/*
 * Maps the Empreendimentos-Talhoes link entity to agro.TAB_EmpreendimentosTalhoes keyed on Cod;
 * its two required relationships are set up in the Empreendimentos and Talhoes maps.
 */
using System.Data.Entity.ModelConfiguration;


namespace Jalritor.ERP.Dominio.Repositorio.ModelAgro
{
    internal class agro_TAB_EmpreendimentosTalhoesMap : EntityTypeConfiguration<agro_TAB_EmpreendimentosTalhoes>
    {
        public agro_TAB_EmpreendimentosTalhoesMap()
        {
            this.ToTable("TAB_EmpreendimentosTalhoes", "agro");
            this.HasKey(s => s.Cod);
        }
    }
}
