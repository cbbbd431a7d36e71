// Members of agrotoxico_TAB_ART (the technical responsible who signs the agronomic prescriptions) that the sending of
// prescriptions to the state systems (IntegracaoAgrotoxicos/Receitas) reads; the map leaves them to EF's conventions (a
// column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    public partial class agrotoxico_TAB_ART
    {
        /// <summary>The technician's name.</summary>
        public string Descricao { get; set; }
        public string CPF { get; set; }
        /// <summary>The technician's city (TAB_Cidades).</summary>
        public int? CodCidades { get; set; }
    }
}
