using Jalritor.Util.UI.Mensagens.Exception;
using System;

namespace Jalritor.Util.UI.SelectedArgs
{
    /// <summary>
    /// Classe para guardar as informações dos alertas em javascript
    /// </summary>
    public class MensagemSelectedArgs : EventArgs
    {
        /// <summary>
        /// Construtor
        /// </summary>
        public MensagemSelectedArgs()
        {
            _Retorno = string.Empty;
            _Mensagem = string.Empty;
        }

        /// <summary>
        /// Propriedade para avaliar o tipo de retorno Mensagem
        /// </summary>
        public TipoDeRetornoMensagem _TipoRetornoMensagem { get; set; }

        /// <summary>
        /// Propriedade referente ao retorno
        /// </summary>
        public string _Retorno { get; set; }

        /// <summary>
        /// Propriedade que guarda o texto da mensagem
        /// </summary>
        public String _Mensagem { get; set; }

        /// <summary>
        /// Classe de retorno do método
        /// </summary>
        public Object _Objeto { get; set; }

        /// <summary>
        /// Exception de regra de negócio
        /// </summary>
        public RegraDeNegocioException _rnExp { get; set; }
    }
}
