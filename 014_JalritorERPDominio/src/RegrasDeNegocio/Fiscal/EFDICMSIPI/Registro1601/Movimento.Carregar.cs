// The five sources of record 1601 (receipts through an electronic payment instrument) that Gerar unites.
// A receipt by card names its payment institution through the card brand's client
// (TAB_BandeirasCartao.CodClientes); the model keeps no transaction intermediary on these documents, so
// that code stays empty. Each source gives one row per document and payment institution, so the set
// union in Gerar never merges two documents' amounts.
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDICMSIPI.Registro1601
{
    public partial class Movimento
    {
        /// <summary>
        /// Incoming cash entries of the company in the period that settle no title and no note, on an
        /// account run by a payment intermediary. They carry no fiscal document, so their amount goes to
        /// the other operations, and no payment participant is known.
        /// </summary>
        private IQueryable<Entidades.Movimento> CarregarLancamentosCaixaAvulsos(Entidades.FiltrosEFD filtro)
        {
            return from cx in db.TAB_FinanceiroBancosCaixa
                   join bco in db.TAB_Bancos on cx.CodBancos equals (int?)bco.Cod
                   where cx.CodEmpresas == filtro.CodEmpresas
                         && cx.Data >= filtro.DataInicial
                         && cx.Data <= filtro.DataFinal
                         && cx.Tipo == true
                         && cx.CodFinanceiroTitulosPagamentos == null
                         && cx.CodNotas == null
                         && bco.IntermediadorPagamento != null
                         && bco.IntermediadorPagamento != TipoDeIntermediadorPagamento.NaoUtiliza
                   select new Entidades.Movimento
                   {
                       CodEmpresas = cx.CodEmpresas,
                       Origem = "Caixa",
                       Data = cx.Data,
                       Numero = cx.Cod,
                       CodClientes = (int?)null,
                       NomeCliente = cx.Historico,
                       CodParticipanteIntermediadorPagamento = (int?)null,
                       CodParticipanteIntermediadorPTransacao = (int?)null,
                       ValorBrutoVendas = (decimal?)0,
                       ValorBrutoPrestacaoServico = (decimal?)0,
                       ValorTotalOutros = cx.Valor
                   };
        }

        /// <summary>
        /// The company's normal outgoing notes issued in the period, with the receivable titles paid by
        /// card: the sales amount per note and card institution.
        /// </summary>
        private IQueryable<Entidades.Movimento> CarregarNotas(Entidades.FiltrosEFD filtro)
        {
            return from tit in db.TAB_FinanceiroTitulos
                   join nt in db.TAB_Notas on tit.CodNotas equals (int?)nt.Cod
                   join cli in db.TAB_Clientes on nt.CodClientes equals cli.Cod
                   join band in db.TAB_BandeirasCartao on tit.CodBandeirasCartao equals (int?)band.Cod
                   where nt.CodEmpresas == filtro.CodEmpresas
                         && nt.DataEmissao >= filtro.DataInicial
                         && nt.DataEmissao <= filtro.DataFinal
                         && nt.Situacao == "N"
                         && nt.Tipo == true
                         && tit.Tipo == "R"
                   group tit.Valor by new { nt.CodEmpresas, nt.DataEmissao, nt.NumeroNota, nt.CodClientes, cli.Descricao, Participante = band.CodClientes } into g
                   select new Entidades.Movimento
                   {
                       CodEmpresas = g.Key.CodEmpresas,
                       Origem = "NF",
                       Data = g.Key.DataEmissao,
                       Numero = g.Key.NumeroNota,
                       CodClientes = g.Key.CodClientes,
                       NomeCliente = g.Key.Descricao,
                       CodParticipanteIntermediadorPagamento = g.Key.Participante,
                       CodParticipanteIntermediadorPTransacao = (int?)null,
                       ValorBrutoVendas = g.Sum(),
                       ValorBrutoPrestacaoServico = (decimal?)0,
                       ValorTotalOutros = (decimal?)0
                   };
        }

        /// <summary>
        /// The transport documents (CT-e) whose receivable titles of the company, issued in the period,
        /// were paid by card: the service amount per document and card institution. The model keeps no
        /// number of the document, so its code stands for it.
        /// </summary>
        private IQueryable<Entidades.Movimento> CarregarCtes(Entidades.FiltrosEFD filtro)
        {
            return CarregarTransportes(filtro, "CT-e",
                from tit in db.TAB_FinanceiroTitulos
                join cte in db.TAB_ConhecimentosTransporte on tit.CodConhecimentosTransporte equals (int?)cte.Cod
                select new TituloDocumento { Titulo = tit, CodDocumento = cte.Cod });
        }

        /// <summary>
        /// The same as CarregarCtes for the transport documents for other services (CT-e OS).
        /// </summary>
        private IQueryable<Entidades.Movimento> CarregarCteOS(Entidades.FiltrosEFD filtro)
        {
            return CarregarTransportes(filtro, "CT-e OS",
                from tit in db.TAB_FinanceiroTitulos
                join cte in db.TAB_ConhecimentosTransporteOS on tit.CodConhecimentosTransporteOS equals (int?)cte.Cod
                select new TituloDocumento { Titulo = tit, CodDocumento = cte.Cod });
        }

        /// <summary>
        /// A title with the code of the transport document it is of.
        /// </summary>
        private class TituloDocumento
        {
            public TAB_FinanceiroTitulos Titulo { get; set; }
            public int CodDocumento { get; set; }
        }

        /// <summary>
        /// The receivable titles of the company, issued in the period and paid by card, of the given
        /// transport documents: the service amount per document and card institution.
        /// </summary>
        private IQueryable<Entidades.Movimento> CarregarTransportes(Entidades.FiltrosEFD filtro, string origem, IQueryable<TituloDocumento> titulos)
        {
            return from x in titulos
                   join band in db.TAB_BandeirasCartao on x.Titulo.CodBandeirasCartao equals (int?)band.Cod
                   where x.Titulo.CodEmpresas == filtro.CodEmpresas
                         && x.Titulo.DataEmissao >= filtro.DataInicial
                         && x.Titulo.DataEmissao <= filtro.DataFinal
                         && x.Titulo.Tipo == "R"
                   group x.Titulo by new { x.Titulo.CodEmpresas, x.CodDocumento, band.CodClientes } into g
                   select new Entidades.Movimento
                   {
                       CodEmpresas = g.Key.CodEmpresas ?? 0,
                       Origem = origem,
                       Data = g.Min(x => x.DataEmissao),
                       Numero = g.Key.CodDocumento,
                       CodClientes = g.Min(x => x.CodClientes),
                       NomeCliente = g.Min(x => x.TAB_Clientes.Descricao),
                       CodParticipanteIntermediadorPagamento = g.Key.CodClientes,
                       CodParticipanteIntermediadorPTransacao = (int?)null,
                       ValorBrutoVendas = (decimal?)0,
                       ValorBrutoPrestacaoServico = g.Sum(x => x.Valor),
                       ValorTotalOutros = (decimal?)0
                   };
        }

        /// <summary>
        /// The company's card payment receipts (payments taken by card without a fiscal document) made
        /// in the period, on the transaction date, else the due date: one row per installment, in the
        /// other operations.
        /// </summary>
        private IQueryable<Entidades.Movimento> CarregarCartoes(Entidades.FiltrosEFD filtro)
        {
            return from rec in db.TAB_FinanceiroRecibosPagamentosCartao
                   join cli in db.TAB_Clientes on rec.CodClientes equals cli.Cod
                   join band in db.TAB_BandeirasCartao on rec.CodBandeirasCartao equals (int?)band.Cod
                   let data = rec.TEFDataTransacao ?? rec.DataVencimento
                   where rec.CodEmpresas == filtro.CodEmpresas
                         && data >= filtro.DataInicial
                         && data <= filtro.DataFinal
                   select new Entidades.Movimento
                   {
                       CodEmpresas = rec.CodEmpresas,
                       Origem = "Cartão",
                       Data = data,
                       Numero = rec.Cod,
                       CodClientes = rec.CodClientes,
                       NomeCliente = cli.Descricao,
                       CodParticipanteIntermediadorPagamento = band.CodClientes,
                       CodParticipanteIntermediadorPTransacao = (int?)null,
                       ValorBrutoVendas = (decimal?)0,
                       ValorBrutoPrestacaoServico = (decimal?)0,
                       ValorTotalOutros = rec.Valor
                   };
        }
    }
}
