/*
 * Abstract device driver contract: each subclass returns a native string pointer for sale,
 * cancellation, status and signature-association calls, and the activation code comes from the
 * assigned configuration.
 */
using Jalritor.SAT.Entidades;
using System;

namespace Jalritor.SAT.Product
{
    public abstract class Sat
    {

        public string codigoAtivacao
        {
            get
            {
                // This throws NullReferenceException until configuracaoSat is assigned, and the
                // ModeloSat factory overload never assigns it.
                return configuracaoSat.CodigoAtivacao;
            }
        }
        public abstract IntPtr EnviarVenda(DadosVenda venda);

        public abstract IntPtr CancelarVenda(DadosCancelamento cancelamento);

        public abstract IntPtr ConsultarStatusSat(int sessao);

        public abstract IntPtr AssociarAssinaturaSAT(int numeroSessao, string codigoDeAtivacao, string CNPJvalue, string assinaturaCNPJs);

        public ConfiguracaoSat configuracaoSat { get; set; }
    }
}
