using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDICMSIPI.Registro1601.Entidades;
using Jalritor.Util;
using System.Data;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDICMSIPI.Registro1601
{
    public class Registro1601
    {
        /// <summary>
        ///  Registro que identifica o valor dos totais de receita bruta das 
        ///  vendas e prestação de serviços de transporte por
        ///  intermediador de pagamento ou transações
        /// </summary>
        DataBaseEntities db;
        /// <summary>
        /// Uses the caller's context when one is given, otherwise creates its own.
        /// </summary>
        public Registro1601(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        /// <summary>
        /// Registro que totaliza por intermediadores a receita bruta das 
        /// vendas e prestação de serviços de transporte por
        /// </summary>
         /// <param name="filtro">filtro com os paramentros da consulta</param>
        public IQueryable<MV_Registro1601> Gerar(FiltrosEFD filtro)
        {
            // Passing this same context lets Movimento's queries compose into one query, since a
            // query cannot mix two contexts. Nothing runs until the result is enumerated.
            IQueryable<Entidades.Movimento> dados = new Movimento(db).Gerar(filtro);

            // One record per pair of payment and transaction intermediary. A null payment
            // intermediary becomes 0, and the transaction intermediary is passed as it is grouped.
            // For example, rows (A,B,100), (A,B,50) and (A,C,30) give sales of 150 for A,B and 30
            // for A,C.
            IQueryable<MV_Registro1601> registros = dados.GroupBy(registro => new { registro.CodParticipanteIntermediadorPagamento, registro.CodParticipanteIntermediadorPTransacao })
                .Select(g => new MV_Registro1601
                {
                    CodClientesPagamento = g.Key.CodParticipanteIntermediadorPagamento ?? 0,
                    CodClientesIntermediador = g.Key.CodParticipanteIntermediadorPTransacao,
                    ValorBrutoVendas = g.Sum(x => x.ValorBrutoVendas),
                    ValorBrutoPrestacaoServico = g.Sum(x => x.ValorBrutoPrestacaoServico),
                    ValorTotalOutros = g.Sum(x => x.ValorTotalOutros),
                });

            return registros;
        }
    }
}
