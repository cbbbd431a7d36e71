/*
 * Book cover as parsed from the cover JSON inside an order item, with options, advanced options
 * and engraving sessions.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Auryn.Model
{
    class Capa
    {
        /// <summary>
        /// Starts with empty options and lists, so a freshly built instance has none of them null.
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
    }
}
