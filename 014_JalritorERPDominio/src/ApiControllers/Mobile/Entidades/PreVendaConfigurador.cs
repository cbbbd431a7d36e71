/*
 * Flattens a pre-sale configurator into fixed fields: up to seven price-table codes taken from the
 * keys of mvConfigurador.CodTabelasPrecosTipos, plus the minimum and automatic-inclusion table
 * codes copied over as they are.
 */
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.PreVenda.Configurador.Entidades;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    public class PreVendaConfigurador
    {
        /// <summary>
        /// Leaves every code at 0, so an instance can be created empty, for example by a
        /// deserializer.
        /// </summary>
        public PreVendaConfigurador()
        {
        }

        public PreVendaConfigurador(MV_PreVendaConfigurador mvConfigurador)
        {
            // Runs count from 0 to the smaller of Count - 1 and 6, taking keys in the collection's
            // key order. With 3 keys, CodTabelaPreco1 to 3 are filled and 4 to 7 stay 0; with 10
            // keys, all seven are filled and the last three keys are dropped; with 0 keys the
            // upper bound is -1, so the loop never runs. Neither the argument nor its
            // CodTabelasPrecosTipos may be null.
            for (var count = 0; count <= System.Math.Min(mvConfigurador.CodTabelasPrecosTipos.Count - 1, 6); count++)
            {
                var codTabelaPreco = mvConfigurador.CodTabelasPrecosTipos.Keys.ElementAt(count);
                switch (count)
                {
                    case 0:
                        CodTabelaPreco1 = codTabelaPreco;
                        break;
                    case 1:
                        CodTabelaPreco2 = codTabelaPreco;
                        break;
                    case 2:
                        CodTabelaPreco3 = codTabelaPreco;
                        break;
                    case 3:
                        CodTabelaPreco4 = codTabelaPreco;
                        break;
                    case 4:
                        CodTabelaPreco5 = codTabelaPreco;
                        break;
                    case 5:
                        CodTabelaPreco6 = codTabelaPreco;
                        break;
                    case 6:
                        CodTabelaPreco7 = codTabelaPreco;
                        break;
                }
            }
            CodTabelaPrecoInclusaoAutomaticaProdutos = mvConfigurador.CodTabelaPrecoInclusaoAutomaticaProdutos;
            CodTabelaPrecoMinimo = mvConfigurador.CodTabelaPrecoMinimo;
        }

        public int CodTabelaPreco1 { get; set; }
        public int CodTabelaPreco2 { get; set; }
        public int CodTabelaPreco3 { get; set; }
        public int CodTabelaPreco4 { get; set; }
        public int CodTabelaPreco5 { get; set; }
        public int CodTabelaPreco6 { get; set; }
        public int CodTabelaPreco7 { get; set; }
        public int CodTabelaPrecoMinimo { get; set; }
        public int CodTabelaPrecoInclusaoAutomaticaProdutos { get; set; }
    }
}
