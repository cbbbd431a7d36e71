/*
 * Turns an Entidades.Reinf into a TAB_Reinf row in a DataBaseEntities context and decides whether
 * the row is added, modified or deleted. Gravar either creates a new row or loads the existing one
 * by Cod when Edit is set, copies the fields, validates the row and sets its state. Atualizar
 * makes the same choice for a TAB_Reinf the caller already holds. Both work on one shared context,
 * so changes stay pending until SaveChanges runs, either here when persisteEntidade is true or
 * later on the same context.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF
{
    public class GravarReinf
    {
        /// <summary>
        /// The context is either passed in or created here. Passing one in lets a caller queue
        /// several records and save them together.
        /// </summary>
        private DataBaseEntities _db;
        public GravarReinf(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public TAB_Reinf Gravar(Entidades.Reinf reinf, Boolean excluirRegistroComRetornoErro = true, Boolean persisteEntidade = false)
        {
            try
            {
                TAB_Reinf r = new TAB_Reinf();
                Jalritor.Util.TipoDeValidacao tipoValidacao = TipoDeValidacao.Validacao;
                // Added is the default for new records. For edits it is replaced further down.
                EntityState operacao = EntityState.Added;
                if (reinf.Edit)
                {
                    r = _db.TAB_Reinf.Find(reinf.Cod);
                    // Editing a Cod that does not exist fails before any field is copied.
                    if (r == null) throw new RegraDeNegocioException("Registro não foi encontrado.");
                    tipoValidacao = TipoDeValidacao.SaveChanges;
                }

                r.CodEmpresas = reinf.CodEmpresas;
                r.CodEmpresasContribuinte = reinf.CodEmpresasContribuinte;
                r.IDEvento = reinf.IDEvento;
                r.Evento = reinf.Evento;
                r.IDArquivo = reinf.IDArquivo;
                r.PeriodoApuracao = reinf.PeriodoApuracao;
                r.CodUsuarios = reinf.CodUsuarios;
                r.CNPJPrestador = reinf.CNPJPrestador;
                r.InscricaoTomador = reinf.InscricaoTomador;
                r.InscricaoEstabelecimento = reinf.InscricaoEstabelecimento;
                r.InscricaoProdutor = reinf.InscricaoProdutor;
                r.CNPJBeneficiarioPessoaJuridica = reinf.CNPJBeneficiarioPessoaJuridica;
                r.CPFBeneficiarioPessoaFisica = reinf.CPFBeneficiarioPessoaFisica;
                r.Situacao = reinf.Situacao;
                r.XMLEnvio = reinf.XmlEnvio;
                r.XMLRetorno = reinf.XmlRetorno;
                r.Hash = reinf.Hash;
                r.NumeroRecibo = reinf.NumeroRecibo;
                r.DataHoraProcesso = reinf.DataHoraProcesso;
                r.CodRetorno = reinf.CodRetorno;
                r.NumeroProtocoloEntrada = reinf.NumeroProtocoloEntrada;
                r.EventoExcluido = reinf.EventoExcluido;
                r.IDEventoExcluido = reinf.IDEventoExcluido;
                r.IndicativoAberturaFechamentoR4000 = reinf.IndicativoAberturaFechamentoR4000;
                // A blank IDLote leaves the lot already stored on an edited row unchanged instead
                // of clearing it.
                if (!String.IsNullOrWhiteSpace(reinf.IDLote))
                {
                    r.IDLote = reinf.IDLote;
                }

                if (reinf.Edit)
                {
                    // Example: an edit with CodRetorno 1 and excluirRegistroComRetornoErro true is
                    // validated for exclusion and marked Deleted. Any other CodRetorno, or the
                    // flag set to false, is validated for SaveChanges and marked Modified.
                    if (reinf.CodRetorno != 1)
                    {
                        tipoValidacao = TipoDeValidacao.SaveChanges;
                        operacao = EntityState.Modified;
                    }
                    else
                    {
                        if (excluirRegistroComRetornoErro)
                        {
                            tipoValidacao = TipoDeValidacao.Exclusao;
                            operacao = EntityState.Deleted;
                        }
                        else
                        {
                            tipoValidacao = TipoDeValidacao.SaveChanges;
                            operacao = EntityState.Modified;
                        }
                    }
                }

                r.Validar(tipoValidacao, _db);
                if (!reinf.Edit)
                {
                    // New rows are always added, whatever their CodRetorno, because operacao only
                    // changes for edits.
                    _db.TAB_Reinf.Add(r);
                }
                else
                {
                    // Rows loaded through Find are already tracked, so this only changes the
                    // pending operation.
                    _db.Entry(r).State = operacao;
                }


                // When persisteEntidade is false, which is the default here, the change stays
                // pending for a later SaveChanges on the same context.
                if (persisteEntidade)
                    _db.SaveChanges();

                return r;

            }
            catch (RegraDeNegocioException ex)
            {

                // The exception is rethrown with the same message and the original as its inner
                // exception. Other exception types pass through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

        /// <summary>
        /// Applies the same CodRetorno and delete rule as an edit in Gravar, but saves by default.
        /// </summary>
        public TAB_Reinf Atualizar(TAB_Reinf tabReinf, Boolean excluirRegistroComRetornoErro = true, Boolean persisteEntidade = true)
        {
            try
            {
                Jalritor.Util.TipoDeValidacao tipoValidacao = TipoDeValidacao.SaveChanges;
                EntityState operacao = EntityState.Modified;

                if (tabReinf == null)
                {
                    // A null record is reported as not found rather than failing later on a null
                    // reference.
                    throw new RegraDeNegocioException("Registro não foi encontrado.");
                }

                if (tabReinf.CodRetorno != 1)
                {
                    tipoValidacao = TipoDeValidacao.SaveChanges;
                    operacao = EntityState.Modified;
                }
                else
                {
                    if (excluirRegistroComRetornoErro)
                    {
                        tipoValidacao = TipoDeValidacao.Exclusao;
                        operacao = EntityState.Deleted;
                    }
                    else
                    {
                        tipoValidacao = TipoDeValidacao.SaveChanges;
                        operacao = EntityState.Modified;
                    }
                }

                tabReinf.Validar(tipoValidacao, _db);
                // Setting the state through Entry also attaches the entity to this context if it
                // was not tracked yet.
                _db.Entry(tabReinf).State = operacao;

                if (persisteEntidade)
                {
                    _db.SaveChanges();
                }

                return tabReinf;

            }
            catch (Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException ex)
            {
                throw new Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException(ex.Message, ex);
            }
        }

    }
}
