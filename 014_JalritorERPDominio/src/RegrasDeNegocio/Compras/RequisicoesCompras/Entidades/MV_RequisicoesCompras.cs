/*
 * View model for a purchase requisition. It carries the editable fields and the attached files and
 * products to GravarRequisicoesCompras, and exposes read-only display helpers. Status and priority
 * descriptions come from EnumHelper, and two badge properties map Situacao and Prioridade to CSS
 * class strings.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras.Entidades
{
    public class MV_RequisicoesCompras
    {
        /// <summary>
        /// Both lists start empty, so the save loops that iterate Arquivos and Produtos meet null
        /// only if a caller assigns it.
        /// </summary>
        public MV_RequisicoesCompras()
        {
            Arquivos = new List<TAB_RequisicoesComprasArquivos>();
            Produtos = new List<TAB_RequisicoesComprasProdutos>();
        }
        
        public int Cod { get; set; }
        
        public int CodEmpresas { get; set; }
        
        public int CodFuncionarios { get; set; }

        public int CodCentrosCusto { get; set; }

        public int? CodOrdensCompra { get; set; }

        public int? CodSubCentrosCusto { get; set; }

        public string Justificativa { get; set; }

        public string MotivoCancelamento { get; set; }

        public RequisicoesComprasPrioridade Prioridade { get; set; }

        public RequisicoesComprasStatus Status { get; set; }

        public RequisicoesComprasSituacao Situacao { get; set; }

        public DateTime DataRequisicao { get; set; }

        public DateTime DataDesejada { get; set; }

        public List<TAB_RequisicoesComprasArquivos> Arquivos { get; set; }

        public List<TAB_RequisicoesComprasProdutos> Produtos { get; set; }

        public string Requisitante { get; set; }

        /// <summary>
        /// Computed on every read from the current Status, so it never goes stale when Status
        /// changes.
        /// </summary>
        public string StatusDescricao => EnumHelper.RetornaDescricaoDoEnumerado(Status, true);
        public string PrioridadeDescricao => EnumHelper.RetornaDescricaoDoEnumerado(Prioridade, true);

        /// <summary>
        /// The private setter discards any value, so the badge always follows the current Situacao.
        /// </summary>
        public string Badge { get => RetornaBadge(); private set { } }

        public string  BadgePrioridade { get => RetornaBadgePrioridade(); private set { } }

        private string RetornaBadge()
        {
            // Only Cancelada gets the red badge; every other Situacao, Normal included, falls to
            // the info badge.
            switch (Situacao)
            {
                case RequisicoesComprasSituacao.Cancelada:
                    return "badge bg-red text-white";
                default:
                    return "badge badge-info";
            }
        }
        private string RetornaBadgePrioridade()
        {
            // Urgente maps to yellow, Critico to red, and any other priority to green.
            switch (Prioridade)
            {
                case RequisicoesComprasPrioridade.Urgente:
                    return "badge bg-yellow text-white";
                case RequisicoesComprasPrioridade.Critico:
                    return "badge bg-red text-white";
                default:
                    return "badge bg-green text-white";
            }

        }
    }
}
