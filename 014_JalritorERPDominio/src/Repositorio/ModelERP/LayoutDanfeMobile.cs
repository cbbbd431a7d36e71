/*
 * Chooses the layout for a mobile DANFE print. The options are standard or larger logo, each with
 * or without packaging and volume shown in the items, or the simplified 80 mm version. Padrao is
 * 0, the default.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum LayoutDanfeMobile
    {
        [Description("Padrão")]
        Padrao = 0,
        [Description("LogoMaior")]
        LogoMaior = 1,
        [Description("Padrão (Emb/Vol nos Itens)")]
        PadraoEmbalagemVolumeItens = 2,
        [Description("LogoMaior (Emb/Vol nos Itens)")]
        LogoMaiorEmbalagemVolumeItens = 3,
        [Description("Danfe Simplificado (80mm)")]
        DanfeSimplificado80mm = 4,
    }
}
