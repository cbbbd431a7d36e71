// Members of agrotoxico_TAB_ReceitaAgronomica that the state pesticide integrations
// (RegrasDeNegocio/IntegracaoAgrotoxicos) match against invoice items (Receituario, ART), written
// from those users; the map leaves the columns to EF's conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    public partial class agrotoxico_TAB_ReceitaAgronomica
    {
        public string NumeroReceita { get; set; }
        public string NumeroArt { get; set; }
        public int? CodEmpresas { get; set; }
        /// <summary>Cod of the responsible technician (agrotoxico_TAB_ART).</summary>
        public int? CodArt { get; set; }
        public System.DateTime? DataEmissao { get; set; }
        /// <summary>"N" issued, "C" cancelled.</summary>
        public string Situacao { get; set; }
    }
}
