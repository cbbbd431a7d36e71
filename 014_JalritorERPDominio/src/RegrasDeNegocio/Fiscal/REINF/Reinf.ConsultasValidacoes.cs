/*
 * Queries the EFD-Reinf service about events already sent and about period closings, and holds
 * helpers for building submissions: filter validation, event ID generation and expanding a company
 * list with its branches. Both query methods follow the same path. They load the stored record by
 * code with PesquisarReinf, read the company's registration and certificate data from
 * TAB_Empresas, fill a request object and send it with the company's digital certificate. All
 * database access goes through the shared _db context of the partial Reinf class. ConsultarEvento
 * hands the reply to ProcessarRetornoConsultaEvento, while ConsultarFechamento returns the filled
 * Reinf entity and stores the outcome with AtualizarRetorno.
 */
using Jalritor.EFDReinf;
using Jalritor.EFDReinf.Entidade;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Evvavex.Util;
using System.Collections.Generic;
using System.Linq;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data.Entity;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades;
using Jalritor.Util.API;
using Jalritor.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.DIME.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF
{
    public partial class Reinf
    {

        #region Consulta Eventos

        /// <summary>
        /// Returns the text produced by ProcessarRetornoConsultaEvento, or an empty string when no
        /// record matches the code or the service returns null.
        /// </summary>
        public string ConsultarEvento(int codigo)
        {
            var tabReinf = new PesquisarReinf(_db).Pesquisar(codigo);
            if (tabReinf != null)
            {
                // The company is looked up by the record's contributor company, not by CodEmpresas
                // as in ConsultarFechamento. When TipoAmbienteReinf is null, environment 2 is
                // used.
                var emp = _db.TAB_Empresas.Where(e => e.Cod == tabReinf.CodEmpresasContribuinte).Select(e => new
                {
                    e.Cod,
                    e.CNPJ,
                    e.CPF,
                    TipoAmbienteReinf = e.TipoAmbienteReinf ?? 2,
                    SenhaCertificado = e.SenhaCertificadoDigital,
                    e.TipoPessoa,
                    e.NumeroCAEPF,
                    e.UsarCertificadoMatrizReinf,
                    ambiente = e.TipoAmbienteReinf
                }).FirstOrDefault();

                EventosRecibos evtReinf = new EventosRecibos();
                evtReinf.evento = tabReinf.Evento;
                evtReinf.ID = tabReinf.IDEvento;
                // Inscription type 1 is used when TipoPessoa is true and sends only the first 8
                // characters of the CNPJ. Otherwise type 2 sends the full CPF. A null TipoPessoa
                // counts as false.
                evtReinf.tipoInscricaoContribuinte = ConversorHelper.Byte(emp.TipoPessoa.GetValueOrDefault() ? 1 : 2);
                if (evtReinf.tipoInscricaoContribuinte == 1)
                    evtReinf.numeroInscricaoContribuinte = emp.CNPJ.Substring(0, 8);
                else
                    evtReinf.numeroInscricaoContribuinte = emp.CPF.ToString();

                // Each event code fills only the key fields its query needs. Event 1000 adds
                // nothing beyond the contributor, and 2098 and 2099 add only the period.
                if (evtReinf.evento == "1000")
                {
                }
                else if (evtReinf.evento == "2010")
                {
                    evtReinf.periodoApuracao = tabReinf.PeriodoApuracao;
                    evtReinf.tipoInscricaoEstabelecimento = 1;
                    evtReinf.numeroInscricaoEstabelecimento = emp.CNPJ;
                    evtReinf.cnpjPrestador = tabReinf.CNPJPrestador;
                }
                else if (evtReinf.evento == "2020")
                {
                    evtReinf.periodoApuracao = tabReinf.PeriodoApuracao;
                    evtReinf.numeroInscricaoEstabelecimento = emp.CNPJ;
                    evtReinf.tipoInscricaoTomador = 1;
                    evtReinf.numeroInscricaoTomador = tabReinf.InscricaoTomador;
                }
                else if (evtReinf.evento == "2050")
                {
                    evtReinf.periodoApuracao = tabReinf.PeriodoApuracao;
                    evtReinf.numeroInscricaoEstabelecimento = emp.CNPJ;
                }
                else if (evtReinf.evento == "2055")
                {
                    evtReinf.periodoApuracao = tabReinf.PeriodoApuracao;
                    // For 2055 the establishment is identified by CNPJ or by CAEPF, depending on
                    // TipoPessoa.
                    evtReinf.tipoInscricaoEstabelecimento = ConversorHelper.Byte(emp.TipoPessoa.GetValueOrDefault() ? (int)TipoInscricaoAdquirente.CNPJ : (int)TipoInscricaoAdquirente.CAEPF);
                    evtReinf.numeroInscricaoEstabelecimento = emp.TipoPessoa.GetValueOrDefault() ? emp.CNPJ : emp.NumeroCAEPF;
                    // A producer inscription longer than 11 characters is sent as a CNPJ. A value
                    // of 11 characters or fewer, such as a bare CPF, is sent as a CPF.
                    evtReinf.tipoInscricaoProdutor = ConversorHelper.Byte(tabReinf.InscricaoProdutor.Length > 11 ? (int)TipoInscricaoProdutor.CNPJ : (int)TipoInscricaoProdutor.CPF);
                    evtReinf.numeroInscricaoProdutor = tabReinf.InscricaoProdutor;
                }
                else  if (evtReinf.evento == "2098")
                {
                    evtReinf.periodoApuracao = tabReinf.PeriodoApuracao;
                }
                else if (evtReinf.evento == "2099")
                {
                    evtReinf.periodoApuracao = tabReinf.PeriodoApuracao;
                }
                else if (evtReinf.evento == "4010")
                {
                    evtReinf.periodoApuracao = tabReinf.PeriodoApuracao;
                    // For 4010 and 4020 the establishment follows the same CNPJ/CPF choice as the
                    // contributor, but sends the full CNPJ rather than its 8-character root.
                    evtReinf.tipoInscricaoEstabelecimento = ConversorHelper.Byte(emp.TipoPessoa.GetValueOrDefault() ? 1 : 2);
                    evtReinf.numeroInscricaoEstabelecimento = emp.TipoPessoa.GetValueOrDefault() ? emp.CNPJ : emp.CPF;
                    evtReinf.cpfBeneficiario = tabReinf.CPFBeneficiarioPessoaFisica;
                }
                else if (evtReinf.evento == "4020")
                {
                    evtReinf.periodoApuracao = tabReinf.PeriodoApuracao;
                    evtReinf.tipoInscricaoEstabelecimento = ConversorHelper.Byte(emp.TipoPessoa.GetValueOrDefault() ? 1 : 2);
                    evtReinf.numeroInscricaoEstabelecimento = emp.TipoPessoa.GetValueOrDefault() ? emp.CNPJ : emp.CPF;

                    evtReinf.cnpjBeneficiario = tabReinf.CNPJBeneficiarioPessoaJuridica;
                }

                //Envia e trata o retorno
                EventosRecibosRetorno retornoReinf = new ConsultarEventos().Consultar(evtReinf, new EventosRecibosServico()
                {
                    certificado = CertificadoDigitalHelper.Retorna(emp.Cod, emp.SenhaCertificado, usarCertificadoMatriz: emp.UsarCertificadoMatrizReinf),
                    ambiente = ConversorHelper.Byte(emp.ambiente ?? 2),
                });

                // A null reply falls through to the empty-string return below.
                if (retornoReinf != null)
                    return ProcessarRetornoConsultaEvento(retornoReinf, evtReinf);
            }

            return string.Empty;
        }

        #endregion

        #region Consulta Fechamentos

        /// <summary>
        /// Always returns a Reinf entity. When the code matches no record, it is a fresh, unfilled
        /// instance.
        /// </summary>
        public EFDReinf.Entidade.Reinf ConsultarFechamento(int codigo, Filtros filtros)
        {
            EFDReinf.Entidade.Reinf reinf = new EFDReinf.Entidade.Reinf();

            var tabReinf = new PesquisarReinf(_db).Pesquisar(codigo);
            if (tabReinf != null)
            {
                var emp = _db.TAB_Empresas.Where(e => e.Cod == tabReinf.CodEmpresas).Select(e => new
                {
                    e.CNPJ,
                    e.CPF,
                    TipoAmbienteReinf = e.TipoAmbienteReinf ?? 2,
                    e.TipoPessoa,
                    SenhaCertificado = e.SenhaCertificadoDigital
                }).FirstOrDefault();

                // PeriodoApuracao is read as yyyy-MM. Substring(0, 4) takes the year and
                // Substring(5) the month, and together they build the first day of that month as
                // 01/MM/yyyy.
                var dadosApuracao = ConversorHelper.Date(string.Format("{0}/{1}/{2}", "01", tabReinf.PeriodoApuracao.Substring(5), tabReinf.PeriodoApuracao.Substring(0, 4)));

                reinf.DataInicial = dadosApuracao;
                // The period is rebuilt from the parsed date, so the request always carries the
                // yyyy-MM form.
                reinf.Evento_periodoApuracao = dadosApuracao.ToString("yyyy-MM");
                reinf.Evento_tipoAmbiente = emp.TipoAmbienteReinf;

                reinf.Contribuinte_tipoInscricao = emp.TipoPessoa.GetValueOrDefault() ? 1 : 2;
                if (reinf.Contribuinte_tipoInscricao == 1)
                {
                    reinf.Contribuinte_nrInscricao = emp.CNPJ.Substring(0, 8);
                }
                else
                {
                    reinf.Contribuinte_nrInscricao = emp.CPF.ToString();
                }

                // The closing query is keyed by the stored event ID and the entry protocol number
                // returned when the closing was sent.
                ConsultaFechamentoPeriodo evtConsultaFechamento = new ConsultaFechamentoPeriodo();
                evtConsultaFechamento.ID = tabReinf.IDEvento;
                evtConsultaFechamento.NumeroProtocolo = tabReinf.NumeroProtocoloEntrada;
                reinf.evtConsultaFechamento = evtConsultaFechamento;

                ConsultarFechamento evt = new ConsultarFechamento();
                // Unlike ConsultarEvento, the matrix certificate is never used here, whatever the
                // company's setting.
                evt.EnviarEvento(reinf, CertificadoDigitalHelper.Retorna(tabReinf.CodEmpresas, emp.SenhaCertificado, usarCertificadoMatriz: false));

                // EnviarEvento reports its outcome through reinf.Motivo. When Motivo is empty,
                // nothing is stored and the entity is returned as is.
                if (!string.IsNullOrEmpty(reinf.Motivo))
                {
                    // A message containing "Erro:" is raised as a business-rule exception and
                    // nothing is stored. Any other message is saved through AtualizarRetorno.
                    if (reinf.Motivo.Contains("Erro:"))
                    {
                        throw new RegraDeNegocioException(reinf.Motivo);
                    }
                    else
                    {
                        // The second argument is the inverse of ManterRegistroRejeicao.
                        AtualizarRetorno(reinf, !filtros.ManterRegistroRejeicao);
                    }
                }
            }

            return reinf;
        }

        #endregion

        #region Metodos Auxiliares


        /// <summary>
        /// Checks run in order and the first failure throws a RegraDeNegocioException, usually
        /// tagged with the field to highlight. The message text is shown to the user.
        /// </summary>
        private void Validacoes(Filtros filtros)
        {
            if (filtros.CodEmpresas.Count == 0)
                throw new RegraDeNegocioException("Empresa não selecionada!", new AttributeValidation("CodEmpresas", TypeNotificator.Error));

            if (filtros.EmpresaContribuinte == 0)
                throw new RegraDeNegocioException("Empresa Contribuinte não encontrada!", new AttributeValidation("CodEmpresas", TypeNotificator.Error));

            // Only R9000 and R2055 may be run for several companies at once. Every other event
            // needs exactly one.
            if (filtros.Evento != "R9000" && filtros.Evento != "R2055" && filtros.CodEmpresas.Count != 1)
                throw new RegraDeNegocioException("Para este evento selecione apenas uma empresa!", new AttributeValidation("CodEmpresas", TypeNotificator.Error));

            // Sending events need a date range and a selection. R2055 requires selected clients,
            // and the others require selected notes.
            List<string> listaEventosEnvio = new List<string>() { "R2010", "R2020", "R2050", "R2055", "R4010", "R4020" };
            if(listaEventosEnvio.Contains(filtros.Evento))
            {
                if (filtros.DataInicial == null || filtros.DataInicial == DateTime.MinValue)
                    throw new RegraDeNegocioException("Data inicial não foi informada", new AttributeValidation("DataInicial", TypeNotificator.Error));

                if (filtros.DataFinal == null || filtros.DataFinal == DateTime.MinValue)
                    throw new RegraDeNegocioException("Data final não foi informada", new AttributeValidation("DataFinal", TypeNotificator.Error));

                if (!filtros.Evento.Equals("R2055"))
                {
                    if (filtros.CodigosNotas.Count == 0)
                    {
                        throw new RegraDeNegocioException("Não foi selecionado nenhum registro para sem enviado!");
                    }
                } else
                {
                    if (filtros.CodigosClientes.Count == 0)
                    {
                        throw new RegraDeNegocioException("Não foi selecionado nenhum registro para sem enviado!");
                    }
                }
            }

            // Closing events require MesAnoFechamentoAbertura as exactly 6 characters. Month and
            // year are checked only by length, not by value.
            List<string> listaFechamento = new List<string>() { "R2098", "R2099", "R4099" };
            if (listaFechamento.Contains(filtros.Evento))
            {
                if (string.IsNullOrWhiteSpace(filtros.MesAnoFechamentoAbertura))
                    throw new RegraDeNegocioException("Não foi selecionado o Mês e Ano para o registro selecionado!", new AttributeValidation("MesAnoFechamentoAbertura", TypeNotificator.Error));

                if (filtros.MesAnoFechamentoAbertura.ToString().Length != 6)
                    throw new RegraDeNegocioException("Mês e Ano estão incorretos!", new AttributeValidation("MesAnoFechamentoAbertura", TypeNotificator.Error));
            }

            // Contains("R4") rejects any event whose code includes R4, such as R4010, R4020 or
            // R4099, when version 2.0 is disabled in ConfGeral.
            if (_db.ConfGeral.UtilizarReinf2 == false && filtros.Evento.Contains( "R4"))
            {
                throw new RegraDeNegocioException("Registros selecionados somente para versão 2.0!", new AttributeValidation("TipoRegistro", TypeNotificator.Error));
            }
        }

        /// <summary>
        /// Builds "ID", then the inscription type, the inscription number right-padded with zeros
        /// to 14 characters, the date as yyyyMMdd, the current time as HHmmss and the sequence as 5
        /// digits. For type 1 with an 8-character CNPJ root and sequence 7, the result is 36
        /// characters ending in "00007". Two calls in the same second with the same sequence give
        /// the same ID.
        /// </summary>
        private string GeraID(int sequencialEvto, EFDReinf.Entidade.Reinf reinf)
        {
            string id = string.Format("ID{0}{1}{2}{3}{4}",
                reinf.Contribuinte_tipoInscricao.ToString(),
                reinf.Contribuinte_nrInscricao.PadRight(14, '0'),
                ConversorHelper.Date().ToString("yyyyMMdd"),
                System.DateTime.Now.ToString("HHmmss"),
                sequencialEvto.ToString("00000"));

            return id;
        }

        private string FormataTelefone(string fone)
        {
            // Delegates to TextoHelper.SomenteNumeros and applies no further formatting.
            return TextoHelper.SomenteNumeros(fone);
        }

        /// <summary>
        /// Returns the selected companies plus every company whose CodMatriz is one of them. Only
        /// one level of branches is added.
        /// </summary>
        private List<int> RetornaEmpresasMatrizFiliais(Filtros filtros)
        {
            // This is the same list object as filtros.CodEmpresas, so AddRange also grows the
            // caller's filter. A branch that was already selected appears twice.
            List<int> empresas = filtros.CodEmpresas;

            // A null CodMatriz is compared as 0. The query runs through ToList before AddRange
            // changes the list.
            empresas.AddRange(_db.TAB_Empresas.Where(emp => empresas.Contains(emp.CodMatriz ?? 0)).Select(emp => emp.Cod).ToList());


            return empresas;
        }

        #endregion
    }
}
