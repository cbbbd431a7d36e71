/*
 * View model for one report-generator version as listed on screen. It carries the creator's name
 * and the existence flags filled by the query, and derives a description, the numeric value and a
 * badge CSS class from Status.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Versoes.Entidades
{
    public class MV_Versoes
    {
        public int Cod { get; set; }
        public int? CodGeradorRelatorios { get; set; }
        public int Versao { get; set; }

        public DateTime Data { get; set; }
        public int CodUsuariosCriacao { get; set; }
        public string DescricaoUsuarioCriacao { get; set; }

        public string Texto { get; set; }

        public StatusVersaoGeradorRelatorios Status { get; set; }
        public string DescricaoStatus
        {
            // The description is produced by the enum helper from the current Status, with the
            // flag passed as true.
            get { return Evvavex.Util.EnumHelper.RetornaDescricaoDoEnumerado(Status, true); }
        }
        public int ValorStatus
        {
            // Exposes the underlying integer of the Status enum.
            get { return (int)Status; }
        }

        public bool ExisteDefinicaoSQL { get; set; }
        public bool ExsiteFiltrosParametros { get; set; }
        public bool ExisteArquivo { get; set; }

        /// <summary>
        /// Only Inativo and Producao map to a badge class. Any other status returns an empty
        /// string, so no badge styling is applied.
        /// </summary>
        public string CSSStatus 
        {
            get
            {
                switch (Status)
                {
                    case StatusVersaoGeradorRelatorios.Inativo:
                        return "badge text-secondary bg-grey-dark";
                    case StatusVersaoGeradorRelatorios.Producao:
                        return "badge text-secondary bg-primary";
                    default:
                        return "";

                }
            }
        }
    }
}
