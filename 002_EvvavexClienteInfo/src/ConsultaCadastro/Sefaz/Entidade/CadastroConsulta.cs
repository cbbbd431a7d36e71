using System;

namespace Evvavex.ClienteInfo.ConsultaCadastro.Sefaz.Entidade
{
    /// <summary>
    /// Request of the SEFAZ registration query: the state (by abbreviation) and one key, CNPJ, CPF or IE.
    /// </summary>
    public class CadastroConsulta
    {
        public enum TipoConsulta
        {
            IE,
            CNPJ,
            CPF,
            Ie = IE,
            Cnpj = CNPJ,
            Cpf = CPF
        }

        public string SiglaUF { get; set; }

        /// <summary>
        /// The state of <see cref="SiglaUF"/> with its IBGE code.
        /// </summary>
        public Enumerados.EstadosBrasileiros_IBGE EstadoBrasileiro
        {
            get { return (Enumerados.EstadosBrasileiros_IBGE)Enum.Parse(typeof(Enumerados.EstadosBrasileiros_IBGE), SiglaUF); }
            set { SiglaUF = value.ToString(); }
        }

        public TipoConsulta TpConsulta { get; set; }
        public string Cnpj { get; set; }
        public string Cpf { get; set; }
        public string Ie { get; set; }
    }
}
