/*
 * Applies the authority's replies held in an EFDReinf batch object to the TAB_Reinf rows of the
 * events that were sent, then turns the batch's Motivo text into a summary for display. For most
 * event kinds, the saved row is looked up by IDEvento. Its keys are combined with the reply fields
 * into a fresh Entidades.Reinf marked Edit, and that object is handed to GravarReinf.Gravar.
 * Closing-query and exclusion replies instead change the loaded row in place and go through
 * GravarReinf.Atualizar. Every GravarReinf instance is built over the same _db, and changes gather
 * there until the single optional SaveChanges near the end. Wherever Situacao is derived from a
 * reply, code 1 gives "R" and any other code gives "N".
 */
using Jalritor.EFDReinf.Entidade;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF
{
    public partial class Reinf
    {
        #region Métodos

        /// <summary>
        /// Writes the authority's reply for each event in the batch onto its saved TAB_Reinf row,
        /// matched by IDEvento. Only events whose retEventos is present are processed in the list
        /// loops. Afterwards reinf.Motivo is rewritten into a summary.
        /// excluirRegistroComRetornoErro is passed unchanged to every GravarReinf call. With
        /// persisteEntidade false the changes wait for the caller's SaveChanges.
        /// </summary>
        public void AtualizarRetorno(Jalritor.EFDReinf.Entidade.Reinf reinf, bool excluirRegistroComRetornoErro = true, bool persisteEntidade = true)
        {
            // The incoming Motivo is copied before any event is processed because the summary at
            // the end overwrites reinf.Motivo; the split below works from this copy, so the
            // original text stays the source no matter what is assigned later.
            string mensagemRetorno = reinf.Motivo;

            // One variable is shared by every section; after each Gravar call it keeps the last
            // projected object until the next lookup replaces it, so its value at any point
            // belongs to whichever section ran last.
            Entidades.Reinf EntidadeRetur = null;

            // Only RegraDeNegocioException is caught below; any other exception raised by the
            // queries or by GravarReinf leaves the method as it is, without being wrapped.
            try
            {
                // ToList copies the contributors into a new list, so the loop walks a snapshot;
                // the Select(c => c) leaves the elements as they are. An entry whose retEventos is
                // null got no reply and its row is not touched.
                foreach (CadastroContribuinte contribuinte in reinf.ListaContribuinte.Select(c => c).ToList())
                {
                    if (contribuinte.retEventos != null)
                    {
                        // Identifying columns (Cod, the company codes, Evento, PeriodoApuracao,
                        // CodUsuarios) come from the stored row, and every reply field comes from
                        // the in-memory contributor, so the result mixes database keys with batch
                        // data. IDArquivo is taken from the batch, so every event of one batch is
                        // tagged with the same file id. Example: codRetorno 1 yields Situacao "R";
                        // codRetorno 0 or 2 yields "N". If several rows share the IDEvento,
                        // FirstOrDefault takes whichever the database returns first, since no
                        // order is given.
                        EntidadeRetur = _db.TAB_Reinf
                            .Where(r => r.IDEvento.Equals(contribuinte.ID))
                            .Select(r => new Entidades.Reinf
                            {
                                Edit = true,
                                Cod = r.Cod,
                                CodEmpresas = r.CodEmpresas,
                                CodEmpresasContribuinte = r.CodEmpresasContribuinte,
                                IDEvento = r.IDEvento,
                                Evento = r.Evento,
                                PeriodoApuracao = r.PeriodoApuracao,
                                CodUsuarios = r.CodUsuarios,
                                IDArquivo = reinf.IdArquivo,
                                XmlEnvio = contribuinte.retEventos.XmlEnvio,
                                XmlRetorno = contribuinte.retEventos.XmlRetEnvio,
                                Hash = contribuinte.retEventos.hash,
                                NumeroRecibo = contribuinte.retEventos.nrRecArqBase,
                                DataHoraProcesso = contribuinte.retEventos.dhProcess,
                                CodRetorno = contribuinte.retEventos.codRetorno,
                                NumeroProtocoloEntrada = contribuinte.retEventos.nrProtEnt,
                                Situacao = (contribuinte.retEventos.codRetorno == 1 ? "R" : "N")
                            })
                            .FirstOrDefault();

                        // A new GravarReinf is created for each event over the same _db.
                        // excluirRegistroComRetornoErro is forwarded as received, and the last
                        // argument is false here as in every Gravar and Atualizar call in this
                        // method.
                        new GravarReinf(_db).Gravar(EntidadeRetur, excluirRegistroComRetornoErro, false);
                    }
                }

                // Service providers follow the same lookup-and-save pattern as contributors. The
                // only extra column is CNPJPrestador, copied from the provider so the row records
                // which provider the reply belongs to.
                List<Prestadores> Prestadores = reinf.ListaPrestadores.Select(p => p).ToList();
                foreach (Prestadores prestador in Prestadores)
                {
                    if (prestador.retEventos != null)
                    {
                        EntidadeRetur = _db.TAB_Reinf
                            .Where(r => r.IDEvento.Equals(prestador.ID))
                            .Select(r => new Entidades.Reinf
                            {
                                Edit = true,
                                Cod = r.Cod,
                                CodEmpresas = r.CodEmpresas,
                                CodEmpresasContribuinte = r.CodEmpresasContribuinte,
                                IDEvento = r.IDEvento,
                                Evento = r.Evento,
                                PeriodoApuracao = r.PeriodoApuracao,
                                CodUsuarios = r.CodUsuarios,
                                IDArquivo = reinf.IdArquivo,
                                CNPJPrestador = prestador.cnpjPrestador,
                                XmlEnvio = prestador.retEventos.XmlEnvio,
                                XmlRetorno = prestador.retEventos.XmlRetEnvio,
                                Hash = prestador.retEventos.hash,
                                NumeroRecibo = prestador.retEventos.nrRecArqBase,
                                DataHoraProcesso = prestador.retEventos.dhProcess,
                                CodRetorno = prestador.retEventos.codRetorno,
                                NumeroProtocoloEntrada = prestador.retEventos.nrProtEnt,
                                Situacao = (prestador.retEventos.codRetorno == 1 ? "R" : "N")
                            })
                            .FirstOrDefault();

                        new GravarReinf(_db).Gravar(EntidadeRetur, excluirRegistroComRetornoErro, false);
                    }
                }

                // Service takers repeat the pattern, adding InscricaoTomador from the taker's
                // registration number; the list is again copied with ToList before the loop.
                List<Tomadores> Tomadores = reinf.ListaTomadores.Select(t => t).ToList();
                foreach (Tomadores tomador in Tomadores)
                {
                    if (tomador.retEventos != null)
                    {
                        EntidadeRetur = _db.TAB_Reinf
                            .Where(r => r.IDEvento.Equals(tomador.ID))
                            .Select(r => new Entidades.Reinf
                            {
                                Edit = true,
                                Cod = r.Cod,
                                CodEmpresas = r.CodEmpresas,
                                CodEmpresasContribuinte = r.CodEmpresasContribuinte,
                                IDEvento = r.IDEvento,
                                Evento = r.Evento,
                                PeriodoApuracao = r.PeriodoApuracao,
                                CodUsuarios = r.CodUsuarios,
                                IDArquivo = reinf.IdArquivo,
                                InscricaoTomador = tomador.nrInscricaoTomador,
                                XmlEnvio = tomador.retEventos.XmlEnvio,
                                XmlRetorno = tomador.retEventos.XmlRetEnvio,
                                Hash = tomador.retEventos.hash,
                                NumeroRecibo = tomador.retEventos.nrRecArqBase,
                                DataHoraProcesso = tomador.retEventos.dhProcess,
                                CodRetorno = tomador.retEventos.codRetorno,
                                NumeroProtocoloEntrada = tomador.retEventos.nrProtEnt,
                                Situacao = (tomador.retEventos.codRetorno == 1 ? "R" : "N")
                            })
                            .FirstOrDefault();

                        new GravarReinf(_db).Gravar(EntidadeRetur, excluirRegistroComRetornoErro, false);
                    }
                }

                // The single rural-production commercialization event is matched by its own ID. It
                // also stores the establishment registration in InscricaoEstabelecimento alongside
                // the common reply fields.
                if (reinf.evtComercializacaoProdutorRural != null)
                {
                    EntidadeRetur = _db.TAB_Reinf
                            .Where(r => r.IDEvento.Equals(reinf.evtComercializacaoProdutorRural.ID))
                            .Select(r => new Entidades.Reinf
                            {
                                Edit = true,
                                Cod = r.Cod,
                                CodEmpresas = r.CodEmpresas,
                                CodEmpresasContribuinte = r.CodEmpresasContribuinte,
                                IDEvento = r.IDEvento,
                                Evento = r.Evento,
                                PeriodoApuracao = r.PeriodoApuracao,
                                CodUsuarios = r.CodUsuarios,
                                IDArquivo = reinf.IdArquivo,
                                InscricaoEstabelecimento = reinf.evtComercializacaoProdutorRural.nrInscricaoEstabelecimento,
                                XmlEnvio = reinf.evtComercializacaoProdutorRural.retEventos.XmlEnvio,
                                XmlRetorno = reinf.evtComercializacaoProdutorRural.retEventos.XmlRetEnvio,
                                Hash = reinf.evtComercializacaoProdutorRural.retEventos.hash,
                                NumeroRecibo = reinf.evtComercializacaoProdutorRural.retEventos.nrRecArqBase,
                                DataHoraProcesso = reinf.evtComercializacaoProdutorRural.retEventos.dhProcess,
                                CodRetorno = reinf.evtComercializacaoProdutorRural.retEventos.codRetorno,
                                NumeroProtocoloEntrada = reinf.evtComercializacaoProdutorRural.retEventos.nrProtEnt,
                                Situacao = (reinf.evtComercializacaoProdutorRural.retEventos.codRetorno == 1 ? "R" : "N")
                            })
                            .FirstOrDefault();

                    new GravarReinf(_db).Gravar(EntidadeRetur, excluirRegistroComRetornoErro, false);
                }

                // Acquisitions sit one level deeper. Each acquirer holds a list of acquisitions,
                // and every acquisition with a reply is its own TAB_Reinf event, matched by the
                // acquisition's ID, not the acquirer's.
                List<AdquirenteAquisicaoProdutoRural> AdquirenteAquisicao = reinf.ListaAdquirenteAquisicaoProdutoRural.ToList();
                foreach (AdquirenteAquisicaoProdutoRural adquirente in AdquirenteAquisicao)
                {
                    // Only the outer acquirer list is copied with ToList; the inner list is
                    // enumerated directly from the acquirer.
                    foreach (AquisicaoProdutorRural aquisicao in adquirente.ListaAquisicaoProdutorRural)
                    {
                        if (aquisicao.retEventos != null)
                        {
                            // InscricaoProdutor is filled from the acquisition's producer
                            // registration, the one column this section adds to the common set.
                            EntidadeRetur = _db.TAB_Reinf
                                .Where(r => r.IDEvento.Equals(aquisicao.ID))
                                .Select(r => new Entidades.Reinf
                                {
                                    Edit = true,
                                    Cod = r.Cod,
                                    CodEmpresas = r.CodEmpresas,
                                    CodEmpresasContribuinte = r.CodEmpresasContribuinte,
                                    IDEvento = r.IDEvento,
                                    Evento = r.Evento,
                                    PeriodoApuracao = r.PeriodoApuracao,
                                    CodUsuarios = r.CodUsuarios,
                                    IDArquivo = reinf.IdArquivo,
                                    InscricaoProdutor = aquisicao.nrInscricaoProdutor,
                                    XmlEnvio = aquisicao.retEventos.XmlEnvio,
                                    XmlRetorno = aquisicao.retEventos.XmlRetEnvio,
                                    Hash = aquisicao.retEventos.hash,
                                    NumeroRecibo = aquisicao.retEventos.nrRecArqBase,
                                    DataHoraProcesso = aquisicao.retEventos.dhProcess,
                                    CodRetorno = aquisicao.retEventos.codRetorno,
                                    NumeroProtocoloEntrada = aquisicao.retEventos.nrProtEnt,
                                    Situacao = (aquisicao.retEventos.codRetorno == 1 ? "R" : "N")
                                })
                                .FirstOrDefault();

                            new GravarReinf(_db).Gravar(EntidadeRetur, excluirRegistroComRetornoErro, false);
                        }
                    }
                }

                // The opening event uses the common projection with no extra identifying column,
                // and its IDEvento comes straight from the batch's evtAbertura.
                if (reinf.evtAbertura != null)
                {
                    EntidadeRetur = _db.TAB_Reinf
                            .Where(r => r.IDEvento.Equals(reinf.evtAbertura.ID))
                            .Select(r => new Entidades.Reinf
                            {
                                Edit = true,
                                Cod = r.Cod,
                                CodEmpresas = r.CodEmpresas,
                                CodEmpresasContribuinte = r.CodEmpresasContribuinte,
                                IDEvento = r.IDEvento,
                                Evento = r.Evento,
                                PeriodoApuracao = r.PeriodoApuracao,
                                CodUsuarios = r.CodUsuarios,
                                IDArquivo = reinf.IdArquivo,
                                XmlEnvio = reinf.evtAbertura.retEventos.XmlEnvio,
                                XmlRetorno = reinf.evtAbertura.retEventos.XmlRetEnvio,
                                Hash = reinf.evtAbertura.retEventos.hash,
                                NumeroRecibo = reinf.evtAbertura.retEventos.nrRecArqBase,
                                DataHoraProcesso = reinf.evtAbertura.retEventos.dhProcess,
                                CodRetorno = reinf.evtAbertura.retEventos.codRetorno,
                                NumeroProtocoloEntrada = reinf.evtAbertura.retEventos.nrProtEnt,
                                Situacao = (reinf.evtAbertura.retEventos.codRetorno == 1 ? "R" : "N")
                            })
                            .FirstOrDefault();

                    new GravarReinf(_db).Gravar(EntidadeRetur, excluirRegistroComRetornoErro, false);
                }
                // The closing event is handled exactly like the opening one. Both can be present
                // in the same batch, and each is matched by its own ID, so neither overwrites the
                // other's row.
                if (reinf.evtFechamento != null)
                {
                    EntidadeRetur = _db.TAB_Reinf
                            .Where(r => r.IDEvento.Equals(reinf.evtFechamento.ID))
                            .Select(r => new Entidades.Reinf
                            {
                                Edit = true,
                                Cod = r.Cod,
                                CodEmpresas = r.CodEmpresas,
                                CodEmpresasContribuinte = r.CodEmpresasContribuinte,
                                IDEvento = r.IDEvento,
                                Evento = r.Evento,
                                PeriodoApuracao = r.PeriodoApuracao,
                                CodUsuarios = r.CodUsuarios,
                                IDArquivo = reinf.IdArquivo,
                                XmlEnvio = reinf.evtFechamento.retEventos.XmlEnvio,
                                XmlRetorno = reinf.evtFechamento.retEventos.XmlRetEnvio,
                                Hash = reinf.evtFechamento.retEventos.hash,
                                NumeroRecibo = reinf.evtFechamento.retEventos.nrRecArqBase,
                                DataHoraProcesso = reinf.evtFechamento.retEventos.dhProcess,
                                CodRetorno = reinf.evtFechamento.retEventos.codRetorno,
                                NumeroProtocoloEntrada = reinf.evtFechamento.retEventos.nrProtEnt,
                                Situacao = (reinf.evtFechamento.retEventos.codRetorno == 1 ? "R" : "N")
                            })
                            .FirstOrDefault();

                    new GravarReinf(_db).Gravar(EntidadeRetur, excluirRegistroComRetornoErro, false);

                }
                // A closing-query reply changes the stored row directly rather than building a new
                // object. The row read from _db is edited in place and passed to Atualizar.
                if (reinf.evtConsultaFechamento != null)
                {
                    var tabReinf = _db.TAB_Reinf
                            .Where(r => r.IDEvento.Equals(reinf.evtConsultaFechamento.ID)).FirstOrDefault();

                    // When no row has this IDEvento, the reply is dropped without any exception,
                    // and the rest of the method carries on.
                    if (tabReinf != null)
                    {

                        // Only the return XML and the code are written here; Situacao, Hash,
                        // protocol and processing time of the row keep their earlier values.
                        tabReinf.XMLRetorno = reinf.evtConsultaFechamento.retEventos.XmlRetEnvio;
                        tabReinf.CodRetorno = reinf.evtConsultaFechamento.retEventos.codRetorno;
                        // The receipt number is taken only when the code is 0, so any other code
                        // leaves the stored NumeroRecibo as it was.
                        if (reinf.evtConsultaFechamento.retEventos.codRetorno == 0) tabReinf.NumeroRecibo = reinf.evtConsultaFechamento.retEventos.nrRecArqBase;

                        new GravarReinf(_db).Atualizar(tabReinf, excluirRegistroComRetornoErro, false);
                    }

                }

                // For payments to individual beneficiaries, the row also gets the beneficiary's
                // CPF in CPFBeneficiarioPessoaFisica, besides the common reply fields.
                List<BeneficiarioPessoaFisica> BeneficiariosFisicas = reinf.ListaPagamentoBeneficiarioPessoaFisicas.Select(t => t).ToList();
                foreach (BeneficiarioPessoaFisica beneficiario in BeneficiariosFisicas)
                {
                    if (beneficiario.retEventos != null)
                    {
                        EntidadeRetur = _db.TAB_Reinf
                            .Where(r => r.IDEvento.Equals(beneficiario.ID))
                            .Select(r => new Entidades.Reinf
                            {
                                Edit = true,
                                Cod = r.Cod,
                                CodEmpresas = r.CodEmpresas,
                                CodEmpresasContribuinte = r.CodEmpresasContribuinte,
                                IDEvento = r.IDEvento,
                                Evento = r.Evento,
                                PeriodoApuracao = r.PeriodoApuracao,
                                CodUsuarios = r.CodUsuarios,
                                IDArquivo = reinf.IdArquivo,
                                CPFBeneficiarioPessoaFisica = beneficiario.CPFBeneficiario,
                                XmlEnvio = beneficiario.retEventos.XmlEnvio,
                                XmlRetorno = beneficiario.retEventos.XmlRetEnvio,
                                Hash = beneficiario.retEventos.hash,
                                NumeroRecibo = beneficiario.retEventos.nrRecArqBase,
                                DataHoraProcesso = beneficiario.retEventos.dhProcess,
                                CodRetorno = beneficiario.retEventos.codRetorno,
                                NumeroProtocoloEntrada = beneficiario.retEventos.nrProtEnt,
                                Situacao = (beneficiario.retEventos.codRetorno == 1 ? "R" : "N")
                            })
                            .FirstOrDefault();

                        new GravarReinf(_db).Gravar(EntidadeRetur, excluirRegistroComRetornoErro, false);
                    }
                }

                // For payments to legal-entity beneficiaries, handling is the same as for
                // individuals, with the beneficiary's CNPJ stored in
                // CNPJBeneficiarioPessoaJuridica.
                List<BeneficiarioPessoaJuridica> BeneficiariosJuridicas = reinf.ListaPagamentoBeneficiarioPessoaJuridicas.Select(t => t).ToList();
                foreach (BeneficiarioPessoaJuridica beneficiario in BeneficiariosJuridicas)
                {
                    if (beneficiario.retEventos != null)
                    {
                        EntidadeRetur = _db.TAB_Reinf
                            .Where(r => r.IDEvento.Equals(beneficiario.ID))
                            .Select(r => new Entidades.Reinf
                            {
                                Edit = true,
                                Cod = r.Cod,
                                CodEmpresas = r.CodEmpresas,
                                CodEmpresasContribuinte = r.CodEmpresasContribuinte,
                                IDEvento = r.IDEvento,
                                Evento = r.Evento,
                                PeriodoApuracao = r.PeriodoApuracao,
                                CodUsuarios = r.CodUsuarios,
                                IDArquivo = reinf.IdArquivo,
                                CNPJBeneficiarioPessoaJuridica = beneficiario.CNPJBeneficiario,
                                XmlEnvio = beneficiario.retEventos.XmlEnvio,
                                XmlRetorno = beneficiario.retEventos.XmlRetEnvio,
                                Hash = beneficiario.retEventos.hash,
                                NumeroRecibo = beneficiario.retEventos.nrRecArqBase,
                                DataHoraProcesso = beneficiario.retEventos.dhProcess,
                                CodRetorno = beneficiario.retEventos.codRetorno,
                                NumeroProtocoloEntrada = beneficiario.retEventos.nrProtEnt,
                                Situacao = (beneficiario.retEventos.codRetorno == 1 ? "R" : "N")
                            })
                            .FirstOrDefault();

                        new GravarReinf(_db).Gravar(EntidadeRetur, excluirRegistroComRetornoErro, false);
                    }
                }

                // The combined opening/closing event of the 4000 series is handled like the
                // separate opening and closing events, with no extra column.
                if (reinf.evtAberturaFechamento4000 != null)
                {
                    EntidadeRetur = _db.TAB_Reinf
                            .Where(r => r.IDEvento.Equals(reinf.evtAberturaFechamento4000.ID))
                            .Select(r => new Entidades.Reinf
                            {
                                Edit = true,
                                Cod = r.Cod,
                                CodEmpresas = r.CodEmpresas,
                                CodEmpresasContribuinte = r.CodEmpresasContribuinte,
                                IDEvento = r.IDEvento,
                                Evento = r.Evento,
                                PeriodoApuracao = r.PeriodoApuracao,
                                CodUsuarios = r.CodUsuarios,
                                IDArquivo = reinf.IdArquivo,
                                XmlEnvio = reinf.evtAberturaFechamento4000.retEventos.XmlEnvio,
                                XmlRetorno = reinf.evtAberturaFechamento4000.retEventos.XmlRetEnvio,
                                Hash = reinf.evtAberturaFechamento4000.retEventos.hash,
                                NumeroRecibo = reinf.evtAberturaFechamento4000.retEventos.nrRecArqBase,
                                DataHoraProcesso = reinf.evtAberturaFechamento4000.retEventos.dhProcess,
                                CodRetorno = reinf.evtAberturaFechamento4000.retEventos.codRetorno,
                                NumeroProtocoloEntrada = reinf.evtAberturaFechamento4000.retEventos.nrProtEnt,
                                Situacao = (reinf.evtAberturaFechamento4000.retEventos.codRetorno == 1 ? "R" : "N")
                            })
                            .FirstOrDefault();

                    new GravarReinf(_db).Gravar(EntidadeRetur, excluirRegistroComRetornoErro, false);
                }

                // Exclusion is the only section that refuses incomplete input: an exclusion event
                // without a reply raises RegraDeNegocioException, the catch rethrows it, and the
                // SaveChanges further down is not reached.
                if (reinf.evtExclusao != null)
                {
                    if (reinf.evtExclusao.retEventos == null)
                    {
                        throw new RegraDeNegocioException("Eventos de exclusão sem o retorno!");
                    }

                    // Without a receipt number in the reply, the exclusion is skipped entirely,
                    // and neither the exclusion row nor the excluded event changes.
                    if (!String.IsNullOrEmpty(reinf.evtExclusao.retEventos.nrRecArqBase))
                    {
                        // The exclusion's own row is loaded by IDEvento so that the fields below
                        // can be set on it in place.
                        var tabReinf = _db.TAB_Reinf
                            .Where(r => r.IDEvento.Equals(reinf.evtExclusao.ID)).FirstOrDefault();
                        if (tabReinf != null)
                        {
                            // Unlike the closing query, every reply field is copied here. The row
                            // also gets its link to the excluded event (EventoExcluido,
                            // IDEventoExcluido) and the batch's IDArquivo.
                            tabReinf.XMLEnvio = reinf.evtExclusao.retEventos.XmlEnvio;
                            tabReinf.XMLRetorno = reinf.evtExclusao.retEventos.XmlRetEnvio;
                            tabReinf.Hash = reinf.evtExclusao.retEventos.hash;
                            tabReinf.NumeroRecibo = reinf.evtExclusao.retEventos.nrRecArqBase;
                            tabReinf.DataHoraProcesso = reinf.evtExclusao.retEventos.dhProcess;
                            tabReinf.CodRetorno = reinf.evtExclusao.retEventos.codRetorno;
                            tabReinf.NumeroProtocoloEntrada = reinf.evtExclusao.retEventos.nrProtEnt;
                            tabReinf.Situacao = (reinf.evtExclusao.retEventos.codRetorno == 1 ? "R" : "N");
                            tabReinf.EventoExcluido = reinf.evtExclusao.EventoExcluido;
                            tabReinf.IDEventoExcluido = reinf.evtExclusao.IDEventoExcluido;
                            tabReinf.IDArquivo = reinf.IdArquivo;
                        }

                        new GravarReinf(_db).Atualizar(tabReinf, excluirRegistroComRetornoErro, false);

                        // For any code other than 1, the event targeted by the exclusion is
                        // changed as well. Example: codRetorno 0 marks the excluded event "E",
                        // while codRetorno 1 leaves it alone and only the exclusion row shows "R".
                        if (reinf.evtExclusao.retEventos.codRetorno != 1)
                        {
                            int codEventoExcluido = reinf.evtExclusao.CodEventoExcluido;

                            // The excluded event is found with Find by CodEventoExcluido, which
                            // goes by the TAB_Reinf key rather than by IDEvento; Find returns the
                            // instance _db already tracks when there is one.
                            tabReinf = _db.TAB_Reinf.Find(codEventoExcluido);
                            // "E" goes on the excluded event's row, a value separate from the
                            // "R"/"N" pair the reply rows receive.
                            tabReinf.Situacao = "E";
                            new GravarReinf(_db).Atualizar(tabReinf, excluirRegistroComRetornoErro, false);
                        }
                    }
                }

                // This is the only SaveChanges in the method. It runs before Motivo is rewritten,
                // so nothing saved here depends on the summary built below.
                if (persisteEntidade)
                    _db.SaveChanges();

                // The summary is rebuilt only when the original text contains "Erro:". Otherwise,
                // whatever Motivo held is replaced by a fixed success message.
                if (mensagemRetorno.Contains("Erro:"))
                {
                    // Motivo carries one message per '@'-separated segment; each segment is sorted
                    // into either the error text or the success text, keeping its original order.
                    string[] mensagem = mensagemRetorno.Split('@');
                    string strErros = string.Empty;
                    string strSucesso = string.Empty;

                    foreach (string str in mensagem)
                    {
                        // Segments are classed by "Erro" without the colon, a looser test than the
                        // one that opened this branch. A segment containing "Erro" but no colon
                        // still counts as an error.
                        if (str.ToString().Contains("Erro"))
                        {
                            // Error segments are joined with the HTML line break "<br>", and the
                            // first one gets no separator in front.
                            if (!string.IsNullOrEmpty(strErros))
                            {
                                strErros += "<br>";
                            }
                            strErros += str.ToString();
                        }
                        else
                        {
                            // The success side tests for whitespace rather than for empty. A first
                            // segment made only of spaces therefore gets no "<br>" after it:
                            // segments " " and "A" give " A".
                            if (!String.IsNullOrWhiteSpace(strSucesso))
                            {
                                strSucesso += "<br>";
                            }

                            strSucesso += str.ToString();
                        }
                    }

                    // Successes come first in the new Motivo. Example: "Ok 1@Erro: X@Ok 2" gives
                    // strSucesso "Ok 1<br>Ok 2" and strErros "Erro: X".
                    reinf.Motivo = strSucesso;
                    // When the original text had "Erro:" but every segment was sorted as a
                    // success, no rejection part is added.
                    if (!String.IsNullOrWhiteSpace(strErros))
                    {
                        if (!String.IsNullOrWhiteSpace(reinf.Motivo))
                        {
                            // '@' appears only between the success part and the error part, and is
                            // left out when there were no successes.
                            reinf.Motivo += "@";
                        }
                        // Continuing the example, Motivo becomes "Ok 1<br>Ok 2@Eventos com
                        // rejeições:Erro: X".
                        reinf.Motivo += "Eventos com rejeições:" + strErros;
                    }
                }
                else
                {
                    // This fixed text is set whenever the original had no "Erro:", including when
                    // no event in the batch carried a reply.
                    reinf.Motivo = "Evento registrado com sucesso!";
                }
            }
            catch (RegraDeNegocioException e)
            {
                // The rethrow builds a new exception from the message alone. The caught exception
                // is not attached as InnerException, and its stack trace is not carried over.
                throw new RegraDeNegocioException(e.Message);
            }
        }

        #endregion
    }
}
