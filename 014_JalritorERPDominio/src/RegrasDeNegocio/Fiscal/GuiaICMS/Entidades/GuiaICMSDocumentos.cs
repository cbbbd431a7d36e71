/*
 * Input for GravarGuiaICMSDocumentos. When TAB_ICMGuias is set, it is attached directly and
 * CodICMGuias is not used to look up the guide.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaICMS.Entidades
{
    public class GuiaICMSDocumentos
    {
        public bool Edit { get; set; }

        public int Cod { get; set; }

        public int? CodICMGuias { get; set; }

        public int CodNotas { get; set; }

        public int? CodUsuarios { get; set; }

        public decimal? ValorAjuste { get; set; }

        public Repositorio.ModelERP.TAB_ICMGuias TAB_ICMGuias { get; set; }

    }
}
