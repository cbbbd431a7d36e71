/*
 * Read model for one diagnostic line of a receipt, with dosage, units, period and application
 * limit; Diagnostico combines the stored name with an optional common name.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos.Receita.Entidades
{
    public class MV_ReceitaDiagnosticos
    {
        public int Cod { get; set; }
        public decimal Dosagem { get; set; }
        public string UnidadeDosagem { get; set; }

        public string UnidadeAreaTratar { get; set; }

        private string diagnostico { get; set; }
        public string Diagnostico
        {
            get
            {
                // Example: with a stored diagnostico "A" and DiagnosticoNomeComun "B" the getter
                // returns "B (A)"; a null, empty or whitespace common name returns the stored
                // value alone.
                if (string.IsNullOrWhiteSpace(DiagnosticoNomeComun))
                    return diagnostico;
                else
                    return DiagnosticoNomeComun + " (" + diagnostico + ")";
            }
            set
            {
                diagnostico = value;
            }
        }
        public string DiagnosticoNomeComun { get; set; }
        public string Epoca { get; set; }
        public int? QuantidadeMaximaAplicacoes { get; set; }
    }
}
