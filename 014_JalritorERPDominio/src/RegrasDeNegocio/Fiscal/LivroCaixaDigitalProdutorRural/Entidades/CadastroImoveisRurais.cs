using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.LivroCaixaDigitalProdutorRural.Entidades
{
    /// <summary>
    /// A rural property of the book (record 0040): a company of the ERP, whose code is the
    /// property's code.
    /// </summary>
    public class CadastroImoveisRurais
    {
        public int CodigoImovel { get; set; }
        public string NomeImovel { get; set; }
        public string CAEPF { get; set; }
        public string InscricaoEstadual { get; set; }
        public string Endereco { get; set; }
        public string Numero { get; set; }
        public string Bairro { get; set; }
        public string Cidade { get; set; }
        public string UF { get; set; }
        public string CEP { get; set; }
        public decimal? PercentualParticipacao { get; set; }
        public List<CadastroTerceiros> CadastrosTerceiros { get; set; }
    }
}
