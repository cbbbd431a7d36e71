// Stand-in for the Finnet EDI exchange service: answers the SOAP operations that 018's Finnet Transfer sends
// (EnviarArquivos, ListarArquivos, ReceberArquivos, ConfirmarArquivos) on 127.0.0.1, keeping each mailbox
// (caixa_postal) as a folder below the data folder. Files put in a mailbox's folder (as a bank would) wait to be
// received; a file sent lies in its enviados/ folder; a confirmed one moves to baixados/ and is no longer listed.
// Usage: dotnet Finnet.dll --port 8095 --data ./finnet --user USER --password PASSWORD
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Xml;

namespace FinnetStandIn
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            const string uso = "usage: Finnet --user USER --password PASSWORD [--port N] [--data DIR]";
            int port = 8095;
            string data = "finnet", usuario = null, senha = null;
            for (int i = 0; i < args.Length; i++)
            {
                switch (args[i])
                {
                    case "--port": port = int.Parse(args[++i]); break;
                    case "--data": data = args[++i]; break;
                    case "--user": usuario = args[++i]; break;
                    case "--password": senha = args[++i]; break;
                    default: Console.Error.WriteLine(uso); return 2;
                }
            }
            if (usuario == null || senha == null)
            {
                Console.Error.WriteLine(uso);
                return 2;
            }
            var servico = new Servico(Path.GetFullPath(data), usuario, senha);
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            Console.WriteLine("Finnet stand-in listening on http://127.0.0.1:" + port + "/ mailboxes in " + servico.Pasta);
            Console.Out.Flush();
            while (true)
            {
                HttpListenerContext contexto = listener.GetContext();
                string resposta;
                using (var leitor = new StreamReader(contexto.Request.InputStream, Encoding.UTF8))
                    resposta = servico.Atender(leitor.ReadToEnd());
                byte[] corpo = Encoding.UTF8.GetBytes(resposta);
                contexto.Response.ContentType = "text/xml; charset=utf-8";
                contexto.Response.ContentLength64 = corpo.Length;
                contexto.Response.OutputStream.Write(corpo, 0, corpo.Length);
                contexto.Response.Close();
            }
        }
    }

    /// <summary>The four operations over the mailboxes' folders; each answer's text is put in its return element.</summary>
    public class Servico
    {
        public string Pasta { get; }
        readonly string usuario, senha;

        public Servico(string pasta, string usuario, string senha)
        {
            Pasta = pasta;
            this.usuario = usuario;
            this.senha = senha;
            Directory.CreateDirectory(pasta);
        }

        public string Atender(string envelope)
        {
            var xml = new XmlDocument();
            try { xml.LoadXml(envelope); }
            catch (XmlException) { return Resposta("Requisicao", "Requisicao invalida."); }
            XmlElement pedido = xml.DocumentElement?["Body", "http://schemas.xmlsoap.org/soap/envelope/"]?.ChildNodes.OfType<XmlElement>().FirstOrDefault();
            string operacao = pedido?.LocalName.Replace("webservice.", "") ?? "";
            string Campo(string nome) => pedido?[nome]?.InnerText ?? "";

            if (Campo("usuario") != usuario || Campo("senha") != senha)
                return Resposta(operacao, "Falha na autenticacao do usuario.");
            string caixa = Campo("caixa_postal");
            if (caixa.Length == 0 || caixa.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 || caixa.StartsWith("."))
                return Resposta(operacao, "Caixa postal invalida.");
            string pastaCaixa = Path.Combine(Pasta, caixa);
            string nome = Path.GetFileName(Campo("filename"));

            switch (operacao)
            {
                case "EnviarArquivos":
                    byte[] conteudo;
                    try { conteudo = Convert.FromBase64String(Campo("conteudo")); }
                    catch (FormatException) { return Resposta(operacao, "Conteudo invalido."); }
                    if (nome.Length == 0)
                        return Resposta(operacao, "Nome do arquivo nao informado.");
                    if (!string.Equals(Convert.ToHexString(MD5.HashData(conteudo)), Campo("hash"), StringComparison.OrdinalIgnoreCase))
                        return Resposta(operacao, "Hash do arquivo nao confere.");
                    Directory.CreateDirectory(Path.Combine(pastaCaixa, "enviados"));
                    File.WriteAllBytes(Path.Combine(pastaCaixa, "enviados", nome), conteudo);
                    return Resposta(operacao, "Arquivo " + nome + " recebido. Executado com sucesso.");

                case "ListarArquivos":
                    return Resposta(operacao, string.Join("\n", Aguardando(pastaCaixa).Select(Path.GetFileName)));

                case "ReceberArquivos":
                    string arquivo = Aguardando(pastaCaixa).FirstOrDefault(a => Path.GetFileName(a) == nome);
                    return arquivo == null ? Resposta(operacao, null, "Arquivo " + nome + " nao encontrado.")
                        : Resposta(operacao, Convert.ToBase64String(File.ReadAllBytes(arquivo)));

                case "ConfirmarArquivos":
                    // The confirmation names the file as the caller saved it: dots for its underscores, the extension in lower case.
                    string confirmado = Aguardando(pastaCaixa).FirstOrDefault(a => string.Equals(Path.GetFileName(a).Replace("_", "."), nome, StringComparison.OrdinalIgnoreCase));
                    if (confirmado == null)
                        return Resposta(operacao, "Arquivo " + nome + " nao encontrado.");
                    Directory.CreateDirectory(Path.Combine(pastaCaixa, "baixados"));
                    File.Move(confirmado, Path.Combine(pastaCaixa, "baixados", Path.GetFileName(confirmado)), true);
                    return Resposta(operacao, "Arquivo " + nome + " baixado com sucesso.");

                default:
                    return Resposta(operacao, "Operacao desconhecida.");
            }
        }

        static string[] Aguardando(string pastaCaixa)
        {
            return Directory.Exists(pastaCaixa) ? Directory.GetFiles(pastaCaixa).OrderBy(a => a, StringComparer.Ordinal).ToArray() : new string[0];
        }

        static string Resposta(string operacao, string retorno, string mensagem = null)
        {
            var xml = new XmlDocument();
            var envelope = xml.AppendChild(xml.CreateElement("soap", "Envelope", "http://schemas.xmlsoap.org/soap/envelope/"));
            var corpo = envelope.AppendChild(xml.CreateElement("soap", "Body", "http://schemas.xmlsoap.org/soap/envelope/"));
            var resposta = corpo.AppendChild(xml.CreateElement("ns", "webservice." + operacao + "Response", "urn:fml.webservice-edi.finnet.com.br"));
            if (retorno != null)
                resposta.AppendChild(xml.CreateElement("return")).InnerText = retorno;
            if (mensagem != null)
                resposta.AppendChild(xml.CreateElement("mensagem")).InnerText = mensagem;
            return xml.OuterXml;
        }
    }
}
