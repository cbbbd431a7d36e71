/*
 * Links a process product to a process container by their codes, and carries the container's
 * identifier text and a quantity.
 */
using System.Data.Entity;

using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Comex.Processos.Produtos.Entidades
{
    public class MV_ProdutosContainer
    {
        public int Cod { get; set; }
        public int CodComexProcessosProdutos { get; set; }
        public int CodComexProcessosContainer { get; set; }
        public string Container { get; set; }
        public decimal Quantidade { get; set; }
    }
}
