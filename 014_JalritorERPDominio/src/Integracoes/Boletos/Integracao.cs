/*
 * Builds the connection settings for one bank's boleto service and uses them to start that bank's
 * API call. CarregaConfiguracao reads a single TAB_Bancos row, copies it into a Configuracao,
 * chooses the test or live environment from the session's client, and attaches a client
 * certificate for certain banks. VerificaStatusBoletos loads that configuration first, then picks
 * a per-bank class by bank number. Both methods share the database context and company code fixed
 * in the constructor.
 */
using Evvavex.Cryptography.X509Certificates;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.Bancos;
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.FinanceiroDRE;

namespace Jalritor.ERP.Dominio.Integracoes.Boletos
{
    public class Integracao
    {
        /// <summary>
        /// Used for every query here; either shared with the caller or owned by this instance.
        /// </summary>
        private DataBaseEntities _db;
        /// <summary>
        /// Company whose stored certificate and password are loaded for Itaú and BTG.
        /// </summary>
        private int _codEmpresas;

        /// <summary>
        /// Passing an existing context lets the caller share one unit of work; omitting it creates
        /// a new one.
        /// </summary>
        public Integracao(int codEmpresas, DataBaseEntities db = null)
        {
            if (db == null) _db = new DataBaseEntities();
            else _db = db;
            _codEmpresas = codEmpresas;
        }

        /// <summary>
        /// Any error from loading the configuration surfaces before a bank class is built.
        /// </summary>
        public void VerificaStatusBoletos(int codBancos)
        {
            Configuracao boleto = CarregaConfiguracao(codBancos);

            switch (boleto.Banco)
            {
                case BancoHelper.NumeroBanco.BCODOBRASIL:
                    // For this bank and Banrisul, only an access token is requested here.
                    new Jalritor.Integracoes.Bancos.BB.Login(boleto).SolicitarTokenAcesso();
                    break;

                case BancoHelper.NumeroBanco.SulCredi:
                    new Jalritor.Integracoes.Bancos.Credisis.Boleto(boleto).VerificarStatusBoletos();
                    break;

                case BancoHelper.NumeroBanco.BCODOESTADODORS:
                    new Jalritor.Integracoes.Bancos.Banrisul.Login(boleto).SolicitarAccessToken();
                    break;

                // These six banks share one generic class, which generates a transaction key.
                case BancoHelper.NumeroBanco.CAIXAECONOMICAFEDERAL:
                case BancoHelper.NumeroBanco.ITAUUNIBANCO:
                case BancoHelper.NumeroBanco.BANCOBTGPACTUAL:
                case BancoHelper.NumeroBanco.CrediSystem:
                case BancoHelper.NumeroBanco.BANCOINTER:
                case BancoHelper.NumeroBanco.SicrediClassica:
                    new Jalritor.Integracoes.Bancos.Bancos(boleto).GerarChaveTransacao();
                    break;

                // Banks not listed, including a row whose null NumeroBanco maps to 0, end here.
                default:
                    throw new RegraDeNegocioException("Serviço indisponível para este banco.");
            }
        }

        public Configuracao CarregaConfiguracao(int codBancos)
        {
            Configuracao boleto = new Configuracao();
            // The result is dynamic because it is an anonymous projection. When
            // CobrancaUsaCamposGenericos is true, the version and agreement come from the generic
            // Cobranca columns; otherwise Sicredi's version and Credisis's agreement are used. A
            // null version becomes 0.
            dynamic retorno = _db.TAB_Bancos.Where(bc => bc.Cod == codBancos).Select(bc => new
            {
                Cod = bc.Cod,
                Numero = bc.NumeroBanco ?? 0,
                URLAPIOAuth = bc.URLAPIOAuth,
                URLAPIBoletos = bc.URLAPIBoletos,
                TokenBasic = bc.TokenBasic,
                Login = bc.LoginAPI,
                Senha = bc.SenhaAPI,
                DeveloperApplicationKey = bc.DeveloperApplicationKey,
                VersaoAPI = (bc.CobrancaUsaCamposGenericos == true ? bc.CobrancaVersaoAPI : bc.SicrediVersaoAPI) ?? 0,
                Convenio = (bc.CobrancaUsaCamposGenericos == true ? bc.CobrancaConvenio : bc.CredisisConvenio),
                CodigoBeneficiario = bc.CodigoBeneficiario
            }).FirstOrDefault();

            // No row matches codBancos.
            if (retorno == null) throw new RegraDeNegocioException("Configuração não encontrada para o banco em questão.");

            boleto.Banco = BancoHelper.PegaCodigoBancoEnumerado(retorno.Numero);
            // The fixed client code selects Homologacao; every other client uses Producao.
            boleto.Ambiente = (_db.SessionUser.CodigoCliente == (int)EnumCodigoClienteFixo.EmpresaJalvoTro ? Ambiente.Homologacao : Ambiente.Producao);
            boleto.URLAPIOAuth = retorno.URLAPIOAuth;
            boleto.URLAPIBoletos = retorno.URLAPIBoletos;
            boleto.TokenBasic = retorno.TokenBasic;
            boleto.Login = retorno.Login;
            boleto.Senha = retorno.Senha;
            boleto.DeveloperApplicationKey = retorno.DeveloperApplicationKey;
            boleto.VersaoAPISicredi = EnumHelper.RetornaEnum<VersaoAPISicredi>(retorno.VersaoAPI);
            // The agreement value is converted to an int before it is stored.
            boleto.Convenio = Evvavex.Util.ConversorHelper.Int(retorno.Convenio);
            boleto.CodigoBeneficiario = retorno.CodigoBeneficiario;

            // Itaú and BTG authenticate with the company's certificate, opened with the password
            // stored on TAB_Empresas.
            if (boleto.Banco == BancoHelper.NumeroBanco.ITAUUNIBANCO || boleto.Banco == BancoHelper.NumeroBanco.BANCOBTGPACTUAL)
            {
                string SenhaCertificadoDigital = _db.TAB_Empresas.Where(emp => emp.Cod == _codEmpresas).Select(emp => emp.SenhaCertificadoDigital).FirstOrDefault();
                boleto.Certificado = CertificadoDigitalHelper.Retorna(_codEmpresas, SenhaCertificadoDigital, true, false);
            }
            if (boleto.Banco == BancoHelper.NumeroBanco.BANCOINTER)
            {
                // Banco Inter uses a certificate stored for the bank itself; the first active one
                // is taken.
                byte[] certificado = _db.TAB_BancosCertificados.Where(bc => bc.CodBancos == codBancos && bc.Ativo == true)
                    .Select(bc => bc.CertificadoDigital).FirstOrDefault();
                if (certificado == null)
                    throw new RegraDeNegocioException($"Certificado digital não encontrado para o banco {boleto.Banco}.");

                X509Certificate2 cert = new Evvavex.Cryptography.X509Certificates.X509Certificate().CarregaCertificado(certificado);
                // A load that returns no certificate raises the same message as missing bytes.
                if (cert == null)
                    throw new RegraDeNegocioException($"Certificado digital não encontrado para o banco {boleto.Banco}.");
                boleto.Certificado = cert;
            }

            return boleto;
        }
    }
}
