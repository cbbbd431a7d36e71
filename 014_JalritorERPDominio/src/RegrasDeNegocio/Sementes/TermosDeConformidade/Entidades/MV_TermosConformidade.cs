/*
 * View model for one conformity term, used to carry user input into GravarTermosDeConformidade. It
 * holds the term's own columns, display-only description text, and the list of lotes to create
 * with a new term.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.NumeracaoDocumentos;
using Jalritor.Util;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermosDeConformidade.Entidades
{
    public class MV_TermosConformidade
    {
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public int CodProdutos { get; set; }
        public int Numero { get; set; }
        public string SafraLote { get; set; }
        public string SafraInformativaTermo { get; set; }
        public int CodClientesTecnicoResponsavel { get; set; }
        public int CodClientesLaboratorio { get; set; }
        public string Observacao { get; set; }
        public byte[] Arquivo { get; set; }
        public DateTime DataCriacao { get; set; }
        public int CodUsuariosCriacao { get; set; }
        /// <summary>
        /// Read only when Edit is false, and it must then be non-null because Gravar reads its
        /// Count.
        /// </summary>
        public List<MV_TermosConformidadeLotes> Lotes { get; set; }
        /// <summary>
        /// When true, Gravar loads the existing term by Cod and keeps its stored Numero.
        /// </summary>
        public bool Edit { get; set; }
        public bool? AssinadoDigitalmente { get; set; }

        public string ProdutoDescricao { get; set; }
        public string TecnicoDescricao { get; set; }
        public string LaboratorioDescricao { get; set; }
        /// <summary>
        /// On insert it is passed with CodEmpresas to get the next Numero.
        /// </summary>
        public int? AnoTermo { get; set; }
        public string NumeroDescricao { get; set; }
    }
}
