/*
 * Entity for a CT-e correction letter. It holds the target CT-e's identification, the emitter's
 * data, result fields (Protocolo, cStat, Situacao, Motivo, DataHoraAutorizacao), and a collection
 * of CteCorrectionLetterInfo entries, each describing one changed field. The constructor creates
 * that collection empty so callers can add corrections straight away.
 */
using System.Collections.ObjectModel;

namespace Jalritor.CT_e.Entidade
{
    public class CteCorrectionLetter : IEntidade
    {
        #region Atributos

        /// <summary>
        /// Backing field for ListaCCeInfCorrecao. The constructor assigns it through the property.
        /// </summary>
        private Collection<CteCorrectionLetterInfo> _listaCCeInfCorrecao;

        //Chave primária
        public string Id { get; set; }

        //Dados
        public int CodEmpresas { get; set; }
        /// <summary>
        /// Result fields are filled from a service reply rather than by the caller. They mirror the
        /// same names on CTe.
        /// </summary>
        public string Protocolo { get; set; }
        public string DataHoraAutorizacao { get; set; }
        public int Situacao { get; set; }
        public string Motivo { get; set; }
        public string cStat { get; set; }

        /// <summary>
        /// The event sequence number is kept as a string, so any padding must be applied before it
        /// is assigned.
        /// </summary>
        public string NumeroSequenciaEvento { get; set; }
        public string FusoHorario { get; set; }

        public string CaminhoLogoEmpresa { get; set; }

        public string Ide_ChaveAcessoCTe { get; set; }
        public int Ide_CodUFEmitente { get; set; }
        public int Ide_Ambiente { get; set; }
        public string Ide_ModeloDocumento { get; set; }
        public int Ide_Serie { get; set; }
        public int Ide_NumeroCTe { get; set; }
        public int Ide_TipoEmissao { get; set; }

        public string Emit_CNPJ { get; set; }
        public string Emit_CPF { get; set; }
        public string Emit_InscricaoEstadual { get; set; }
        public string Emit_NomeRazaoSocial { get; set; }
        public string Emit_NomeFantasia { get; set; }
        public string Emit_Logradouro { get; set; }
        public string Emit_Numero { get; set; }
        public string Emit_Bairro { get; set; }
        public string Emit_Complemento { get; set; }
        public int Emit_CodMunicipio { get; set; }
        public string Emit_NomeMunicipio { get; set; }
        public string Emit_CEP { get; set; }
        public string Emit_SiglaUF { get; set; }
        public string Emit_Telefone { get; set; }
        #endregion

        #region Construtor

        /// <summary>
        /// Starting with an empty collection means Add works without a null check. A caller that
        /// later sets the property to null loses that guarantee.
        /// </summary>
        public CteCorrectionLetter()
        {
            ListaCCeInfCorrecao = new Collection<CteCorrectionLetterInfo>();
        }
        #endregion
        #region Propriedade

        /// <summary>
        /// Virtual with a public setter, so the whole list can be replaced or overridden, not only
        /// appended to.
        /// </summary>
        public virtual Collection<CteCorrectionLetterInfo> ListaCCeInfCorrecao
        {
            get { return _listaCCeInfCorrecao; }
            set { _listaCCeInfCorrecao = value; }
        }

        #endregion
    }

    #region Classe Auxiliares

    public class CteCorrectionLetterInfo : IEntidade
    {
        #region Atributos

        /// <summary>
        /// Each entry names the group, the field, its new value and an item number, all as strings.
        /// </summary>
        public string GrupoAlterado { get; set; }
        public string CampoAlterado { get; set; }
        public string ValorAlterado { get; set; }
        public string NumeroItemAlterado { get; set; }

        #endregion
    }

    #endregion
}
