/*
 * Public entry point for sending notes to Giver. The constructor requires an AccessToken and, when
 * the token lacks the word Bearer, prefixes it on the caller's own configuration object. Each
 * AdicionarVendas call then runs a new Metodos.Vendas with that configuration.
 */
using Jalritor.Integracoes.Giver.Entidades;
using Jalritor.Integracoes.Giver.Metodos;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.Integracoes.Giver
{
    public class Vendas
    {
        Entidades.Configuracao _configuracao;

        public Vendas(Entidades.Configuracao configuracao)
        {
            if (string.IsNullOrWhiteSpace(configuracao.AccessToken))
                throw new RegraDeNegocioException("Token obrigatório para comunicação não informado.");

            if (!configuracao.AccessToken.Contains("Bearer"))
                configuracao.AccessToken = "Bearer " + configuracao.AccessToken;                

            _configuracao = configuracao;
        }

        public void AdicionarVendas(List<Nota> notas)
        {
            new Metodos.Vendas(_configuracao).Adicionar(notas);
        }

    }
}
