/*
 * Checks that the configuration has a Login and a Senha, throwing RegraDeNegocioException when
 * either is blank, and keeps it. Each shipment order list is then passed to a new
 * PedidosExpedicoes built from that configuration.
 */
using Jalritor.Integracoes.Fusion.Entidades;
using Jalritor.Integracoes.Fusion.Metodos;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.Integracoes.Fusion
{
    public class Fusion
    {
        Entidades.Configuracao _configuracao;

        public Fusion(Entidades.Configuracao configuracao)
        {
            // A null configuration fails here with NullReferenceException, before either check
            // runs.
            if (string.IsNullOrWhiteSpace(configuracao.Login))
                throw new RegraDeNegocioException("Login obrigatório para comunicação não informado.");

            if (string.IsNullOrWhiteSpace(configuracao.Senha))
                throw new RegraDeNegocioException("Senha obrigatória para comunicação não informada.");

            _configuracao = configuracao;
        }

        public void AdicionarPedidosExpedicoes(List<PedidoExpedicao> pedidosExpedicoes)
        {
            new PedidosExpedicoes(_configuracao).Adicionar(pedidosExpedicoes);
        }
    }
}
