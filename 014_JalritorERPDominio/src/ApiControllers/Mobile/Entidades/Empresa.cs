/*
 * Plain record of a company's identity and address fields, a certificate held as a password string
 * plus raw bytes, and a list of blocked operation natures. It has no logic.
 * CertificadoDigitalBytes and NaturezasOperacoesBloqueadas stay null until assigned, and the
 * accented property name Endereço is used as the JSON key exactly as written.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    public class Empresa
    {
        public int Cod { get; set; }
        public int CodProdPrecoTipoMinimo { get; set; }
        public string Descricao { get; set; }
        public bool PossuiAcesso { get; set; }
        public string CNPJ { get; set; }
        public string IE { get; set; }
        public string Endereço { get; set; }
        public string Bairro { get; set; }
        public string Cidade { get; set; }
        public string UF { get; set; }
        public string CEP { get; set; }
        public string Telefone { get; set; }
        public string Email { get; set; }
        public string Numero { get; set; }
        public string EspeciePadraoTransportador { get; set; }
        public string SenhaCertificadoDigital { get; set; }
        public byte[] CertificadoDigitalBytes { get; set; }
        public int CodMatriz { get; set; }
        public int CodCidades { get; set; }
        public List<EmpresaNaturezasOperacoesBloqueadas> NaturezasOperacoesBloqueadas { get; set; }
    }
}
