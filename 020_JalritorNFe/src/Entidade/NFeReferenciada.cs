/*
 * Describes one referenced document as a flat record. TReferenciada picks the kind, and each kind
 * has its own prefixed property group (Ref_NFe_, Ref_CTe_, Ref_NF_, Ref_ECF_, Ref_NFP_). Nothing
 * here clears or checks the groups that do not match the chosen kind.
 */
namespace Jalritor.NF_e.Entidade
{
    public class NFeReferenciada: IEntidade
    {
        public int Id { get; set; }
        /// <summary>
        /// This defaults to NF (value 0), so a record whose kind is never set reads as NF, not NFe,
        /// which is 4.
        /// </summary>
        public TipoReferenciada TReferenciada { get; set; }
        public string Ref_NFe_ChaveAcesso { get; set; }
        public string Ref_CTe_ChaveAcesso { get; set; }
        public string Ref_NF_CodUF { get; set; }
        public string Ref_NF_AnoMes { get; set; }
        public string Ref_NF_CNPJ { get; set; }
        public string Ref_NF_NumeroNF { get; set; }
        public string Ref_NF_Serie { get; set; }
        public string Ref_ECF_Modelo { get; set; }
        public string Ref_ECF_NumeroECF { get; set; }
        public string Ref_ECF_NumeroCOO { get; set; }
        public string Ref_NFP_CodUF { get; set; }
        public string Ref_NFP_AnoMes { get; set; }
        public string Ref_NFP_CNPJ { get; set; }
        public string Ref_NFP_CPF { get; set; }
        public string Ref_NFP_IE { get; set; }
        public string Ref_NFP_Modelo { get; set; }
        public string Ref_NFP_Serie { get; set; }
        public string Ref_NFP_NumeroNF { get; set; }

        public enum TipoReferenciada
        {
            NF = 0,
            ECF=1,
            CTe =2,
            NFP =3,
            NFe =4

        }
    }
}
