/*
 * Read models for a project's stage view. One container holds a list of stages and a flat list of
 * activities, and each activity carries a CodProjetosEtapas code. Stages and activities keep raw
 * minute counts and expose hour strings formatted by FormatHelper.MinutosEmHoras. For an activity,
 * the minutes charged depend on TipoContabilizacaoHorasProjeto: none, the budgeted hours converted
 * to minutes, or the minutes actually used.
 */
using System;
using System.Collections.Generic;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades
{
    public class MV_ProjetosEtapas
    {
        public List<Etapas> Etapas { get; set; }
        /// <summary>
        /// Kept as one flat list rather than nested inside each stage; every item carries its
        /// CodProjetosEtapas.
        /// </summary>
        public List<Atividades> Atividades { get; set; }
    }

    public class Etapas
    {
        public int Cod { get; set; }
        public string Nivel { get; set; }
        public string Descricao { get; set; }
        public DateTime DataInicio { get; set; }
        public DateTime DataPrevisao { get; set; }
        public int? MinutosPrevistos { get; set; }
        /// <summary>
        /// MinutosPrevistos is nullable, so it is passed through ConversorHelper.Decimal before it
        /// is formatted, instead of going straight to MinutosEmHoras.
        /// </summary>
        public string HorasPrevistasFormatada => Evvavex.Util.FormatHelper.MinutosEmHoras(ConversorHelper.Decimal(MinutosPrevistos));
        public int HorasUtilizadasInt { get; set; }
        /// <summary>
        /// A negative used-minutes value is shown as zero, so -15 is formatted as 0 while 90 is
        /// passed through unchanged.
        /// </summary>
        public string HorasUtilizadas => Evvavex.Util.FormatHelper.MinutosEmHoras(HorasUtilizadasInt < 0 ? 0 : HorasUtilizadasInt);
        /// <summary>
        /// Despite the Int suffix, this holds decimal minutes and is set from outside. On
        /// Atividades the same value is computed instead.
        /// </summary>
        public decimal HorasCobradasInt { get; set; }
        public string HorasCobradas => Evvavex.Util.FormatHelper.MinutosEmHoras(HorasCobradasInt);
        public int CodProjetos { get; set; }
        public int CodAtividadesGrupos { get; set; }
        public int CodClientes { get; set; }
        public int CodUsuarioResponsavel { get; set; }
    }

    public class Atividades
    {
        public int CodProjetosEtapas { get; set; }
        public int CodAtividades { get; set; }
        public string Icone { get; set; }
        public string Titulo { get; set; }
        public string Descricao { get; set; }
        public string Responsavel { get; set; }
        public DateTime? DataPrevisao { get; set; }
        public TipoContabilizacaoHorasProjeto TipoContabilizacaoHorasProjeto { get; set; }
        /// <summary>
        /// Budgeted time as text in hours, not minutes. HorasCobradasInt parses it and multiplies
        /// by 60 only when the accounting type is HorasOrcadas.
        /// </summary>
        public string HorasOrcadas { get; set; }
        /// <summary>
        /// Minutes used. Both HorasUtilizadas and the fallback branch of HorasCobradasInt clamp a
        /// negative value to zero.
        /// </summary>
        public int HorasUtilizadasInt { get; set; }
        public string HorasUtilizadas => Evvavex.Util.FormatHelper.MinutosEmHoras(HorasUtilizadasInt < 0 ? 0 : HorasUtilizadasInt);
        /// <summary>
        /// Charged minutes depend on TipoContabilizacaoHorasProjeto. NaoContabilizar gives 0 and
        /// HorasOrcadas gives the budgeted hours times 60. Any other value gives the used minutes
        /// clamped at zero, so -10 becomes 0 and 45 stays 45.
        /// </summary>
        public decimal HorasCobradasInt
        {
            get
            {
                if (TipoContabilizacaoHorasProjeto == TipoContabilizacaoHorasProjeto.NaoContabilizar)
                {
                    return 0;
                }
                else
                {
                    if (TipoContabilizacaoHorasProjeto == TipoContabilizacaoHorasProjeto.HorasOrcadas)
                    {
                        // A null or empty budget is written back to the property as "0", so the
                        // parse below yields 0. Reading HorasCobradasInt can therefore change
                        // HorasOrcadas.
                        if (HorasOrcadas == null || HorasOrcadas == "")
                            HorasOrcadas = "0";

                        // Decimal.Parse follows the current culture and throws on text that is not
                        // a number. The value in hours is multiplied by 60: "2" gives 120,
                        // "0.5" gives 30.
                        decimal retorno = Decimal.Parse(HorasOrcadas);
                        retorno *= 60;
                        return retorno;
                    }
                    else  
                        return HorasUtilizadasInt < 0 ? 0 : HorasUtilizadasInt;
                }
            }
        }
        /// <summary>
        /// Formats the computed charged minutes. Because of this, it also runs the parse step when
        /// the accounting type is HorasOrcadas.
        /// </summary>
        public string HorasCobradas => Evvavex.Util.FormatHelper.MinutosEmHoras(HorasCobradasInt);
    }
}
