/*
 * Describes a Capa by ids, name, a string valor and a decimal valorProdutoERP, plus nested
 * opcionais, opcionaisAvancado and sessoesDeGravacao.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Auryn.Entidades
{
    public class Capa
    {
        /// <summary>
        /// Presets the option object and both lists, so a new Capa can take entries without null
        /// checks.
        /// </summary>
        public Capa()
        {
            opcionais = new OpcionaisCapa();
            opcionaisAvancado = new List<OpcionaisavancadoCapa>();
            sessoesDeGravacao = new List<SessoesdegravacaoCapa>();
        }

        public string nome { get; set; }
        public int idCapa { get; set; }
        public int idCapaPorTamanho { get; set; }
        public OpcionaisCapa opcionais { get; set; }
        public List<OpcionaisavancadoCapa> opcionaisAvancado { get; set; }
        public List<SessoesdegravacaoCapa> sessoesDeGravacao { get; set; }
        public string valor { get; set; }
        public decimal valorProdutoERP { get; set; } = 0;
    }
}
