/*
 * Holds a response made of a return string plus a title carrying its identifier, bar code,
 * typeable line and a beneficiary reduced to its code.
 */
namespace Jalritor.Integracoes.Bancos.Banrisul.Model
{
    public class BaixarResponse
    {
        public string retorno { get; set; }
        public Titulo titulo { get; set; }

        public class Beneficiario
        {
            public string codigo { get; set; }
        }

        public class Titulo
        {
            public string nosso_numero { get; set; }
            public string codigo_barras { get; set; }
            public string linha_digitavel { get; set; }
            public Beneficiario beneficiario { get; set; }
        }
    }
}
