/*
 * Carries an additive term's data: its company, product, attached file, term and certificate
 * numbers and dates, technician code and the list of lots it covers. It also holds description
 * texts for display.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermoAditivo.Entidades
{
    public class MV_TermoAditivo
    {
        /// <summary>
        /// Cod is marked as the key through DataAnnotations.
        /// </summary>
        [Key]
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public int CodProdutos { get; set; }
        public byte[] Arquivo { get; set; }
        public TipoAditivo TipoAditivo { get; set; }
        public string InformacoesTratamento { get; set; }
        public IdentificacaoEmpresa IdentificacaoEmpresa { get; set; }
        public TipoTermoAditivo TipoTermoAditivo { get; set; }
        public int NumeroTermo { get; set; }
        public int AnoTermo { get; set; }
        public DateTime? DataTermo { get; set; }
        public string Certificado { get; set; }
        public DateTime? DataCertificado { get; set; }
        public int CodTecnicoResponsavel { get; set; }
        public int AnoAditivo { get; set; }
        public int NumeroAditivo { get; set; }
        public string SafraSementesImpressao { get; set; }
        public string Observacao { get; set; }
        /// <summary>
        /// Lots holds the full lot records tied to this term, not just their codes.
        /// </summary>
        public List<MV_Lotes> Lotes { get; set; }

        /// <summary>
        /// These Descricao fields hold readable texts for the codes and types above and are set by
        /// whatever builds the object.
        /// </summary>
        public string DescricaoTipoAditivo { get; set; }
        public string DescricaoDocumento { get; set; }
        public string DescricaoProduto { get; set; }
        public string DescricaoTecnico { get; set; }
    }
}
