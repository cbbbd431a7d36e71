/*
 * Holds cargo insurance data for an MDFe record as passed to GravarSeguroCarga.Gravar, which uses
 * Cod to choose between insert and update, sets CodUsuarios only on insert and copies the key and
 * number fields; the description, CPF and CNPJ fields are not read there.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.MDFe.SeguroCarga.Entidades
{
    public class MV_SeguroCarga
    {
        public int Cod { get; set; }
        public int? CodMDFe { get; set; }
        public int? CodUsuarios { get; set; }
        public int? ResponsavelSeguro { get; set; }
        public int? CodClientesResponsavelSeguro { get; set; }
        public int? CodClientesSeguradora { get; set; }
        public string NumeroApoliceSeguro { get; set; }
        public string NumeroAverbacaoSeguro { get; set; }
        public string DescricaoReponsavelSeguro { get; set; }
        public string ResponsavelSeguroCPF { get; set; }
        public string ResponsavelSeguroCNPJ { get; set; }
        public string DescricaoClientesSeguradora { get; set; }
        public string SeguradoraCNPJ { get; set; }
    }
}
