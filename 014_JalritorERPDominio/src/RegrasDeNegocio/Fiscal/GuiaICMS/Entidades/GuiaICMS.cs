/*
 * Carries one ICMS guide as the input to GravarGuiaICMS, which copies its fields onto a
 * TAB_ICMGuias row. Edit chooses between updating the stored guide found by Cod and inserting a
 * new one. The PDF and query XML travel as raw byte arrays and are stored exactly as they are
 * given.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaICMS.Entidades
{
    public class GuiaICMS
    {
        /// <summary>
        /// When true, Cod must name an existing guide. When false, Cod is ignored and Documentos is
        /// read to create the linked rows.
        /// </summary>
        public bool Edit { get; set; }

        public int Cod { get; set; }

        public int CodEmpresas { get; set; }

        public int? CodFinanceiroTitulos { get; set; }

        public Jalritor.Integracoes.GuiaRecolhimento.Enumerados.TipoICMS Tipo { get; set; }

        public DateTime? Data { get; set; }

        public string CodigoAjuste { get; set; }

        public string DescricaoComplementar { get; set; }

        public string DescricaoComplementar2 { get; set; }

        public decimal ValorAjuste { get; set; }

        public string NumeroDocumentoArrecadacao { get; set; }

        public string NumeroProcesso { get; set; }

        public int? OrigemProcesso { get; set; }

        public string DescricaoResumoProcesso { get; set; }

        public Repositorio.ModelERP.TipoAjusteApuracao TipoAjusteApuracao { get; set; }

        /// <summary>
        /// Only read on insert. It must be non-null then, because the foreach in GravarGuiaICMS
        /// would throw on null.
        /// </summary>
        public List<GuiaICMSDocumentos> Documentos { get; set; }

        public byte[] PDFGuia { get; set; }

        public byte[] XMLConsultaGuia { get; set; }

        public int? Situacao { get; set; }

        public string Motivo { get; set; }

        public string InformacoesComplementares { get; set; }
        public string EstadoRecolhimento { get; set; }
    }
}
