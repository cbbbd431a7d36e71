/*
 * Loads expenses for a date range from the VExpenses service and stores them through
 * GravarDespesas. It then reads the stored rows for that range back from TAB_DespesasVexpenses and
 * maps each one to an MV_Despesas display row. The access token comes from the company first, and
 * from the general configuration when the company has none. RetornaRelacaoDadosSistema resolves
 * employee, chart-of-accounts and cost-center codes to descriptions in one batch. It also runs raw
 * SQL lookups against financial titles and bank/cash entries. The rows returned come from the
 * database, not straight from the service response.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoVExpenses.Entidades;
using Jalritor.Integracoes.VExpenses;
using Jalritor.Integracoes.VExpenses.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using System.Text;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoVExpenses
{
    public class ConsultarDespesas
    {
        /// <summary>
        /// Holds the shared context, so the insert by GravarDespesas and the later reads see the
        /// same data.
        /// </summary>
        DataBaseEntities _db;

        public ConsultarDespesas(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public List<MV_Despesas> CarregarDados(MV_Filtros filtros)
        {
            List<MV_Despesas> lstRetorno = new List<MV_Despesas>();

            // Find looks up by primary key and returns null when no company matches, so the next
            // line reads the token with ?.
            var objEmpresa = _db.TAB_Empresas.Find(filtros.CodEmpresas);

            string token = objEmpresa?.TokenAcessoVExpenses;

            // A missing or empty company token falls back to the ConfGeral token.
            if (string.IsNullOrEmpty(token))
                token = _db.ConfGeral.TokenAcessoVExpenses;

            Parametros parametros = new Parametros()
            {
                Token = token,
                DataInicial = filtros.DataInicial,
                DataFinal = filtros.DataFinal
            };

            List<Despesas> lstDespesas = new VExpenses(parametros).RetornaDespesas();
            // The service result is saved before the query below, so the returned list includes
            // what was just fetched.
            new GravarDespesas(_db).Gravar(lstDespesas, true);

            // Both ends of the range are inclusive in the filter below.
            DateTime dtInicial = Evvavex.Util.ConversorHelper.Date(filtros.DataInicial);
            DateTime dtFinal = Evvavex.Util.ConversorHelper.Date(filtros.DataFinal);

            lstDespesas = _db.TAB_DespesasVexpenses
                .Where(des => des.Data >= dtInicial && des.Data <= dtFinal)
                .Select(des => new Despesas()
                {
                    Cod = des.Cod,
                    CodFinanceiroTitulos = des.CodFinanceiroTitulos,
                    CodFinanceiroBancosCaixa = des.CodFinanceiroBancosCaixa,
                    Numero = des.Numero,
                    CodFuncionarios = des.CodFuncionarios,
                    Data = des.Data,
                    CodPlanoContas = des.CodPlanoContas,
                    Valor = des.Valor,
                    Descricao = des.Descricao,
                    Observacao = des.Observacao,
                    CodCentroCustos = des.CodCentroCustos,
                    CodFormaPagamento = des.CodFormaPagamento,
                    DescricaoFormaPagamento = des.DescricaoFormaPagamento,
                    UrlImagem = des.UrlImagem
                })
                .ToList();

            // A value of zero or less means all employees. The filter is applied in memory after
            // the database read.
            if (filtros.CodFuncionarios > 0)
                lstDespesas = lstDespesas.Where(x => x.CodFuncionarios == filtros.CodFuncionarios).ToList();

            // Numero must be unique among the loaded expenses, because ToDictionary throws on a
            // repeated key.
            List<MV_DadosSistema> lstDadosSistema = RetornaRelacaoDadosSistema(lstDespesas.Select(x => x.CodFuncionarios),
                                                                               lstDespesas.Select(x => x.CodPlanoContas),
                                                                               lstDespesas.Select(x => x.CodCentroCustos),
                                                                               lstDespesas.Distinct().ToDictionary(x => x.Numero.ToString(), x => x.Valor));

            foreach (var despesa in lstDespesas)
            {
                MV_Despesas objDespesa = new MV_Despesas();

                objDespesa.Cod = despesa.Cod;
                objDespesa.CodFinanceiroTitulos = despesa.CodFinanceiroTitulos;
                objDespesa.CodFinanceiroBancosCaixa = despesa.CodFinanceiroBancosCaixa;
                objDespesa.Numero = despesa.Numero;
                // The date is shown as a short date string in the current culture.
                objDespesa.Data = despesa.Data.ToShortDateString();
                objDespesa.Descricao = despesa.Descricao;
                objDespesa.Observacao = despesa.Observacao;
                objDespesa.Valor = despesa.Valor.Valor(2, 2);

                // Codes from different tables can be equal, so each lookup also checks the kind
                // flag. For example, employee 5 and cost center 5 are both in the list, but only
                // the row with Funcionario set matches here.
                MV_DadosSistema objSis = lstDadosSistema.Where(x => x.Funcionario && x.Cod == despesa.CodFuncionarios).FirstOrDefault();
                // When no match is found, the code field becomes 0 and the raw code is shown as
                // text. For example, plan account 310 that is blocked gets CodPlanoContas 0 and
                // PlanoContas "310".
                objDespesa.CodFuncionarios = objSis?.Cod ?? 0;
                objDespesa.Funcionario = objSis?.Descricao ?? despesa.CodFuncionarios.ToString();

                objSis = lstDadosSistema.Where(x => x.PlanoContas && x.Cod == despesa.CodPlanoContas).FirstOrDefault();
                objDespesa.CodPlanoContas = objSis?.Cod ?? 0;
                objDespesa.PlanoContas = objSis?.Descricao ?? despesa.CodPlanoContas.ToString();

                objSis = lstDadosSistema.Where(x => x.CentroCustos && x.Cod == despesa.CodCentroCustos).FirstOrDefault();
                objDespesa.CodCentroCustos = objSis?.Cod ?? 0;
                objDespesa.CentroCustos = objSis?.Descricao ?? despesa.CodCentroCustos.ToString();

                // A null CodFinanceiroBancosCaixa compares as false, so the flag is true only for
                // a positive code.
                objDespesa.PossuiLancamentoBancosCaixa = objDespesa.CodFinanceiroBancosCaixa > 0;
                objDespesa.PossuiLancamentoTitulos = objDespesa.CodFinanceiroTitulos > 0;

                objDespesa.DescricaoFormaPagamento = despesa.DescricaoFormaPagamento;
                objDespesa.CodFormaPagamento = despesa.CodFormaPagamento;

                // The image URL is copied only when the general configuration enables saving
                // VExpenses files. Otherwise UrlImagem stays null.
                if (_db.ConfGeral.SalvarArquivosOriundosIntegracaoVExpenses)
                {
                    objDespesa.UrlImagem = despesa.UrlImagem;
                }

                lstRetorno.Add(objDespesa);
            }

            return lstRetorno;
        }

        /// <summary>
        /// Returns one flat list that mixes employees, plan accounts, cost centers and financial
        /// matches. Each kind is told apart by its flag.
        /// </summary>
        private List<MV_DadosSistema> RetornaRelacaoDadosSistema(IEnumerable<int> codFuncionarios, IEnumerable<int> codPlanosContas, IEnumerable<int> codCentrosCustos, Dictionary<string, decimal> despesasFinanceiro)
        {
            List<MV_DadosSistema> lstFuncionarios = _db.TAB_Funcionarios.Where(func => codFuncionarios.Contains(func.Cod))
                                                                        .Select(func => new MV_DadosSistema()
                                                                        {
                                                                            Cod = func.Cod,
                                                                            Descricao = func.Descricao,
                                                                            Funcionario = true
                                                                        }).ToList();

            // Only accounts of plan 1 with TipoAnalize 1 and not blocked for financial entries are
            // returned. Any other code falls back to its raw number in CarregarDados.
            List<MV_DadosSistema> lstPlanoContas = _db.TAB_ContabilidadePlanoContas
                                                      .Where(pc => codPlanosContas.Contains(pc.Cod) && pc.CodPlanos == 1 && pc.TipoAnalize == 1 && pc.BloquearLancamentosFinanceiro == false)
                                                      .Select(pc => new MV_DadosSistema()
                                                      {
                                                          Cod = pc.Cod,
                                                          Descricao = pc.Cod + " - " + pc.Descricao + " [" + pc.Conta + "]",
                                                          PlanoContas = true
                                                      }).ToList();

            List<MV_DadosSistema> lstCentroCustos = _db.TAB_CentrosCusto
                                                       .Where(cc => codCentrosCustos.Contains(cc.Cod))
                                                       .Select(cc => new MV_DadosSistema()
                                                       {
                                                           Cod = cc.Cod,
                                                           Descricao = cc.Cod + " - " + cc.Descricao,
                                                           CentroCustos = true
                                                       }).ToList();

            // The WHERE 1 = 0 base lets each expense be appended as an OR clause. With no
            // expenses, both queries return no rows.
            StringBuilder sqlBancosCaixa = new StringBuilder(" SELECT Numero, Valor, CONVERT(BIT, 1) AS PossuiLancamentoBancosCaixa FROM dbo.TAB_FinanceiroBancosCaixa WHERE 1 = 0 ");
            StringBuilder sqlTitulos = new StringBuilder(" SELECT Numero, Valor, CONVERT(BIT, 1) AS PossuiLancamentoTitulos FROM dbo.TAB_FinanceiroTitulos WHERE 1 = 0 ");
            StringBuilder orString = new StringBuilder();

            foreach (var item in despesasFinanceiro)
            {
                // Each clause matches on number as text and on value formatted by
                // ValorDecimalToString with '.' as the separator argument.
                orString.AppendLine($" OR (Numero = '{item.Key}' AND Valor = {item.Value.ValorDecimalToString(2, '.')}) ");
            }

            sqlBancosCaixa.Append(orString);
            // Rows map onto MV_DadosSistema by column name, setting Numero and the
            // PossuiLancamento flag.
            var lstBancosCaixa = _db.Database.SqlQuery<MV_DadosSistema>(sqlBancosCaixa.ToString()).ToList();

            sqlTitulos.Append(orString);
            var lstTitulos = _db.Database.SqlQuery<MV_DadosSistema>(sqlTitulos.ToString()).ToList();

            // The order of the concatenation does not matter to callers, since lookups filter by
            // flag and code.
            List<MV_DadosSistema> lstRetorno = lstFuncionarios.Concat(lstPlanoContas)
                                                              .Concat(lstCentroCustos)
                                                              .Concat(lstBancosCaixa)
                                                              .Concat(lstTitulos)
                                                              .ToList();

            return lstRetorno;
        }
    }
}
