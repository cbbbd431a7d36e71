/*
 * Records the batch protocol in stored event rows, starts the processing-status query for a sent
 * event, and builds legal-entity beneficiary payment data from service notes.
 * AtualizaProtocoloLoteEnvio goes through every event held by a Reinf entity, finds the TAB_Reinf
 * row whose IDEvento matches, and writes ProtocoloEnvioLote to it through GravarReinf on the
 * shared _db context. ConsultarProcessamentoProtocolo picks the event class from TipoEvento, runs
 * its query on the entity passed by reference, and can then hand the result to AtualizarRetorno.
 * RetornaPagamentos groups notes by income nature, and RetornaPagamentosFatoGerador splits each
 * group by payment date before RetornaFatoGeradorRetencoes fills in the retentions.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.EFDReinf;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Xml;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF
{
    public partial class Reinf
    {

        /// <summary>
        /// Does nothing unless both the layout check and a non-blank ProtocoloEnvioLote hold. Each
        /// event kind in the entity is then handled the same way: look up the TAB_Reinf row by
        /// event ID, set its protocol, and pass it to GravarReinf.Atualizar on the same _db. All
        /// changes stay pending in that context until the SaveChanges at the end, so one call saves
        /// every row together.
        /// </summary>
        private void AtualizaProtocoloLoteEnvio(Jalritor.EFDReinf.Entidade.Reinf reinf, Boolean persisteEntidade = true)
        {
            // String.Equals is an exact ordinal match here, so values such as "02" or "2 " skip
            // the whole update.
            if (reinf.VersaoLeiaute.Equals("2"))//nesse caso 2 significa - D.01 - NRVerProcesso
            {
                // A RegraDeNegocioException thrown anywhere below ends the loop early and is passed
                // on to the caller. SaveChanges is then skipped, but records already changed stay tracked in
                // _db, so a later SaveChanges on the same context would still write them.
                try
                {
                    //atualiza os registros das notas fiscais com o protocolo total de envio
                    if (!String.IsNullOrWhiteSpace(reinf.ProtocoloEnvioLote))
                    {
                        TAB_Reinf regNota;
                        // Select(c => c).ToList() copies the entity's list, so the loop walks that
                        // copy and not the collection on reinf.
                        List<Jalritor.EFDReinf.Entidade.CadastroContribuinte> ListContribuinte_Aliquota = reinf.ListaContribuinte.Select(c => c).ToList();
                        foreach (Jalritor.EFDReinf.Entidade.CadastroContribuinte x in ListContribuinte_Aliquota)
                        {
                            // When several rows share an IDEvento, FirstOrDefault returns one of
                            // them and only that row gets the protocol.
                            regNota = _db.TAB_Reinf.Where(r => r.IDEvento.Equals(x.ID)).FirstOrDefault();
                            regNota.ProtocoloEnvioLote = reinf.ProtocoloEnvioLote;
                            // A new GravarReinf is built for every row, but each one wraps the
                            // same _db, so its changes land in the context the final SaveChanges
                            // writes.
                            new GravarReinf(_db).Atualizar(regNota, true, false);
                        }

                        // Provider events are handled just like the contributor records above, one
                        // row per entry in ListaPrestadores.
                        List<Jalritor.EFDReinf.Entidade.Prestadores> ListPrestador = reinf.ListaPrestadores.Select(p => p).ToList();
                        foreach (Jalritor.EFDReinf.Entidade.Prestadores prestador in ListPrestador)
                        {
                            regNota = _db.TAB_Reinf.Where(r => r.IDEvento.Equals(prestador.ID)).FirstOrDefault();
                            regNota.ProtocoloEnvioLote = reinf.ProtocoloEnvioLote;
                            new GravarReinf(_db).Atualizar(regNota, true, false);
                        }

                        // Tomador events follow the same pattern, one TAB_Reinf row per entry in
                        // ListaTomadores.
                        List<Jalritor.EFDReinf.Entidade.Tomadores> ListTomador = reinf.ListaTomadores.Select(t => t).ToList();
                        foreach (Jalritor.EFDReinf.Entidade.Tomadores tomador in ListTomador)
                        {
                            regNota = _db.TAB_Reinf.Where(r => r.IDEvento.Equals(tomador.ID)).FirstOrDefault();
                            regNota.ProtocoloEnvioLote = reinf.ProtocoloEnvioLote;
                            new GravarReinf(_db).Atualizar(regNota, true, false);
                        }

                        // The single events (rural sale, opening, closing, R-4000 opening/closing
                        // and deletion) are optional on the entity, and a null one is skipped.
                        if (reinf.evtComercializacaoProdutorRural != null)
                        {
                            regNota = _db.TAB_Reinf.Where(r => r.IDEvento.Equals(reinf.evtComercializacaoProdutorRural.ID)).FirstOrDefault();
                            regNota.ProtocoloEnvioLote = reinf.ProtocoloEnvioLote;
                            new GravarReinf(_db).Atualizar(regNota, true, false);
                        }

                        //Pega todas as aquisicoes
                        List<Jalritor.EFDReinf.Entidade.AdquirenteAquisicaoProdutoRural> ListAdquirente = reinf.ListaAdquirenteAquisicaoProdutoRural;
                        // This list is used directly, with no copy. The protocol goes to every
                        // acquisition nested under each acquirer, not to the acquirer itself, so
                        // two acquirers with three acquisitions each update six rows.
                        foreach (Jalritor.EFDReinf.Entidade.AdquirenteAquisicaoProdutoRural adquirente in ListAdquirente)
                        {
                            foreach (Jalritor.EFDReinf.Entidade.AquisicaoProdutorRural AquisicaoProdutorRural in adquirente.ListaAquisicaoProdutorRural)
                            {
                                regNota = _db.TAB_Reinf.Where(r => r.IDEvento.Equals(AquisicaoProdutorRural.ID)).FirstOrDefault();
                                regNota.ProtocoloEnvioLote = reinf.ProtocoloEnvioLote;
                                new GravarReinf(_db).Atualizar(regNota, true, false);

                            }
                        }

                        //Atualiza Abertura
                        if (reinf.evtAbertura != null)
                        {
                            // The opening event is looked up by its own ID, just like the list
                            // entries.
                            regNota = _db.TAB_Reinf.Where(r => r.IDEvento.Equals(reinf.evtAbertura.ID)).FirstOrDefault();
                            regNota.ProtocoloEnvioLote = reinf.ProtocoloEnvioLote;
                            new GravarReinf(_db).Atualizar(regNota, true, false);
                        }

                        //Atualiza Fechamento
                        if (reinf.evtFechamento != null)
                        {
                            // The closing event is handled in the same way as the opening.
                            regNota = _db.TAB_Reinf.Where(r => r.IDEvento.Equals(reinf.evtFechamento.ID)).FirstOrDefault();
                            regNota.ProtocoloEnvioLote = reinf.ProtocoloEnvioLote;
                            new GravarReinf(_db).Atualizar(regNota, true, false);
                        }

                        //atualiza os registros das notas fiscais com o protocolo total de envio do Pagamento
                        List<Jalritor.EFDReinf.Entidade.BeneficiarioPessoaFisica> ListBeneficiarioPF = reinf.ListaPagamentoBeneficiarioPessoaFisicas.Select(t => t).ToList();
                        // Individual beneficiary payments are each matched by their own event ID.
                        foreach (Jalritor.EFDReinf.Entidade.BeneficiarioPessoaFisica beneficiario in ListBeneficiarioPF)
                        {
                            regNota = _db.TAB_Reinf.Where(r => r.IDEvento.Equals(beneficiario.ID)).FirstOrDefault();
                            regNota.ProtocoloEnvioLote = reinf.ProtocoloEnvioLote;
                            new GravarReinf(_db).Atualizar(regNota, true, false);
                        }

                        //atualiza os registros das notas fiscais com o protocolo total de envio do Pagamento
                        List<Jalritor.EFDReinf.Entidade.BeneficiarioPessoaJuridica> ListBeneficiarioPJ = reinf.ListaPagamentoBeneficiarioPessoaJuridicas.Select(t => t).ToList();
                        // Legal-entity beneficiary payments are handled the same way as the
                        // individual ones above.
                        foreach (Jalritor.EFDReinf.Entidade.BeneficiarioPessoaJuridica beneficiario in ListBeneficiarioPJ)
                        {
                            regNota = _db.TAB_Reinf.Where(r => r.IDEvento.Equals(beneficiario.ID)).FirstOrDefault();
                            regNota.ProtocoloEnvioLote = reinf.ProtocoloEnvioLote;
                            new GravarReinf(_db).Atualizar(regNota, true, false);
                        }

                        //Atualiza Abertura/Fechamento do R-4000
                        if (reinf.evtAberturaFechamento4000 != null)
                        {
                            // The combined R-4000 opening/closing event gets the same treatment as
                            // the separate opening and closing events.
                            regNota = _db.TAB_Reinf.Where(r => r.IDEvento.Equals(reinf.evtAberturaFechamento4000.ID)).FirstOrDefault();
                            regNota.ProtocoloEnvioLote = reinf.ProtocoloEnvioLote;
                            new GravarReinf(_db).Atualizar(regNota, true, false);
                        }

                        //atualiza os registros das notas fiscais com o protocolo total de envio da Exclusao
                        if (reinf.evtExclusao != null)
                        {
                            // The deletion event, when present, gets the protocol like any other
                            // event.
                            regNota = _db.TAB_Reinf.Where(r => r.IDEvento.Equals(reinf.evtExclusao.ID)).FirstOrDefault();
                            regNota.ProtocoloEnvioLote = reinf.ProtocoloEnvioLote;
                            new GravarReinf(_db).Atualizar(regNota, true, false);
                        }

                        // When persisteEntidade is false, all the updated rows stay pending in _db
                        // and the caller decides when to save them.
                        if(persisteEntidade)
                            _db.SaveChanges();
                    }
                }
                catch (RegraDeNegocioException)
                {
                    // A bare throw rethrows the original exception with its stack trace. Any other
                    // exception type is not caught here and also reaches the caller unchanged.
                    throw;
                }
            }
        }

        /// <summary>
        /// The query is run on the event class that matches tipoEvento. reinf is passed by ref, so
        /// the called class may put a different instance in the caller's variable. A TipoEvento
        /// value with no case runs no query, but the atualizarRetorno step below still runs on the
        /// unchanged entity.
        /// </summary>
        public void ConsultarProcessamentoProtocolo(ref Jalritor.EFDReinf.Entidade.Reinf reinf, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado, XmlDocument xmlEnvio, TipoEvento tipoEvento, Boolean atualizarRetorno = false)
        {

            // Each case creates a new event object just for this call, so no query state is kept
            // here between calls.
            switch (tipoEvento)
            {
                case TipoEvento.InfoContribuinte:
                    Jalritor.EFDReinf.InfoContribuinte r1000 = new Jalritor.EFDReinf.InfoContribuinte();
                    r1000.ConsultarProcessamentoProtocolo(ref reinf, certificado, xmlEnvio);
                    break;
                case TipoEvento.TomadorServicos:
                    Jalritor.EFDReinf.TomadorServicos tomador = new Jalritor.EFDReinf.TomadorServicos();
                    tomador.ConsultarProcessamentoProtocolo(ref reinf, certificado, xmlEnvio);
                    break;
                case TipoEvento.PrestadorServicos:
                    Jalritor.EFDReinf.PrestadorServicos prestador = new Jalritor.EFDReinf.PrestadorServicos();
                    prestador.ConsultarProcessamentoProtocolo(ref reinf, certificado, xmlEnvio);
                    break;
                case TipoEvento.ComercializacaoProdutorRural:
                    Jalritor.EFDReinf.InfoComercializacaoProdutorRural comercializacao = new Jalritor.EFDReinf.InfoComercializacaoProdutorRural();
                    comercializacao.ConsultarProcessamentoProtocolo(ref reinf, certificado, xmlEnvio);
                    break;
                case TipoEvento.AquisicaoProdutorRural:
                    Jalritor.EFDReinf.InfoAquisicaoProdutorRural aquisicao = new Jalritor.EFDReinf.InfoAquisicaoProdutorRural();
                    aquisicao.ConsultarProcessamentoProtocolo(ref reinf, certificado, xmlEnvio);
                    break;
                case TipoEvento.Abertura:
                    Jalritor.EFDReinf.Abertura abertura = new Jalritor.EFDReinf.Abertura();
                    abertura.ConsultarProcessamentoProtocolo(ref reinf, certificado, xmlEnvio);
                    break;
                case TipoEvento.Fechamento:
                    Jalritor.EFDReinf.Fechamento fechamento = new Jalritor.EFDReinf.Fechamento();
                    fechamento.ConsultarProcessamentoProtocolo(ref reinf, certificado, xmlEnvio);
                    break;
                case TipoEvento.PagamentoBeneficiarioPessoaFisica:
                    Jalritor.EFDReinf.PagamentoBeneficiarioPessoaFisica pagamentoPF = new Jalritor.EFDReinf.PagamentoBeneficiarioPessoaFisica();
                    pagamentoPF.ConsultarProcessamentoProtocolo(ref reinf, certificado, xmlEnvio);
                    break;
                case TipoEvento.PagamentoBeneficiarioPessoaJuridica:
                    Jalritor.EFDReinf.PagamentoBeneficiarioPessoaJuridica pagamentoPJ = new Jalritor.EFDReinf.PagamentoBeneficiarioPessoaJuridica();
                    pagamentoPJ.ConsultarProcessamentoProtocolo(ref reinf, certificado, xmlEnvio);
                    break;
                case TipoEvento.AberturaFechamentoR4000:
                    Jalritor.EFDReinf.AberturaFechamentoR4000 aberturaFechamento = new Jalritor.EFDReinf.AberturaFechamentoR4000();
                    aberturaFechamento.ConsultarProcessamentoProtocolo(ref reinf, certificado, xmlEnvio);
                    break;
                case TipoEvento.Exclusao:
                    Jalritor.EFDReinf.Exclusao exclusao = new Jalritor.EFDReinf.Exclusao();
                    exclusao.ConsultarProcessamentoProtocolo(ref reinf, certificado, xmlEnvio);
                    break;
            }

            // AtualizarRetorno runs only when the caller asks for it and the query left a
            // non-blank Motivo. It is called with persisteEntidade: false.
            if (atualizarRetorno)
            {
                if (!string.IsNullOrWhiteSpace(reinf.Motivo))
                {
                    this.AtualizarRetorno(reinf, persisteEntidade: false);
                }
            }
        }

        /// <summary>
        /// Builds one payment entry for each distinct CodigoNaturezaRendimento, in the order each
        /// code first appears. For example, notes with codes A, B, A give two entries: A holds
        /// notes 1 and 3, and B holds note 2. An empty note list gives an empty result.
        /// </summary>
        private List<Jalritor.EFDReinf.Entidade.BeneficiarioPessoaJuridicaPagamentos> RetornaPagamentos(List<Entidades.MV_NotasServicos> notasBeneficiario)
        {
            List<Jalritor.EFDReinf.Entidade.BeneficiarioPessoaJuridicaPagamentos> ret = new List<Jalritor.EFDReinf.Entidade.BeneficiarioPessoaJuridicaPagamentos>();
            Jalritor.EFDReinf.Entidade.BeneficiarioPessoaJuridicaPagamentos pagtos = new Jalritor.EFDReinf.Entidade.BeneficiarioPessoaJuridicaPagamentos();

            // The anonymous-type key compares by value, so notes with equal codes fall into the
            // same group.
            var naturezasRendimento = notasBeneficiario.GroupBy(nat => new
            {
                nat.CodigoNaturezaRendimento
            }).Select(g => new
            {
                naturezaRendimento = g.Key.CodigoNaturezaRendimento,
            }).ToList();

            foreach (var natureza in naturezasRendimento)
            {
                pagtos = new Jalritor.EFDReinf.Entidade.BeneficiarioPessoaJuridicaPagamentos();
                pagtos.NaturezaRendimento = natureza.naturezaRendimento;
                // Observacoes is set to an empty string rather than left null.
                pagtos.Observacoes = string.Empty;

                // The full list is filtered again by the group's code to get that nature's notes
                // for the date-level breakdown.
                var notasBeneficiarioFG = notasBeneficiario.Where(x => x.CodigoNaturezaRendimento == natureza.naturezaRendimento).ToList();

                pagtos.PagamentosFatoGerador = RetornaPagamentosFatoGerador(notasBeneficiarioFG);

                ret.Add(pagtos);
            }
            return ret;
        }

        /// <summary>
        /// Splits one nature's notes into one entry for each distinct DataPagamento, with
        /// ValorBruto as the sum of ValorContabil for that date. For example, notes (d1, 100.00),
        /// (d1, 50.00), (d2, 30.00) give d1 with 150.00 and d2 with 30.00.
        /// </summary>
        private List<Jalritor.EFDReinf.Entidade.BeneficiarioPessoaJuridicaPagamentosFatoGerador> RetornaPagamentosFatoGerador(List<Entidades.MV_NotasServicos> notasBeneficiario)
        {
            List<Jalritor.EFDReinf.Entidade.BeneficiarioPessoaJuridicaPagamentosFatoGerador> ret = new List<Jalritor.EFDReinf.Entidade.BeneficiarioPessoaJuridicaPagamentosFatoGerador>();
            Jalritor.EFDReinf.Entidade.BeneficiarioPessoaJuridicaPagamentosFatoGerador pagtos = new Jalritor.EFDReinf.Entidade.BeneficiarioPessoaJuridicaPagamentosFatoGerador();

            // Grouping and summing happen in one pass, so each group's ValorBruto is fixed before
            // the retentions are built.
            var fatosGeradores = notasBeneficiario.GroupBy(ft => new
            {
                ft.DataPagamento
            }).Select(g => new
            {
                fatoGerador = g.Key.DataPagamento,
                valorBruto = g.Sum(x => x.ValorContabil)
            }).ToList();

            foreach (var fato in fatosGeradores)
            {
                pagtos = new Jalritor.EFDReinf.Entidade.BeneficiarioPessoaJuridicaPagamentosFatoGerador();
                pagtos.DataFatoGerador = fato.fatoGerador;
                pagtos.ValorBruto = fato.valorBruto;

                // The date match is exact equality, the same key the grouping used, so this subset
                // is exactly the notes that make up that date's ValorBruto.
                var notasBeneficiarioFG = notasBeneficiario.Where(x => x.DataPagamento == fato.fatoGerador).ToList();

                // Retentions come from the same note subset as ValorBruto, so both values describe
                // the same notes.
                pagtos.FatosGeradoresRetencoes = RetornaFatoGeradorRetencoes(notasBeneficiarioFG);

                ret.Add(pagtos);
            }
            return ret;
        }
    }
}
