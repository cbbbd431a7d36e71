/*
 * codigo, nome and codigoServicoDARE come from the PupularDadosDARE switch; escopoUso is always 0.
 */
namespace Jalritor.Integracoes.GuiaRecolhimento.DARE.Model
{
    public class Receita
	{

        public string codigo { get; set; } 
        public int codigoServicoDARE { get; set; }
        public int escopoUso { get; set; }
        public string nome { get; set; }
	}
}
