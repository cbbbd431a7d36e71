/*
 * Row model for a note in the canhoto and duplicata listing, holding note data, signature statuses
 * and the note's signature rows. The signed flags and their export texts are computed from those
 * rows on every read.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.PlugSign;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotasAssinaturas.Entidades
{
    public class MV_NotasCanhotosDuplicatas
    {
        /// <summary>
        /// Lists start empty so the computed flags see no signatures instead of failing on null.
        /// </summary>
        public MV_NotasCanhotosDuplicatas() {
            TipoFormasPagamento = new List<int>();
            Assinaturas = new List<MV_ConsultaNotasAssinaturas>();
        }

        public int CodNotas { get; set; }
        public int CodEmpresas { get; set; }
        public long NumeroNota { get; set; }
        public DateTime DataEmissao { get; set; }
        public int CodClientes { get; set; }
        public string Cliente { get; set; }
        public int CodFuncionarios { get; set; }
        public string Vendedor { get; set; }
        public int CodNaturezaOperacao { get; set; }
        public string Natureza { get; set; }
        public decimal ValorTotal { get; set; }
        public string FormasPagamento { get; set; }
        public bool EmiteDuplicata { get; set; }
        public bool EmiteReceituario { get; set; }
        public StatusAssinatura StatusAssinaturaEletronicaCanhoto { get; set; }
        public StatusAssinatura StatusAssinaturaEletronicaDuplicata { get; set; }
        public StatusAssinatura StatusAssinaturaEletronicaReceituario { get; set; }
        public List<int> TipoFormasPagamento { get; set; }
        public List<MV_ConsultaNotasAssinaturas> Assinaturas { get; set; }
        /// <summary>
        /// True when any signature row for the canhoto is marked signed; an unsigned row or no row
        /// gives false. The next two lines apply the same rule to duplicata and receituario.
        /// </summary>
        public bool CanhotoAssinado { get => Assinaturas.Any(x => x.Documento == NotasAssinaturasDocumento.Canhoto && x.Assinado); }
        public bool DuplicataAssinada { get => Assinaturas.Any(x => x.Documento == NotasAssinaturasDocumento.Duplicata && x.Assinado); }
        public bool ReceituarioAssinado { get => Assinaturas.Any(x => x.Documento == NotasAssinaturasDocumento.Receituario && x.Assinado); }
        //MV's para o export.
        public string CanhotoAssinadoExportar { get => CanhotoAssinado ? "Sim" : "Não"; }
        /// <summary>
        /// Each export text is "Sim" when its matching flag is true and "Não" when false.
        /// </summary>
        public string DuplicataAssinadaExportar { get => DuplicataAssinada ? "Sim" : "Não"; }
        public string ReceituarioAssinadoExportar { get => ReceituarioAssinado ? "Sim" : "Não"; }
    }
}
