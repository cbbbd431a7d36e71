/*
 * Input model for saving a process expense. `GravarFinanceiroDespesas` reads `Editar` to decide
 * between updating the row identified by `Cod` and inserting a new one.
 */
using System;
using System.Data.Entity;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Comex.Processos.FinanceiroDespesas.Entidades
{
    public class MV_ComexProcessosFinanceiroDespesas
    {
        public int Cod { get; set; }
        public int CodComexProcessos { get; set; }
        public int CodComexDespesas { get; set; }
        public int CodUsuarios { get; set; }
        public DateTime Data { get; set; }
        public DateTime DataInclusao { get; set; }
        public string DescricaoArquivoImportado { get; set; }
        public decimal Valor { get; set; }
        public string Observacoes { get; set; }
        public bool Editar { get; set; }
    }
}
