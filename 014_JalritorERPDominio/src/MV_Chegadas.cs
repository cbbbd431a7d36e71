/*
 * Model views for the arrivals report. MV_Chegadas holds two lists that start empty, so a builder
 * can add rows and dates without null checks. Each MV_ChegadasProdutos row pairs a product's stock
 * figures with one arrival date and quantity.
 */
using System;
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio
{
    namespace Relatorios
    {
        namespace Comex
        {
            namespace Chegadas
            {
                namespace ModelView
                {
                    /// <summary>
                    /// The arrivals calendar: a line per product and arrival date, and the dates
                    /// that have arrivals (the report's columns), in date order.
                    /// </summary>
                    public class MV_Chegadas
                    {
                        public List<MV_ChegadasProdutos> MV_ChegadasProdutosRelatorio { get; set; } = new List<MV_ChegadasProdutos>();

                        /// <summary>
                        /// Each date appears here once as a report column.
                        /// </summary>
                        public List<MV_DataChegada> MV_DatasChegadas { get; set; } = new List<MV_DataChegada>();
                    }

                    public class MV_ChegadasProdutos
                    {
                        public string Similaridade { get; set; }

                        public int Cod { get; set; }

                        public string Produto { get; set; }

                        public decimal Estoque { get; set; }

                        public decimal Disponivel { get; set; }

                        public DateTime DataChegada { get; set; }

                        public decimal Quantidade { get; set; }
                    }

                    /// <summary>
                    /// Wraps a single date so that the report columns can be bound as a list of
                    /// objects.
                    /// </summary>
                    public class MV_DataChegada
                    {
                        public DateTime DataChegada { get; set; }
                    }
                }
            }
        }
    }
}
