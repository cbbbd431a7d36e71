/*
 * A book's pages as parsed from the pages JSON: quantidadeDeLaminas, options, advanced options,
 * engraving sessions and a price as text.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Auryn.Model
{
    class Miolo
    {
        /// <summary>
        /// Starts with empty options and lists, so none is null on a new instance.
        /// </summary>
        public Miolo()
        {
            opcionais = new OpcionaisMiolo();
            opcionaisAvancado = new List<OpcionaisavancadoMiolo>();
            sessoesDeGravacao = new List<SessoesdegravacaoMiolo>();
        }
        public int quantidadeDeLaminas { get; set; }
        public OpcionaisMiolo opcionais { get; set; }
        public List<OpcionaisavancadoMiolo> opcionaisAvancado { get; set; }
        public List<SessoesdegravacaoMiolo> sessoesDeGravacao { get; set; }
        public string valor { get; set; }
    }
}
