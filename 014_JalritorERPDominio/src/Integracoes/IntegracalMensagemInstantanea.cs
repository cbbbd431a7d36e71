/*
 * Builds SMS texts from configured templates and sends them through an instant-messaging provider.
 * MontaMensagemNota and MontaMensagemRomaneio replace bracketed tags with values from a Nota or a
 * Romaneio, using TrocarTag. RetornaTelefonesCliente reads a client's SMS-enabled mobile numbers
 * through the shared db context. EnviarSMS builds the provider settings once and sends the same
 * text to each number. The Nota and Romaneio classes at the end hold the values that fill the
 * tags.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Evvavex.Util;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.Integracoes
{
    namespace MensagemInstantanea
    {
        public class Integracao
        {
            /// <summary>
            /// Context shared with the caller when one is given to the constructor;
            /// RetornaTelefonesCliente queries it.
            /// </summary>
            DataBaseEntities db;

            public Integracao(DataBaseEntities db = null)
            {
                if (db == null)
                    this.db = new Jalritor.ERP.Dominio.Repositorio.DataBaseEntities();
                else
                    this.db = db;
            }

            #region Montagem de Mensagens
            /// <summary>
            /// Monta a mensagem baseada no modelo da tag
            /// </summary>
            private string MontaMensagemNota(Entidades.Nota nota, string configuracaoTexto)
            {
                // Strings are immutable, so each TrocarTag call rebinds this local and the
                // caller's template is left unchanged.
                string modeloDaConfiguracao = configuracaoTexto;

                // A null value (for example, no client name) deletes the tag, because
                // String.Replace treats a null replacement as empty.
                TrocarTag(ref modeloDaConfiguracao, "[cli_Descricao]", nota.Cliente);
                TrocarTag(ref modeloDaConfiguracao, "[emp_Descricao]", nota.Empresa);
                TrocarTag(ref modeloDaConfiguracao, "[nat_Descricao]", nota.Natureza);
                // Monetary and quantity values go through FormatHelper.Valor with arguments 2 and
                // 2. The quantity is first turned into a string with the current culture.
                TrocarTag(ref modeloDaConfiguracao, "[nt_ValorTotal]", FormatHelper.Valor(nota.ValorTotal, 2, 2));
                TrocarTag(ref modeloDaConfiguracao, "[nt_QuantidadeTotal]", FormatHelper.Valor(nota.QuantidadeTotalItens.ToString(), 2, 2));
                TrocarTag(ref modeloDaConfiguracao, "[nt_Numero]", nota.Numero.ToString());
                TrocarTag(ref modeloDaConfiguracao, "[nt_Placa]", nota.Placa);
                // Only day, month and a two-digit year are written, with no time, even though the
                // tag name mentions time.
                TrocarTag(ref modeloDaConfiguracao, "[nt_DataHoraEmissao]", nota.Emissao.ToString("dd/MM/yy"));
                
                return modeloDaConfiguracao;
            }

            /// <summary>
            /// Monta a mensagem baseada no modelo da tag
            /// </summary>
            private string MontaMensagemRomaneio(Entidades.Romaneio romaneio, string configuracaoTexto)
            {
                string modeloDaConfiguracao = configuracaoTexto;

                TrocarTag(ref modeloDaConfiguracao, "[rom_Tipo]", romaneio.Tipo);
                TrocarTag(ref modeloDaConfiguracao, "[emp_Descricao]", romaneio.Empresa);
                TrocarTag(ref modeloDaConfiguracao, "[rom_Numero]", romaneio.Numero.ToString());
                TrocarTag(ref modeloDaConfiguracao, "[rom_Safra]", romaneio.Safra.ToString());
                // DateTime.MinValue stands for an unset date and yields an empty string; otherwise
                // the date is written as day/month/two-digit year with 24-hour hours and minutes.
                TrocarTag(ref modeloDaConfiguracao, "[rom_DataHoraEntrada]", romaneio.DataEntrada == DateTime.MinValue ? string.Empty : romaneio.DataEntrada.ToString("dd/MM/yy HH:mm"));
                TrocarTag(ref modeloDaConfiguracao, "[rom_DataHoraSaida]", romaneio.DataSaida == DateTime.MinValue ? string.Empty : romaneio.DataSaida.ToString("dd/MM/yy HH:mm"));
                TrocarTag(ref modeloDaConfiguracao, "[rom_Placa]", romaneio.Placa);
                TrocarTag(ref modeloDaConfiguracao, "[rom_PlacaAdicional1]", romaneio.PlacaAdicional1);
                TrocarTag(ref modeloDaConfiguracao, "[rom_PlacaAdicional2]", romaneio.PlacaAdicional2);
                TrocarTag(ref modeloDaConfiguracao, "[cli_Descricao]", romaneio.Cliente);
                TrocarTag(ref modeloDaConfiguracao, "[rom_NFP]", romaneio.NFP);
                TrocarTag(ref modeloDaConfiguracao, "[prod_Descricao]", romaneio.Produto);
                TrocarTag(ref modeloDaConfiguracao, "[rom_PercentualUmidade]", FormatHelper.Valor(romaneio.PercentualUmidade, 2, 2));
                // Weights are ints printed with plain ToString, unlike the percentages, which use
                // FormatHelper.
                TrocarTag(ref modeloDaConfiguracao, "[rom_UmidadeKG]", romaneio.PesoUmidade.ToString());
                TrocarTag(ref modeloDaConfiguracao, "[rom_PercentualImpureza]", FormatHelper.Valor(romaneio.PercentualImpureza, 2, 2));
                TrocarTag(ref modeloDaConfiguracao, "[rom_ImpurezaKG]", romaneio.PesoImpureza.ToString());
                TrocarTag(ref modeloDaConfiguracao, "[rom_PesoCheio]", romaneio.PesoCheio.ToString());
                TrocarTag(ref modeloDaConfiguracao, "[rom_PesoVazio]", romaneio.PesoVazio.ToString());
                TrocarTag(ref modeloDaConfiguracao, "[rom_PesoBruto]", romaneio.PesoBruto.ToString());
                TrocarTag(ref modeloDaConfiguracao, "[rom_PesoLiquido]", romaneio.PesoLiquido.ToString());

                return modeloDaConfiguracao;
            }
            #endregion Montagem de Mensagens


            #region Rotinas compartilhadas

            /// <summary>
            /// Replaces every occurrence, with ordinal, case-sensitive matching. A null text throws
            /// NullReferenceException.
            /// </summary>
            private void TrocarTag(ref string texto, string tag, string valor)
            {
                texto = texto.Replace(tag, valor);
            }


            /// <summary>
            /// Retorna os telefones prontos para o envio do sms, ou seja: celulares (tipo 3) e marcados como EnviarSMS.
            /// </summary>
            private List<string> RetornaTelefonesCliente(int codClientes)
            {
                // Matches phones whose CodCadastro equals the given code, whose type code is 3 and
                // whose Tabela is "TAB_Clientes", with EnviarSMS true. A null EnviarSMS counts as
                // false. The stored Descricao is returned as the number, and the query runs at
                // ToList.
                return db.TAB_Telefones.Where(tel => tel.CodCadastro == codClientes && tel.CodTelefonesTipos == 3 && tel.Tabela.Equals("TAB_Clientes") && (tel.EnviarSMS ?? false) == true).Select(tel => tel.Descricao).ToList();
            }

            #endregion Rotinas compartilhadas

            #region Envio de Mensagem
            /// <summary>
            /// Envia a mensagem para cada um dos números de telefone recebidos
            /// </summary>
            private void EnviarSMS(List<string> telefones, string texto, RegrasDeNegocio.EnvioMensagem.ConfiguracoesEnvioMensagem.Entidades.MV_ConfiguracaoEnvioMensagemProvedores mvConfiguracaoEnvioMensagemProvedores)
            {
                Jalritor.Integracoes.MensagemInstantanea.Entidades.Configuracao provedor = new Jalritor.Integracoes.MensagemInstantanea.Entidades.Configuracao();

                // Any failure while mapping the settings or sending is rethrown as a
                // RegraDeNegocioException carrying only the original message. Numbers already sent
                // stay sent, and the remaining numbers are skipped.
                try
                {
                    // The stored ambiente setting is resolved to an integer id against
                    // TipoAmbienteProvedor, then converted to the integration's TipoDeAmbiente.
                    // The provider setting goes through the same two steps a few lines below.
                    provedor.Ambiente = EnumHelper.RetornaEnum<Jalritor.Integracoes.MensagemInstantanea.Enumerados.TipoDeAmbiente>(EnumHelper.RetornaIdDoEnumeradoInt(mvConfiguracaoEnvioMensagemProvedores.TipoAmbiente, typeof(TipoAmbienteProvedor)));

                    provedor.Usuario = mvConfiguracaoEnvioMensagemProvedores.Usuario;

                    provedor.Provedor = EnumHelper.RetornaEnum<Jalritor.Integracoes.MensagemInstantanea.Enumerados.TipoDeProvedor>(EnumHelper.RetornaIdDoEnumeradoInt(mvConfiguracaoEnvioMensagemProvedores.TipoProvedor, typeof(Jalritor.Util.TipoProvedor)));

                    provedor.Senha = mvConfiguracaoEnvioMensagemProvedores.Senha;
                    provedor.EnviarSMSLongo = mvConfiguracaoEnvioMensagemProvedores.HabilitarEnvioSMSLongo;
                    provedor.Token = mvConfiguracaoEnvioMensagemProvedores.Token;

                    Jalritor.Integracoes.MensagemInstantanea.Entidades.Mensagem mensagem;
                    // One messaging client, built from these settings, is reused for every number
                    // in the list.
                    Jalritor.Integracoes.MensagemInstantanea.MensagemInstantanea mensagemInstantanea = new Jalritor.Integracoes.MensagemInstantanea.MensagemInstantanea(provedor);

                    foreach (string telefone in telefones)
                    {
                        // A new Mensagem is created for each number, so each send gets its own
                        // message object carrying the same text.
                        mensagem = new Jalritor.Integracoes.MensagemInstantanea.Entidades.Mensagem();
                        mensagem.Telefone = telefone;
                        mensagem.Texto = texto;

                        mensagemInstantanea.EnviarSMS(mensagem);
                    }
                }
                catch (Exception e)
                {
                    throw new RegraDeNegocioException(string.Format("Ocorreu um erro no envio do SMS. {0}", e.Message));
                }
            }
            #endregion Envio de Mensagem

        }
    }

    namespace MensagemInstantanea.Entidades
    {
        /// <summary>
        /// Values for a fiscal note. MontaMensagemNota reads Cliente, Empresa, Natureza,
        /// ValorTotal, QuantidadeTotalItens, Numero, Placa and Emissao.
        /// </summary>
        public class Nota
        {
            public int Numero { get; set; }
            public string Empresa { get; set; }
            public string Cliente { get; set; }
            public string Natureza { get; set; }
            public DateTime Emissao { get; set; }
            public decimal QuantidadeTotalItens { get; set; }
            public decimal ValorTotal { get; set; }
            public string Placa { get; set; }
            public bool NaturezaEnviaSMS { get; set; }
            public bool NaturezaEmiteNota { get; set; }
            public int CodClientes { get; set; }
            public int TipoAmbienteNFe { get; set; }
            public int CodEmpresas { get; set; }    

        }

        /// <summary>
        /// Values for a weighing ticket. Leaving DataEntrada or DataSaida at its default empties
        /// the matching tag in MontaMensagemRomaneio.
        /// </summary>
        public class Romaneio
        {
            public string Tipo { get; set; }
            public string Empresa { get; set; }
            public string Cliente { get; set; }
            public int CodClientes { get; set; }
            public string Produto { get; set; }
            public int Numero { get; set; }               
            public int Safra { get; set; }
            public DateTime DataEntrada { get; set; }
            public DateTime DataSaida { get; set; }
            public string Placa { get; set; }
            public string PlacaAdicional1 { get; set; }
            public string PlacaAdicional2 { get; set; }
            public string NFP { get; set; }
            public decimal PercentualUmidade { get; set; }
            public decimal PercentualImpureza { get; set; }
            public int PesoUmidade { get; set; }
            public int PesoVazio { get; set; }
            public int PesoImpureza { get; set; }
            public int PesoCheio { get; set; }
            public int PesoBruto { get; set; }
            public int PesoLiquido { get; set; }
            public bool NaturezaEnviaSMS { get; set; }
            public int CodEmpresas { get; set; }
        }
    }

}
