using Jalritor.ERP.Dominio.Repositorio;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos
{
    /// <summary>
    /// The Pix payments a bank confirmed through its webhook (TAB_PixConfirmadoWebhook), as the
    /// intermediary returns settle them.
    /// </summary>
    public class ConsultarPixConfirmadoWebhook
    {
        private DataBaseEntities _db;

        public ConsultarPixConfirmadoWebhook(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// The confirmations of the bank whose date falls in the period, both days included,
        /// oldest first.
        /// </summary>
        public List<MV_PixConfirmadoWebhook> Consultar(FiltrosConsulta filtros)
        {
            DateTime dataInicial = filtros.DataInicial.Date;
            DateTime dataFinal = filtros.DataFinal.Date.AddDays(1);

            return _db.TAB_PixConfirmadoWebhook
                .Where(pix => pix.CodBancos == filtros.CodBancos && pix.Data >= dataInicial && pix.Data < dataFinal)
                .OrderBy(pix => pix.Data)
                .Select(pix => new MV_PixConfirmadoWebhook
                {
                    Cod = pix.Cod,
                    IDTransacaoPix = pix.IDTransacaoPix,
                    Valor = pix.Valor,
                    Data = pix.Data,
                    CpfCnpjPagador = pix.CpfCnpjPagador,
                    NomePagador = pix.NomePagador
                }).ToList();
        }
    }

    /// <summary>
    /// The bank and the period of the Pix confirmations to list.
    /// </summary>
    public class FiltrosConsulta
    {
        public int CodBancos { get; set; }
        public DateTime DataInicial { get; set; }
        public DateTime DataFinal { get; set; }
    }

    /// <summary>
    /// One Pix payment the bank confirmed.
    /// </summary>
    public class MV_PixConfirmadoWebhook
    {
        public int Cod { get; set; }
        public string IDTransacaoPix { get; set; }
        public decimal? Valor { get; set; }
        public DateTime Data { get; set; }
        public string CpfCnpjPagador { get; set; }
        public string NomePagador { get; set; }
    }
}
