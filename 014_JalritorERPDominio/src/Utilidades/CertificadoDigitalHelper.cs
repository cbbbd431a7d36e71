using System;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Web;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio
{
    /// <summary>
    /// Loads a company's digital certificate (A1, .pfx) from the client's certificate folder, where
    /// PathCliente names it (certi_{client}_{company}.pfx).
    /// </summary>
    public static class CertificadoDigitalHelper
    {
        /// <summary>
        /// The certificate of the company, opened with its password; null when the file is missing
        /// or the password does not open it. incluirChave keeps the private key usable for signing
        /// requests (client certificates of bank APIs, signed events). Unless
        /// ignorarVerificacaoDeValidade is set, an expired certificate is refused. With
        /// usarCertificadoMatriz the certificate (and password) of the company's head office is
        /// used, when it has one.
        /// </summary>
        public static X509Certificate2 Retorna(int codEmpresa, string senha, bool incluirChave = false, bool ignorarVerificacaoDeValidade = false, bool usarCertificadoMatriz = false)
        {
            int codigoCliente;
            using (var db = new DataBaseEntities())
            {
                codigoCliente = db.ConfGeral.CodigoCliente.GetValueOrDefault();
                if (usarCertificadoMatriz)
                {
                    var matriz = db.TAB_Empresas.Where(e => e.Cod == codEmpresa && e.CodMatriz != null)
                                                .Select(e => new { Cod = e.CodMatriz.Value }).FirstOrDefault();
                    if (matriz != null)
                    {
                        codEmpresa = matriz.Cod;
                        senha = db.TAB_Empresas.Where(e => e.Cod == codEmpresa).Select(e => e.SenhaCertificadoDigital).FirstOrDefault();
                    }
                }
            }

            string caminho = CaminhoFisico(new PathCliente(codigoCliente).CertificadoDigital(codEmpresa));

            return Retorna(caminho, senha, incluirChave, ignorarVerificacaoDeValidade);
        }

        /// <summary>
        /// The certificate in the file, as Retorna(codEmpresa, ...) opens it.
        /// </summary>
        public static X509Certificate2 Retorna(string caminho, string senha, bool incluirChave = false, bool ignorarVerificacaoDeValidade = false)
        {
            if (string.IsNullOrWhiteSpace(caminho) || !File.Exists(caminho))
                return null;

            X509Certificate2 certificado;
            try
            {
                var opcoes = incluirChave
                    ? X509KeyStorageFlags.MachineKeySet | X509KeyStorageFlags.PersistKeySet | X509KeyStorageFlags.Exportable
                    : X509KeyStorageFlags.DefaultKeySet;
                certificado = new X509Certificate2(File.ReadAllBytes(caminho), senha, opcoes);
            }
            catch (CryptographicException)
            {
                return null;
            }

            if (!ignorarVerificacaoDeValidade && certificado.NotAfter < DateTime.Now)
                throw new RegraDeNegocioException(string.Format("Certificado digital vencido em {0:dd/MM/yyyy}.", certificado.NotAfter));

            return certificado;
        }

        private static string CaminhoFisico(string caminho)
        {
            if (HttpContext.Current != null)
                return HttpContext.Current.Server.MapPath(caminho);

            // Outside a web request "~" is the application's folder.
            return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, caminho.TrimStart('~', '/', '\\'));
        }
    }
}
