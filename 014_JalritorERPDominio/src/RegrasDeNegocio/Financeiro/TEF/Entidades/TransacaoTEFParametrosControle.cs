/*
 * Groups the settings a TEF control needs: token, directory, company code and CNPJ, subacquirer
 * information, TEF type, receipt printer name and user code.
 */
using static Jalritor.TEF.Enumerados;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.Entidades
{
    public class TransacaoTEFParametrosControle
    {
        public string Token { get; set; }
        public string Diretorio { get; set; }
        public int CodEmpresa { get; set; }
        public string CNPJEmpresa { get; set; }
        public string InformacoesSubAdquirencia { get; set; }
        public TipoTEF TipoTEF { get; set; }
        public string NomeImpressoraCupom { get; set; }
        public int codUsuarios { get; set; }

        /// <summary>
        /// CodEmpresa and codUsuarios are not set here, so they stay 0 until a caller assigns them;
        /// the other properties take the arguments as passed, without checks.
        /// </summary>
        public TransacaoTEFParametrosControle(string token, string nomeImpressora, TipoTEF tipoTEF, string informacoesSubAdquirencia, string cnpjEmpresa, string nomeImpressoraCupom)
        {
            this.Token = token;
            this.Diretorio = nomeImpressora;
            this.TipoTEF = tipoTEF;
            this.InformacoesSubAdquirencia = informacoesSubAdquirencia;
            this.CNPJEmpresa = cnpjEmpresa;
            this.NomeImpressoraCupom = nomeImpressoraCupom;
        }
    }
}
