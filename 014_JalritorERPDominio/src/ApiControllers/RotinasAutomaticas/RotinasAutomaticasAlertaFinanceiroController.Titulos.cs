// The part of the financial alert routine that selects the receivables to alert.
using System;
using System.Collections.Generic;
using System.Linq;
using LinqKit;
using Jalritor.ERP.Dominio.ApiControllers.RotinasAutomaticas.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.ApiControllers.RotinasAutomaticas
{
    public partial class RotinasAutomaticasAlertaFinanceiroController
    {
        /// <summary>
        /// Open receivables (type "R", not paid) of a client, narrowed by the routine's filters
        /// (MontarFiltrosTitulos). The e-mail is the client's financial e-mail, the phones are the
        /// client's mobiles flagged for SMS with financial or general purpose, and a receivable
        /// whose bank uses no payment intermediary counts as NaoUtiliza. A boleto is issued when
        /// Boleto is 2.
        /// </summary>
        private List<MV_FinanceiroTitulos> CarregaListaTitulosEmpresas(TAB_RotinasAutomaticasAlertaFinanceiro configuracao, List<int> codEmpresasConfiguracoes)
        {
            codEmpresasConfiguracoes = codEmpresasConfiguracoes ?? new List<int>();
            int tipoEmailFinanceiro = (int)TipoEmail.Financeiro;

            var titulos = from tit in _db.TAB_FinanceiroTitulos
                          where tit.Tipo == "R" && tit.DataPagamento == null && tit.CodClientes != null
                          select new MV_FinanceiroTitulos
                          {
                              Cod = tit.Cod,
                              CodEmpresas = tit.CodEmpresas ?? 0,
                              DescricaoEmpresas = tit.TAB_Empresas.Descricao,
                              CodClientes = tit.CodClientes ?? 0,
                              CodNotas = tit.CodNotas ?? 0,
                              DescricaoClientes = tit.TAB_Clientes.Descricao,
                              Email = _db.FUN_EmailCliente(tit.CodClientes ?? 0, tipoEmailFinanceiro) ?? "",
                              DataEmissao = tit.DataEmissao ?? DateTime.MinValue,
                              DataVencimento = tit.DataVencimento ?? DateTime.MinValue,
                              DataProgramacao = tit.DataProgramacao ?? DateTime.MinValue,
                              LinhaDigitavel = tit.LinhaDigitavel,
                              NumeroDocumento = tit.Numero,
                              Sequencia = tit.Sequencia ?? 0,
                              Valor = tit.Valor ?? 0,
                              TaxaBancaria = tit.TaxaBancaria ?? 0,
                              ArquivoBoletoPDF = tit.ArquivoBoletoPDF,
                              IntermediadorPagamento = _db.TAB_Bancos.Where(b => b.Cod == tit.CodBancos).Select(b => b.IntermediadorPagamento).FirstOrDefault() ?? TipoDeIntermediadorPagamento.NaoUtiliza,
                              PossuiBoleto = tit.Boleto == 2,
                              CodFinanceiroTitulosSituacao = tit.CodFinanceiroTitulosSituacao ?? 0,
                              Telefones = _db.TAB_Telefones
                                  .Where(tel => tel.CodCadastro == tit.CodClientes && tel.Tabela == "TAB_Clientes" && tel.CodTelefonesTipos == 3 && (tel.EnviarSMS ?? false) == true &&
                                                (tel.FinalidadeEnvioMensagem == TipoEmail.Financeiro || tel.FinalidadeEnvioMensagem == TipoEmail.Geral))
                                  .Select(tel => tel.Descricao).ToList()
                          };

            return titulos.AsExpandable().Where(MontarFiltrosTitulos(configuracao, codEmpresasConfiguracoes))
                .OrderBy(x => x.CodClientes).ThenBy(x => x.DataVencimento).ToList();
        }
    }
}
