using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.Integracoes.ConciliadorasCartoes.Entidades;

namespace Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.BoaVista
{
    internal partial class IntegracaoNotas
    {
        /// <summary>
        /// The card sales of the invoices not yet sent, as IntegracaoTitulos builds them from the
        /// titles: the normal invoices (Situacao "N") of the selected companies (all when none is
        /// given) issued from dataBase, with card payments of the selected brands that carry a
        /// transaction id. The payments of one invoice with the same transaction, installment count
        /// and brand form one sale; IdDocumento is the invoice's code, which EnviarDadosNotas marks
        /// as sent or reports with its number.
        /// </summary>
        private List<VendasEnvio> MontaClasseEnvioNotas(List<int> codEmpresas, List<int> codBandeiras, DateTime dataBase)
        {
            return (from nt in _db.TAB_Notas
                    join fp in _db.TAB_NotasFormasPagamento on nt.Cod equals fp.CodNotas
                    join bc in _db.TAB_BandeirasCartao on fp.CodBandeirasCartao equals bc.Cod
                    where (!codEmpresas.Any() || codEmpresas.Contains(nt.CodEmpresas))
                    && codBandeiras.Contains(fp.CodBandeirasCartao ?? 0)
                    && fp.IDTransacaoCartao != null && fp.IDTransacaoCartao != ""
                    && nt.Situacao == "N"
                    && nt.DataEmissao >= dataBase
                    && !nt.IntegradaConciliadorasCartoes
                    group fp by new
                    {
                        CodNotas = nt.Cod,
                        nt.CodEmpresas,
                        nt.DataEmissao,
                        fp.IDTransacaoCartao,
                        fp.TotalParcelasCartao,
                        bc.CodigoBandeira,
                        bc.CodigoOperadora
                    } into g
                    select new VendasEnvio
                    {
                        IdDocumento = g.Key.CodNotas,
                        CodEmpresas = g.Key.CodEmpresas,
                        DataVenda = g.Key.DataEmissao,
                        Autorizacao = g.Key.IDTransacaoCartao,
                        QuantidadeParcelasVenda = (int)(g.Key.TotalParcelasCartao ?? 0),
                        ValorVenda = g.Sum(x => x.Valor) ?? 0m,
                        CodigoBandeira = g.Key.CodigoBandeira,
                        CodigoOperadora = g.Key.CodigoOperadora
                    }).ToList();
        }
    }
}
