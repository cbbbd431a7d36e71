/*
 * Records every event found in one parsed EFD-Reinf file as a tracking entry linked to the file,
 * batch, reporting period and session user. The private GravarReinf method reads each event list
 * or single event on the incoming object and builds one Entidades.Reinf record per event. Each
 * record goes to a new GravarReinf helper that shares the same _db context, and one SaveChanges
 * runs only after every record has been handed over. Events are handled in a fixed order: 1000,
 * 2010, 2020, 2050, 2055, 2098, 2099, 4010, 4020, 4099 and then 9000.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.Report;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data;
using System.Data.Entity;
using System.Linq;
using System.Web;
using Jalritor.EFDReinf.Entidade;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades;
using IndicativoAberturaFechamento = Jalritor.EFDReinf.Entidade.IndicativoAberturaFechamento;
using ConversorHelper = Evvavex.Util.ConversorHelper;
using EnumHelper = Evvavex.Util.EnumHelper;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF
{
    public partial class Reinf
    {

        #region Métodos Genéricos

        /// <summary>
        /// Metodo que realiza a gravação do evento
        /// </summary>
        /// <param name="reinf">Evento a ser gravado</param>
        private void GravarReinf(Jalritor.EFDReinf.Entidade.Reinf reinf)
        {
            // Only RegraDeNegocioException is caught. Any other exception, such as a null list or
            // a failing SaveChanges, propagates unchanged.
            try
            {
                // This variable is declared outside every loop and is reassigned for each record.
                // It stays null only when the file holds no events at all, and the final null
                // check uses it to decide whether to save.
                Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades.Reinf eventoReinf = null;

                // ToList takes a snapshot of the contributor list, and each element yields one
                // 1000 record. If the list is null, Select throws ArgumentNullException, which the
                // catch block does not handle.
                var listEvt1000 = reinf.ListaContribuinte.Select(c => c).ToList();
                foreach (var evt1000 in listEvt1000)
                {
                    eventoReinf = new ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades.Reinf();
                    // Edit is set to false only on the 1000 and 2010 records. The other event
                    // types leave it at whatever the entity starts with.
                    eventoReinf.Edit = false;
                    eventoReinf.CodEmpresas = reinf.Contribuinte_CodEmpresas;
                    // Both company codes come from the contributor here. Only the 2055 and 9000
                    // records take CodEmpresas from the event itself.
                    eventoReinf.CodEmpresasContribuinte = reinf.Contribuinte_CodEmpresas;
                    eventoReinf.IDEvento = evt1000.ID;
                    eventoReinf.Evento = "1000";
                    eventoReinf.Situacao = "";
                    eventoReinf.IDArquivo = reinf.IdArquivo;
                    eventoReinf.PeriodoApuracao = reinf.Evento_periodoApuracao;
                    // The user code is read from the session on every record, so each record
                    // carries the user who ran the import.
                    eventoReinf.CodUsuarios = _db.SessionUser.Cod;
                    eventoReinf.IDLote = reinf.IdLote;

                    // Each record gets its own GravarReinf instance, but all of them share _db, so
                    // everything is saved by the single SaveChanges at the end. Both flags are
                    // false in every call in this method.
                    new GravarReinf(_db).Gravar(eventoReinf, false, false);
                }

                var listEvt2010 = reinf.ListaPrestadores.Select(p => p).ToList();
                foreach (var evt2010 in listEvt2010)
                {
                    eventoReinf = new ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades.Reinf();
                    eventoReinf.Edit = false;
                    eventoReinf.CodEmpresas = reinf.Contribuinte_CodEmpresas;
                    eventoReinf.CodEmpresasContribuinte = reinf.Contribuinte_CodEmpresas;
                    eventoReinf.IDEvento = evt2010.ID;
                    eventoReinf.Evento = "2010";
                    eventoReinf.Situacao = "";
                    eventoReinf.IDArquivo = reinf.IdArquivo;
                    eventoReinf.PeriodoApuracao = reinf.Evento_periodoApuracao;
                    eventoReinf.CodUsuarios = _db.SessionUser.Cod;
                    eventoReinf.IDLote = reinf.IdLote;
                    // The 2010 record also stores the provider's CNPJ, which tells apart several
                    // 2010 events in the same file.
                    eventoReinf.CNPJPrestador = evt2010.cnpjPrestador;

                    new GravarReinf(_db).Gravar(eventoReinf, false, false);
                }

                var listEvt2020 = reinf.ListaTomadores.Select(t => t).ToList();
                foreach (var evt2020 in listEvt2020)
                {
                    eventoReinf = new ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades.Reinf();
                    eventoReinf.CodEmpresas = reinf.Contribuinte_CodEmpresas;
                    eventoReinf.CodEmpresasContribuinte = reinf.Contribuinte_CodEmpresas;
                    eventoReinf.IDEvento = evt2020.ID;
                    eventoReinf.Evento = "2020";
                    eventoReinf.Situacao = "";
                    eventoReinf.IDArquivo = reinf.IdArquivo;
                    eventoReinf.PeriodoApuracao = reinf.Evento_periodoApuracao;
                    eventoReinf.CodUsuarios = _db.SessionUser.Cod;
                    eventoReinf.IDLote = reinf.IdLote;
                    // The 2020 record stores the taker's registration number as its extra key.
                    eventoReinf.InscricaoTomador = evt2020.nrInscricaoTomador;

                    new GravarReinf(_db).Gravar(eventoReinf, false, false);
                }

                // 2050 is a single optional event, so at most one record of this type is written.
                // Its ID is converted with ToString, while the other event types assign ID
                // directly.
                if (reinf.evtComercializacaoProdutorRural != null)
                {
                    eventoReinf = new ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades.Reinf();
                    eventoReinf.CodEmpresas = reinf.Contribuinte_CodEmpresas;
                    eventoReinf.CodEmpresasContribuinte = reinf.Contribuinte_CodEmpresas;
                    eventoReinf.IDEvento = reinf.evtComercializacaoProdutorRural.ID.ToString();
                    eventoReinf.Evento = "2050";
                    eventoReinf.Situacao = "";
                    eventoReinf.IDArquivo = reinf.IdArquivo;
                    eventoReinf.PeriodoApuracao = reinf.Evento_periodoApuracao;
                    eventoReinf.CodUsuarios = _db.SessionUser.Cod;
                    eventoReinf.IDLote = reinf.IdLote;
                    eventoReinf.InscricaoEstabelecimento = reinf.evtComercializacaoProdutorRural.nrInscricaoEstabelecimento;

                    new GravarReinf(_db).Gravar(eventoReinf, false, false);
                }

                // This list is iterated directly, without the Select/ToList snapshot used for the
                // other lists. Records are produced from the inner lists, one per rural purchase.
                // For example, two acquirers with three and zero purchases give three 2055
                // records.
                var listEvt2055 = reinf.ListaAdquirenteAquisicaoProdutoRural;
                foreach (var aquisicao in listEvt2055)
                {
                    foreach (var evt2055 in aquisicao.ListaAquisicaoProdutorRural)
                    {
                        eventoReinf = new ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades.Reinf();
                        // CodEmpresas comes from the purchase item, while CodEmpresasContribuinte
                        // stays the file's contributor. So a 2055 record can point to a different
                        // company than the one that reports it.
                        eventoReinf.CodEmpresas = evt2055.CodEmpresas;
                        eventoReinf.CodEmpresasContribuinte = reinf.Contribuinte_CodEmpresas;
                        eventoReinf.IDEvento = evt2055.ID;
                        eventoReinf.Evento = "2055";
                        eventoReinf.Situacao = "";
                        eventoReinf.IDArquivo = reinf.IdArquivo;
                        eventoReinf.PeriodoApuracao = reinf.Evento_periodoApuracao;
                        eventoReinf.CodUsuarios = _db.SessionUser.Cod;
                        eventoReinf.IDLote = reinf.IdLote;
                        // The producer's registration number is the extra key for 2055 records.
                        eventoReinf.InscricaoProdutor = evt2055.nrInscricaoProdutor;

                        new GravarReinf(_db).Gravar(eventoReinf, false, false);
                    }
                }

                // 2098 and 2099 are single optional events that each add at most one record
                // without extra fields.
                if (reinf.evtAbertura != null)
                {
                    eventoReinf = new ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades.Reinf();
                    eventoReinf.CodEmpresas = reinf.Contribuinte_CodEmpresas;
                    eventoReinf.CodEmpresasContribuinte = reinf.Contribuinte_CodEmpresas;
                    eventoReinf.IDEvento = reinf.evtAbertura.ID;
                    eventoReinf.Evento = "2098";
                    eventoReinf.Situacao = "";
                    eventoReinf.IDArquivo = reinf.IdArquivo;
                    eventoReinf.PeriodoApuracao = reinf.Evento_periodoApuracao;
                    eventoReinf.CodUsuarios = _db.SessionUser.Cod;
                    eventoReinf.IDLote = reinf.IdLote;

                    new GravarReinf(_db).Gravar(eventoReinf, false, false);
                }

                if (reinf.evtFechamento != null)
                {
                    eventoReinf = new ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades.Reinf();
                    eventoReinf.CodEmpresas = reinf.Contribuinte_CodEmpresas;
                    eventoReinf.CodEmpresasContribuinte = reinf.Contribuinte_CodEmpresas;
                    eventoReinf.IDEvento = reinf.evtFechamento.ID;
                    eventoReinf.Evento = "2099";
                    eventoReinf.Situacao = "";
                    eventoReinf.IDArquivo = reinf.IdArquivo;
                    eventoReinf.PeriodoApuracao = reinf.Evento_periodoApuracao;
                    eventoReinf.CodUsuarios = _db.SessionUser.Cod;
                    eventoReinf.IDLote = reinf.IdLote;

                    new GravarReinf(_db).Gravar(eventoReinf, false, false);
                }

                // Each individual beneficiary payment yields one 4010 record, keyed by the
                // beneficiary's CPF.
                var listEvt4010 = reinf.ListaPagamentoBeneficiarioPessoaFisicas.Select(t => t).ToList();
                foreach (var evt4010 in listEvt4010)
                {
                    eventoReinf = new ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades.Reinf();
                    eventoReinf.CodEmpresas = reinf.Contribuinte_CodEmpresas;
                    eventoReinf.CodEmpresasContribuinte = reinf.Contribuinte_CodEmpresas;
                    eventoReinf.IDEvento = evt4010.ID;
                    eventoReinf.Evento = "4010";
                    eventoReinf.Situacao = "";
                    eventoReinf.IDArquivo = reinf.IdArquivo;
                    eventoReinf.PeriodoApuracao = reinf.Evento_periodoApuracao;
                    eventoReinf.CodUsuarios = _db.SessionUser.Cod;
                    eventoReinf.IDLote = reinf.IdLote;
                    eventoReinf.CPFBeneficiarioPessoaFisica = evt4010.CPFBeneficiario;

                    new GravarReinf(_db).Gravar(eventoReinf, false, false);
                }

                // Each legal-entity beneficiary payment yields one 4020 record, keyed by the
                // beneficiary's CNPJ.
                var listEvt4020 = reinf.ListaPagamentoBeneficiarioPessoaJuridicas.Select(t => t).ToList();
                foreach (var evt4020 in listEvt4020)
                {
                    eventoReinf = new ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades.Reinf();
                    eventoReinf.CodEmpresas = reinf.Contribuinte_CodEmpresas;
                    eventoReinf.CodEmpresasContribuinte = reinf.Contribuinte_CodEmpresas;
                    eventoReinf.IDEvento = evt4020.ID;
                    eventoReinf.Evento = "4020";
                    eventoReinf.Situacao = "";
                    eventoReinf.IDArquivo = reinf.IdArquivo;
                    eventoReinf.PeriodoApuracao = reinf.Evento_periodoApuracao;
                    eventoReinf.CodUsuarios = _db.SessionUser.Cod;
                    eventoReinf.IDLote = reinf.IdLote;
                    eventoReinf.CNPJBeneficiarioPessoaJuridica = evt4020.CNPJBeneficiario;

                    new GravarReinf(_db).Gravar(eventoReinf, false, false);
                }

                // The 4099 event is optional and single. It is the only record type that sets
                // IndicativoAberturaFechamentoR4000.
                if (reinf.evtAberturaFechamento4000 != null)
                {
                    eventoReinf = new ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades.Reinf();
                    eventoReinf.CodEmpresas = reinf.Contribuinte_CodEmpresas;
                    eventoReinf.CodEmpresasContribuinte = reinf.Contribuinte_CodEmpresas;
                    eventoReinf.IDEvento = reinf.evtAberturaFechamento4000.ID;
                    eventoReinf.Evento = "4099";
                    // The Indicativo value is turned into its enum id by EnumHelper, then narrowed
                    // to a byte by ConversorHelper, so the stored indicator is the numeric id
                    // rather than the enum itself.
                    eventoReinf.IndicativoAberturaFechamentoR4000 = Evvavex.Util.ConversorHelper.Byte(Evvavex.Util.EnumHelper.RetornaIdDoEnumerado<IndicativoAberturaFechamento>(reinf.evtAberturaFechamento4000.Indicativo));
                    eventoReinf.Situacao = "";
                    eventoReinf.IDArquivo = reinf.IdArquivo;
                    eventoReinf.PeriodoApuracao = reinf.Evento_periodoApuracao;
                    eventoReinf.CodUsuarios = _db.SessionUser.Cod;
                    eventoReinf.IDLote = reinf.IdLote;

                    new GravarReinf(_db).Gravar(eventoReinf, false, false);
                }

                if (reinf.evtExclusao != null)
                {
                    eventoReinf = new ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades.Reinf();
                    // For the 9000 record, CodEmpresas comes from the exclusion event, while the
                    // contributor code still comes from the file.
                    eventoReinf.CodEmpresas = reinf.evtExclusao.CodEmpresas;
                    eventoReinf.CodEmpresasContribuinte = reinf.Contribuinte_CodEmpresas;
                    eventoReinf.IDEvento = reinf.evtExclusao.ID;
                    eventoReinf.Evento = "9000";
                    eventoReinf.Situacao = "";
                    eventoReinf.IDArquivo = reinf.IdArquivo;
                    eventoReinf.PeriodoApuracao = reinf.Evento_periodoApuracao;
                    eventoReinf.CodUsuarios = _db.SessionUser.Cod;
                    eventoReinf.IDLote = reinf.IdLote;
                    // IDEventoExcluido keeps the ID of the event being removed, which links this
                    // record to the earlier one.
                    eventoReinf.IDEventoExcluido = reinf.evtExclusao.IDEventoExcluido;

                    new GravarReinf(_db).Gravar(eventoReinf, false, false);
                }

                // There is one save for the whole file. A file with no events of any kind skips
                // it, because eventoReinf was never assigned.
                if (eventoReinf != null)
                    _db.SaveChanges();
            }
            catch (RegraDeNegocioException e)
            {
                // The exception is re-thrown with a fixed prefix plus the original message. Only
                // the message text is passed on, not the original exception object.
                throw new RegraDeNegocioException($"Erro ao Gravar o(s) Evento(s). {e.Message}");
            }

        }

        #endregion




    }
}
