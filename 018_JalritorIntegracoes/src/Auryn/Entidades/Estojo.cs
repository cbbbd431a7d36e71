/*
 * Describes an Estojo by ids, name, a string valor and a decimal valorProdutoERP that starts at
 * zero, with nested opcionais, opcionaisAvancado and sessoesDeGravacao.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Auryn.Entidades
{
    public class Estojo
    {
        /// <summary>
        /// Presets the option object and both lists so a new Estojo never starts with them null.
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

        public decimal valorProdutoERP { get; set; } = 0;
    }
}
