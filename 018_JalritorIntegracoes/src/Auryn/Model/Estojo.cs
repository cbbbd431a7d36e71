/*
 * A book's case as parsed from the case JSON inside an order item, with options, advanced options,
 * engraving sessions and a price as text.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Auryn.Model
{
    class Estojo
    {
        /// <summary>
        /// Starts with empty options and lists, so a freshly built instance has none of them null.
        /// </summary>
        public Estojo()
        {
            opcionais = new OpcionaisEstojo();
            opcionaisAvancado = new List<OpcionaisavancadoEstojo>();
            sessoesDeGravacao = new List<SessoesdegravacaoEstojo>();
        }

        public string nome { get; set; }
        public int idEstojo { get; set; }
        public int idEstojoPorTamanho { get; set; }
        public OpcionaisEstojo opcionais { get; set; }
        public List<OpcionaisavancadoEstojo> opcionaisAvancado { get; set; }
        public List<SessoesdegravacaoEstojo> sessoesDeGravacao { get; set; }
        public string valor { get; set; }
    }
}
