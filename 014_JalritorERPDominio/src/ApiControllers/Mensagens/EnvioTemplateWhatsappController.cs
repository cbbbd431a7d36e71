/*
 * Sends a WhatsApp message built from a stored template, optionally attaching a PDF supplied as
 * hex text. The POST handler validates the request for the WhatsApp integration and opens a
 * database context with auditing. It then decodes the attachment into bytes, loads the template by
 * CodTemplatesMensagens and hands everything to EnvioMensagem, whose provider settings come from
 * the template. Any exception becomes a 400 response with its message; success returns 200.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Web.Http;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.ApiControllers.Mensagens
{
    [RoutePrefix("api/mensagens/whatsapp")]
    public class EnvioTemplateWhatsappController : ApiController
    {
        /// <summary>
        /// Created fresh on each POST and shared with PesquisarTemplate and EnvioMensagem.
        /// </summary>
        private DataBaseEntities _db;

        [HttpPost]
        [Route("mensagem")]
        public IHttpActionResult EnviarMensagemTemplateWhatsapp([FromBody] ParametrosEnvioMensagemm json)
        {
            try
            {

                ValidaRequisicaoApi requisicaoApi = new ValidaRequisicaoApi();
                requisicaoApi.Validar(this.Request, TipoAPI.Integracao_Whatsapp);

                _db = new DataBaseEntities(true);
                _db.Auditoria = new ContextAuditoria(new Conn(true, true).StrSQL);

                List<byte> bytes = new List<byte>();
                bool possuiArquivo = !String.IsNullOrWhiteSpace(json.Arquivo);
                if (possuiArquivo)
                {
                    // Every "0x" is removed, not only a leading one, and the rest is read two
                    // characters at a time: "0x0AFF" becomes "0AFF" and then the bytes 0x0A and
                    // 0xFF. An odd length makes Substring throw on the last pair, and a non-hex
                    // pair makes Convert.ToByte throw; both end as a 400.
                    json.Arquivo = json.Arquivo.Replace("0x", "");

                    // Iterar a cada 2 caracteres
                    for (int i = 0; i < json.Arquivo.Length; i += 2)
                    {
                        // Extrai 2 caracteres hexadecimais
                        string hex = json.Arquivo.Substring(i, 2);

                        // Converte de hexadecimal para byte
                        byte b = Convert.ToByte(hex, 16);

                        // Adiciona o byte à lista
                        bytes.Add(b);
                    }
                }

                // Without an attachment this is an empty array, and EnviarDocumento below is
                // false.
                byte[] buffer = bytes.ToArray();

                // The template's name and body come from the database, not from the request.
                var template = new PesquisarTemplate(_db).Pesquisar(json.CodTemplatesMensagens);

                // Provider settings use the template's CodConfiguradorProvedores, while the
                // request's own value is passed separately inside the WhatsApp configuration
                // below.
                var envioMensagem = new ERP.Dominio.RegrasDeNegocio.EnvioMensagem.EnvioMensagem(Util.TipoProvedor.Whatsapp, new RegrasDeNegocio.EnvioMensagem.Provedores.Entidades.ConfiguracoesEnvioMensagem(template.CodConfiguradorProvedores), _db);

                // Only the values of Componentes are sent and its keys are dropped; a null
                // Componentes throws and is returned as a 400. Any attachment is always labelled
                // application/pdf and named "Arquivo".
                envioMensagem.EnviarMensagem(new Jalritor.Integracoes.Mensagens.Entidades.ParametrosEnvioMensagem()
                {
                    Whatsapp = new Jalritor.Integracoes.Mensagens.Whatsapp.Entidades.ConfiguracoesWhatsapp()
                    {
                        EnviarDocumento = possuiArquivo,
                        MIMEType = "application/pdf",
                        Arquivo = buffer,
                        ComponentesTemplate = json.Componentes.Values.ToList(),
                        NomeTemplate = template.Nome,
                        NomeArquivo = "Arquivo",
                        CodConfiguradorProvedores = json.CodConfiguradorProvedores,
                        CodTemplatesMensagens = json.CodTemplatesMensagens
                    },
                    CodClientes = json.CodClientes,
                    CodFuncionarios = json.CodFuncionarios,
                    CodTelefones = json.CodTelefones,
                    CodUsuarios = json.CodUsuarios,
                    OrigemContato = json.OrigemContato,
                    ConteudoMensagem = template.Corpo,
                    TelefoneDestinatario = json.TelefoneDestinatario
                });
            }
            catch (RegraDeNegocioException rex)
            {
                return BadRequest(rex.Message);
            }
            catch (Exception ex)
            {
                return BadRequest(ex.Message);
            }

            // Reached only when sending raised no exception.
            return Ok("Teste");
        }

        /// <summary>
        /// Request body bound from JSON; Arquivo holds the attachment as hex text, optionally with
        /// "0x" markers.
        /// </summary>
        public class ParametrosEnvioMensagemm
        {
            public Dictionary<string, string> Componentes { get; set; }
            public string Arquivo { get; set; }
            public string TelefoneDestinatario { get; set; }
            public int CodConfiguradorProvedores { get; set; }
            public int CodTemplatesMensagens { get; set; }
            public int? CodTelefones { get; set; }
            public int? CodClientes { get; set; }
            public int? CodFuncionarios { get; set; }
            public int? CodUsuarios { get; set; }
            public Util.OrigemContato? OrigemContato { get; set; }
        }
    }
}
