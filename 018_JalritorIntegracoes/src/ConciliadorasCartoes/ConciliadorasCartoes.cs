using Jalritor.Integracoes.ConciliadorasCartoes.Entidades;
using Jalritor.Integracoes.ConciliadorasCartoes.Stone.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ConciliadorasCartoes
{
    /// <summary>
    /// Entry point of the card reconciliation services, by the configured one. Only Stone's
    /// extract is read here; a service this library has no client for is refused with a business
    /// error.
    /// </summary>
    public class ConciliadorasCartoes
    {
        private readonly Configuracoes _configuracoes;

        public ConciliadorasCartoes(Configuracoes configuracoes)
        {
            _configuracoes = configuracoes;
        }

        /// <summary>
        /// Stone is reached with the access key, the secret and the Stone code of the merchant.
        /// </summary>
        public ConciliacaoExtratoRetorno BuscarDados(DateTime dataIntegrar)
        {
            switch (_configuracoes.Conciliadora)
            {
                case Conciliadora.Stone:
                    return new Stone.BuscarDados(new ConfiguracoesStone
                    {
                        ClientApplicationKey = _configuracoes.ChaveAcesso,
                        SecretKey = _configuracoes.ChaveSecreta,
                        StoneCode = _configuracoes.CodigoIndentificador
                    }).Pagamentos(dataIntegrar);
                default:
                    throw NaoDisponivel();
            }
        }

        public List<VendasRetorno> EnviarDados(List<VendasEnvio> vendasEnvio)
        {
            throw NaoDisponivel();
        }

        private RegraDeNegocioException NaoDisponivel()
        {
            return new RegraDeNegocioException(string.Format("Integração com a conciliadora {0} não disponível.", _configuracoes.Conciliadora));
        }
    }
}
