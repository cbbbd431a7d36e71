// Stand-in for the ERP server's WS_PDV SOAP service (WS_PDV.asmx), which PDVSinc (016) calls: each operation with
// the signature of the program's generated proxy, working on the ERP database.
using System;
using System.Collections.Generic;
using System.Data;
using System.Web.Services;

namespace ERPWebServices
{
    [WebService(Namespace = "http://tempuri.org/")]
    [WebServiceBinding(Name = "WS_PDVSoap", Namespace = "http://tempuri.org/")]
    public class WS_PDV : WebService
    {
        [WebMethod]
        public bool VerificaConexao() => true;

        [WebMethod]
        public DataSet ConsultaSQLDataset(string SQL) => WS_AlvoLin.Conjunto(Banco.Tabela(SQL));

        /// <summary>Records a terminal's sale as an invoice of the ERP and answers its number.</summary>
        [WebMethod]
        public string AtualizaCupomPDV(int Empresa, int Cliente, string DataEmissao, string NumeroNota, string Serie, int Natureza, string DataSaida, string HoraSaida, string Especie, string ValorTotalProduto, string ValorTotalServico, string ValorTotalNota, int Vendedor, int VendedorSuplente, string ValorFrete, int CodTransportadores, string ValorDesconto, string PercentualDesconto, string ValorAcrescimo, string PercentualAcrescimo, string ValorDespesas, string CodBancos, string CodPlanoContas, string MensagemNota, int codTerminal, string codPreVenda, DataSet dsItens, DataSet dsParcelas, int codCentrosCusto, string UsuarioLiberacao, string SenhaLiberacao, bool RetornaNumeroNota, DataSet dsServicos, decimal ValorIRRF, string Origem, string PercentualComissaoNota, string DataHoraVenda, string DataHoraFaturamento, string DataHoraEntrega, int CodClientesInscricoes, string DescricaoCliente, string CNPJCPFCliente, bool SincronizaCupom, string EmissaoPropria)
        {
            return WS_AlvoLin.GravaNota(new Dictionary<string, object>
            {
                ["CodEmpresas"] = Empresa, ["CodClientes"] = Cliente, ["NomeCli"] = DescricaoCliente, ["CNPJCPFCliente"] = CNPJCPFCliente, ["DataEmissao"] = DataEmissao,
                ["NumeroNota"] = NumeroNota, ["Serie"] = Serie, ["CodNaturezaOperacao"] = Natureza, ["Especie"] = Especie, ["CodVendedor"] = Vendedor, ["CodVendedorAuxiliar"] = VendedorSuplente, ["CodTransportadores"] = CodTransportadores,
                ["ValorDesconto"] = Banco.Numero(ValorDesconto), ["ValorAcrescimo"] = Banco.Numero(ValorAcrescimo), ["ValorFrete"] = Banco.Numero(ValorFrete), ["MensagemNota"] = MensagemNota,
                ["CodClientesInscricoes"] = CodClientesInscricoes
            }, dsItens, dsParcelas, null);
        }

        /// <summary>Cancels the company's invoice of that number and series and answers its number.</summary>
        [WebMethod]
        public string CancelaCupom(int CodEmpresas, int NumeroCupom, string Serie, int CodTerminal, int Acao)
        {
            try
            {
                return Banco.Executa("UPDATE TAB_Notas SET Situacao = 'C' WHERE CodEmpresas = @CodEmpresas AND NumeroNota = @Numero AND Serie = @Serie",
                                     new[] { new KeyValuePair<string, object>("CodEmpresas", CodEmpresas),
                                             new KeyValuePair<string, object>("Numero", NumeroCupom), new KeyValuePair<string, object>("Serie", Serie ?? "") }) == 0
                    ? "Erro: Nota " + NumeroCupom + " da série " + Serie + " não encontrada." : NumeroCupom.ToString();
            }
            catch (Exception ex) { return "Erro: " + ex.Message; }
        }
    }
}
