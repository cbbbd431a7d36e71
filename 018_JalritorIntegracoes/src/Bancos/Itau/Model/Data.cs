/*
 * Body of a boleto registration request, filled by Boleto.Gerar. It holds a GUID id, the process
 * stage chosen by environment, the channel, the beneficiary, the boleto data and the allowed
 * actions.
 */
using Negativacao = Jalritor.Integracoes.Bancos.Itau.Model.Negativacao;

namespace Jalritor.Integracoes.Bancos.Itau.Model
{
    class Data
    {
        public string id_boleto { get; set; }
        public string etapa_processo_boleto { get; set; }
        public string codigo_canal_operacao { get; set; }
        public Beneficiario beneficiario { get; set; }
        public DadosBoleto dado_boleto { get; set; }
        public AcoesPermitidas acoes_permitidas { get; set; }
    }
}
