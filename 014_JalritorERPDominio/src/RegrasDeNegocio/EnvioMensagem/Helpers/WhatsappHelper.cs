/*
 * Reads Whatsapp provider settings from TAB_ConfiguradorProvedores and turns them into the objects
 * the messaging integration needs: the connection data for the Whatsapp API, or a ready-to-send
 * default reply. It also builds unique file names. All queries use one DataBaseEntities context,
 * either the one passed in or a new one, and read it without tracking.
 */
using Evvavex.Util;
using System;
using System.Linq;
using System.Web;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.Integracoes.Mensagens.Entidades;
using Jalritor.Integracoes.Mensagens.Whatsapp.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Helpers
{
    public class WhatsappHelper
    {
        private readonly DataBaseEntities _db;

        /// <summary>
        /// When db is null a new context is created, so callers that need the same context as their
        /// other work must pass it in.
        /// </summary>
        public WhatsappHelper(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// Looks up the provider by code and requires its type to be Whatsapp, then copies its
        /// credentials and identifiers into ParametrosWhatsapp. It throws RegraDeNegocioException
        /// instead of returning null.
        /// </summary>
        public ParametrosWhatsapp MontaParametrosIntegracao(int codProvedores)
        {
            var parametros = _db.TAB_ConfiguradorProvedores
                            .AsNoTracking()
                            .AsQueryable()
                            .Where(provedor => provedor.Cod == codProvedores && provedor.TipoProvedor == TipoProvedor.Whatsapp)
                            .Select(provedor => new ParametrosWhatsapp
                            {
                                AccessToken = provedor.AccessToken,
                                WhatsAppBusinessAccountId = provedor.WhatsappBusinessId,
                                WhatsAppBusinessId = provedor.WhatsappBusinessId,
                                WhatsAppBusinessPhoneNumberId = provedor.PhoneNumberId,
                                IdAplicativo = provedor.IdAplicativo
                            })
                           .FirstOrDefault();

            // A null here also covers a row that exists with this code but has a different
            // TipoProvedor.
            if (parametros == null)
                throw new RegraDeNegocioException("Provedor Whatsapp não encontrado para integração.");

            return parametros;
        }

        /// <summary>
        /// Builds a message carrying the provider's configured default reply. Unlike
        /// MontaParametrosIntegracao it does not check TipoProvedor. It returns null both when no
        /// row has this code and when the row's RespostaPadrao is null, so callers must handle
        /// null.
        /// </summary>
        public ParametrosEnvioMensagem MontaParametrosRespostaPadrao(int codConfiguradorProvedores, string telefoneDestinatario, int? codProvedoresContatos)
        {
            var respostaPadrao = _db.TAB_ConfiguradorProvedores
            .AsNoTracking()
            .Where(c => c.Cod == codConfiguradorProvedores)
            .Select(c => c.RespostaPadrao)
            .FirstOrDefault();

            if (respostaPadrao == null)
            {
                return null;
            }

            // OrigemContato is set to Avulso and only the provider code is filled in the Whatsapp
            // settings. The phone number is passed through SomenteNumeros before it is used.
            return new ParametrosEnvioMensagem
            {
                ConteudoMensagem = respostaPadrao,
                TelefoneDestinatario = telefoneDestinatario.SomenteNumeros(),
                TipoProvedor = TipoProvedor.Whatsapp,
                OrigemContato = OrigemContato.Avulso,
                CodProvedoresContatos = codProvedoresContatos,
                Whatsapp = new ConfiguracoesWhatsapp
                {
                    CodConfiguradorProvedores = codConfiguradorProvedores,
                }
            };
        }

        /// <summary>
        /// The result is a new GUID, the current local time as day-month-year_hour-minute-second on
        /// a 12-hour clock, and the cleaned phone, joined by underscores. A null telefone throws.
        /// </summary>
        public string RetornaNomeArquivo(string nomeTemplate, string telefone)
        {
            var id = Guid.NewGuid().ToString();
            var dataHoraAtual = DateTime.Now.ToString("dd-MM-yyyy_hh-mm-ss");

            // Spaces become hyphens and parentheses are dropped, so "(11) 9999-0000" becomes
            // "(11)-9999-0000", then "11-9999-0000".
            telefone = telefone.Replace(" ", "-").Replace("(", "").Replace(")", "");

            return id + "_" + dataHoraAtual + "_" + telefone;
        }
    }
}
