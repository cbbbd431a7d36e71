/*
 * Holds one LI record linked to a process product through `CodComexProcessosProdutos`, with its
 * number, dates, situation and an `Editar` flag.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Comex.Processos.Entidades
{
    public class ComexProcessosProdutosLI
    {
        public bool Editar { get; set; }
        public int Cod { get; set; }
        public int CodComexProcessosProdutos { get; set; }
        public string Numero { get; set; }
        /// <summary>
        /// Only the registration date is required here; the restriction and validity dates are
        /// nullable.
        /// </summary>
        public DateTime DataRegistro { get; set; }
        public DateTime? DataRestricao { get; set; }
        public DateTime? DataValidade { get; set; }
        public TipoSituacaoLicencaImportacao Situacao { get; set; }
    }
}
