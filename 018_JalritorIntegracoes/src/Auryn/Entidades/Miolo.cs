/*
 * Describes a Miolo by its quantidadeDeLaminas, a string valor, opcionais, opcionaisAvancado and
 * sessoesDeGravacao; unlike Capa and Estojo it has no ids or ERP price.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Auryn.Entidades
{
    public class Miolo
    {
        /// <summary>
        /// Presets the nested object and both lists.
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
