/*
 * View model for one activity–plot link, in which CodAtividadesTalhoes holds the link row's key.
 * MapearMV builds an instance and replaces null inputs with 0 or an empty string.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agro.AtividadesTalhoes.Entidades
{
    public class MV_AtividadesTalhoes
    {
        /// <summary>
        /// Neither MapearMV nor the query in ConsultarAtividadesTalhoes sets Cod, so it stays 0.
        /// </summary>
        public int Cod { get; set; }
        public int CodAtividadesTalhoes { get; set; }

        public int? CodAtividades { get; set; }
        public int? CodTalhoes { get; set; }

        public decimal? Area { get; set; }
        public string Descricao { get; set; }

        /// <summary>
        /// For example, MapearMV(null, 5) gives CodAtividadesTalhoes 0, CodAtividades 5, Descricao
        /// empty and Area 0.
        /// </summary>
        public static MV_AtividadesTalhoes MapearMV(int? cod = 0, int? codAtividades = 0, int codTalhoes = 0, string descricao = "",decimal? area=0)
        {
            return new MV_AtividadesTalhoes
            {
                CodAtividadesTalhoes = cod ?? 0,
                CodAtividades =codAtividades??0,
                CodTalhoes = codTalhoes,
                Descricao = descricao??"",
                Area  = area??0
            };

        }
    }
}
