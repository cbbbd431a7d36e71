/*
 * Row shape that `CarregarDados` projects: the title code, the issue date, the client name (empty
 * when there is none) and the value (0 when null).
 */
using System;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Comex.Processos.AdiantamentosDespesas.Entidades
{
    public class MV_ComexProcessosAdiantamentosDespesas
    {
        public int Cod { get; set; }
        public DateTime? Data { get; set; }
        public string Fornecedor { get; set; }
        public decimal Valor { get; set; }
    }
}
