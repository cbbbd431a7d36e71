/*
 * Input model for saving a missing-item record. GravarItensFaltantes copies its fields onto a
 * TAB_ComprasItensFaltantes and uses Edit to choose update over insert.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.ItensFaltantes.Entidades
{
    public class ItensFaltantes
    {
        /// <summary>
        /// When true, Cod must name an existing record, or GravarItensFaltantes throws a
        /// business-rule error.
        /// </summary>
        public Boolean Edit { get; set; }

        public int Cod { get; set; }
        public int? CodEmpresas { get; set; }
        public int CodProdutos { get; set; }
        public string Unidade { get; set; }
        public int? CodProdutosGradeTipo { get; set; }
        public int CodUsuarios { get; set; }
        public string DescricaoProduto { get; set; }
        public decimal Quantidade { get; set; }
        public decimal Custo { get; set; }
        public int CodProdutosGrupos { get; set; }
    }
}
