/*
 * Sends card-sale titles of the selected companies and card brands to the BoaVista card
 * reconciliation service, flags the titles of accepted sales as integrated, and returns a message
 * line for each rejected sale. EnviarDadosTitulos drives the flow: MontaClasseEnvioTitulos reads
 * titles not yet integrated and groups them into sales, ConciliadorasCartoes sends them using the
 * configuration built in the constructor, and AtualizaTitulosIntegrados marks the titles of
 * accepted sales. The same DataBaseEntities context serves the query, the update and the lookup of
 * rejected titles.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.ConciliadorasCartoes;
using Jalritor.Integracoes.ConciliadorasCartoes.Entidades;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.BoaVista
{
    class IntegracaoTitulos
    {
        private readonly DataBaseEntities _db;
        private readonly Configuracoes _configuracoes;

        /// <summary>
        /// When db is null a new context is created; the keys go into a Configuracoes bound to
        /// BoaVista, which every call to EnviarDadosTitulos passes to the sender.
        /// </summary>
        public IntegracaoTitulos(DataBaseEntities db, string chaveAcesso, string chaveSecreta)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;

            _configuracoes = new Configuracoes();

            _configuracoes.Conciliadora = Conciliadora.BoaVista;
            _configuracoes.ChaveAcesso = chaveAcesso;
            _configuracoes.ChaveSecreta = chaveSecreta;
        }

        public List<string> EnviarDadosTitulos(List<int> codEmpresas, List<int> codBandeiras, DateTime dataBase)
        {
            List<VendasEnvio> vendasEnvio = MontaClasseEnvioTitulos(codEmpresas, codBandeiras, dataBase);

            // Each returned sale carries its Integrado flag, a message, the IdDocumento sent and
            // the codes of the titles it groups, and is split on the flag below.
            List<VendasRetorno> vendasIntegradas = new Jalritor.Integracoes.ConciliadorasCartoes.ConciliadorasCartoes(_configuracoes).EnviarDados(vendasEnvio);

            VendasRetorno[] vendasNaoIntegradas = vendasIntegradas.Where(x => !x.Integrado).ToArray();

            VendasRetorno[] vendasIntegradasFiltrada = vendasIntegradas.Where(x => x.Integrado).ToArray();

            // Accepted titles are flagged before the log is built, so a rejected sale does not
            // stop them being marked; if the update throws, no log is returned.
            AtualizaTitulosIntegrados(vendasIntegradasFiltrada);


            List<string> logInconsistencias = new List<string>();

            if (vendasNaoIntegradas.Any())
            {
                // Codes of all rejected sales are flattened so that one query fetches each title's
                // number and company description.
                var codTitulosNaoIntegradas = vendasNaoIntegradas.Select(x => x.CodigosTitulos).SelectMany(x => x).ToList();

                var dadosTitulosVenda = (from tit in _db.TAB_FinanceiroTitulos
                                         join emp in _db.TAB_Empresas on tit.CodEmpresas equals emp.Cod
                                         where codTitulosNaoIntegradas.Contains(tit.Cod)
                                         select new
                                         {
                                             CodTitulo = tit.Cod,
                                             NumeroTitulo = tit.Numero,
                                             Empresa = emp.Descricao
                                         }).ToList();


                foreach (var venda in vendasNaoIntegradas)
                {
                    // IdDocumento is the highest title code of the sale's group, so the log shows
                    // that title; for a sale of titles 10, 11 and 12 it shows the number of title
                    // 12.
                    var tituloVenda = dadosTitulosVenda.FirstOrDefault(x => x.CodTitulo == venda.IdDocumento);

                    logInconsistencias.Add(string.Format("Mensagem: {0} | Empresa: {1} | Número Titulo: {2}", venda.Mensagem, tituloVenda.Empresa, tituloVenda.NumeroTitulo));
                }

            }

            return logInconsistencias;
        }

        /// <summary>
        /// Metodo que obtem os dados necessarios para fazer as integrações com as conciliadoras
        /// </summary>
        /// <param name="codEmpresas">Lista de empresas que foram selecionadas</param>
        /// <param name="codBandeiras">Lista de bandeiras que foram selecionadas</param>
        /// <param name="dataBase">Data Base do envio dos dados</param>
        private List<VendasEnvio> MontaClasseEnvioTitulos(List<int> codEmpresas, List<int> codBandeiras, DateTime dataBase)
        {
            // An empty codEmpresas selects every company, but titles with no company are left out;
            // codBandeiras must contain the title's brand, so an empty list selects nothing; a
            // transaction id, an emission date on or after dataBase and a not-yet-integrated flag
            // are also required.
            List<VendasEnvio> vendasEnvio = (from tit in _db.TAB_FinanceiroTitulos
                                             join bc in _db.TAB_BandeirasCartao on tit.CodBandeirasCartao equals bc.Cod
                                             where (!codEmpresas.Any() || codEmpresas.Contains(tit.CodEmpresas ?? 0))
                                             && tit.CodEmpresas != null
                                             && codBandeiras.Contains(tit.CodBandeirasCartao ?? 0)
                                             && tit.IDTransacaoCartao != ""
                                             && tit.DataEmissao >= dataBase
                                             && tit.DataEmissao != null
                                             && !tit.IntegradoConciliadorasCartoes
                                             //Agrupa pelas empresas pois a BoaVista precisa enviar por empresa
                                             group tit by new
                                             {
                                                 tit.CodEmpresas,
                                                 tit.DataEmissao,
                                                 tit.IDTransacaoCartao,
                                                 tit.TotalParcelasCartao,
                                                 bc.CodigoBandeira,
                                                 bc.CodigoOperadora
                                             } into g
                                             select new VendasEnvio
                                             {
                                                 // Titles sharing company, date, authorization,
                                                 // installment count, brand and operator become one
                                                 // sale; their codes are kept so the whole group can
                                                 // be flagged or logged later.
                                                 IdDocumento = g.Max(x => x.Cod),
                                                 CodigosTitulos = g.Select(x => x.Cod).ToList(),
                                                 CodEmpresas = g.Key.CodEmpresas ?? 0,
                                                 DataVenda = g.Key.DataEmissao ?? DateTime.MinValue,
                                                 Autorizacao = g.Key.IDTransacaoCartao,
                                                 QuantidadeParcelasVenda = (int)(g.Key.TotalParcelasCartao ?? 0),
                                                 ValorVenda = g.Sum(x => x.Valor + x.ValorTaxaCartao) ?? 0m,
                                                 CodigoBandeira = g.Key.CodigoBandeira,
                                                 CodigoOperadora = g.Key.CodigoOperadora

                                             }).ToList();

            return vendasEnvio;
        }

        /// <summary>
        /// Atualiza na base de dados os títulos que foram integrados as conciliadoras de cartões
        /// </summary>
        /// <param name="vendasIntegradas">Lista de Tipulos que foram integrados com as conciliadoras</param>
        private void AtualizaTitulosIntegrados(VendasRetorno[] vendasIntegradas)
        {
            // An empty array returns without touching the database.
            if (!vendasIntegradas.Any())
                return;

            try
            {

                int[] titulos = vendasIntegradas.Select(x => x.CodigosTitulos).SelectMany(x => x).ToArray();

                // Codes are written in batches of 1000 per statement; 2500 codes give three
                // statements of 1000, 1000 and 500.
                int divisor = 1000; int j = 0;

                while (j < titulos.Length)
                {

                    var codigos = titulos.Skip(j).Take(divisor).ToArray();

                    StringBuilder stringBuilder = new StringBuilder();
                    stringBuilder.AppendLine(" UPDATE TAB_FinanceiroTitulos SET IntegradoConciliadorasCartoes = 1 ");
                    stringBuilder.AppendLine(" WHERE Cod IN (" + String.Join(",", codigos) + ")");

                    // Each batch runs as its own command, so batches before a failing one are
                    // already written.
                    _db.Database.ExecuteSqlCommand(stringBuilder.ToString());

                    j += divisor;
                }
            }
            catch (Exception exception)
            {

                // The new exception carries only the original message.
                throw new Exception(exception.Message);
            }

        }
    }
}
