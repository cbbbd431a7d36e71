/*
 * Picks a bank-specific integration from the configured Banco and returns its statement rows.
 * BuscarExtrato builds a new integration on every call, so that integration's constructor
 * validates the same configuration each time.
 */
using Jalritor.Integracoes.ConciliacaoBancaria.Entidades;
using Jalritor.Integracoes.ConciliacaoBancaria.Sicoob;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ConciliacaoBancaria
{
    public class ConciliacaoBancaria
    {
        private readonly ConciliacaoBancariaConfiguracao _conciliacaoBancariaConfiguracao;

        public ConciliacaoBancaria(ConciliacaoBancariaConfiguracao conciliacaoBancariaConfiguracao)
        {
            _conciliacaoBancariaConfiguracao = conciliacaoBancariaConfiguracao;
        }

        public List<ConciliacaoBancariaDadosRetorno> BuscarExtrato()
        {
            ConciliacaoBancariaBase integracaoBanco;
            switch (_conciliacaoBancariaConfiguracao.Banco)
            {
                case Enumerados.Banco.Sicoob:
                    integracaoBanco = new Sicoob.Sicoob(_conciliacaoBancariaConfiguracao);
                    break;
                default:
                    // Any Banco value without a case, including an integer cast into the enum,
                    // ends here before any request is made.
                    throw new RegraDeNegocioException("Banco selecionado não possui integração com api.");
            }

            return integracaoBanco.BuscarExtrato();
        }
    }
}
