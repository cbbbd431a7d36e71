/*
 * Carries one report-generator filter or parameter definition between the data layer and the
 * screens, with its child items in FiltrosParametrosItens. Enum-valued settings such as
 * Componente, Operacao, TipoCampo, TipoComponente, TipoParametro and TipoRegistro are stored as
 * they are. The read-only Descricao properties turn them into display text through
 * EnumHelper.RetornaDescricaoDoEnumerado, each passing the value, its enum type and true. Nothing
 * is cached, so every description is recomputed on each read from the current property values.
 */
using Evvavex.Util;
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using Jalritor.Util.UI;
using Jalritor.Util;
using System.Net.Http.Formatting;
using Jalritor.ERP.Dominio.Repositorio;
using System.Net.Http;
using System.Linq.Expressions;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.FiltrosParametros.FiltrosParametrosItens.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes;
using System.Web.UI.HtmlControls;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.FiltrosParametros.Entidades
{
    public class MV_FiltrosParametros
    {
        public MV_FiltrosParametros()
        {
            // Starts with an empty list so callers can add or loop over items right after
            // construction without a null check; the public setter can still replace it, null
            // included.
            FiltrosParametrosItens = new List<MV_FiltrosParametrosItens>();
        }

        public Int32 Cod { get; set; }
        public Int32? CodGeradorRelatorios { get; set; }
        public Int32? CodUsuarios { get; set; }
        public GeradorRelatoriosComponente Componente { get; set; }
        public String ConsultaSQLComponentePersonalizado { get; set; }
        public String Descricao { get; set; }
        public Boolean PermiteMultiplaSelecaoItens { get; set; }
        public String Nome { get; set; }
        public Boolean Opcional { get; set; }
        public GeradorRelatoriosOperacao? Operacao { get; set; }
        public Int32 Ordem { get; set; }
        public GeradorRelatoriosTipoCampo? TipoCampo { get; set; }
        public GeradorRelatoriosTipoComponente? TipoComponente { get; set; }
        public GeradorRelatoriosTipoParametro? TipoParametro { get; set; }
        public GeradorRelatoriosTipoRegistro TipoRegistro { get; set; }

        public Boolean Edit { get; set; }
        public List<MV_FiltrosParametrosItens> FiltrosParametrosItens { get; set; }


        public String ComponenteDescricao { get { return EnumHelper.RetornaDescricaoDoEnumerado(Componente, typeof(GeradorRelatoriosComponente), true); } }

        public String TipoDescricao
        {
            get
            {
                // TipoComponente wins when set, otherwise TipoCampo, otherwise an empty string;
                // for example TipoComponente null with TipoCampo set yields the TipoCampo
                // description.
                return (TipoComponente != null ? EnumHelper.RetornaDescricaoDoEnumerado(TipoComponente, typeof(GeradorRelatoriosTipoComponente), true) : (TipoCampo != null ? EnumHelper.RetornaDescricaoDoEnumerado(TipoCampo, typeof(GeradorRelatoriosTipoCampo), true) : String.Empty));
            }
        }

        /// <summary>
        /// Unlike TipoDescricao, this property and those below pass the value straight through,
        /// null included, with no fallback.
        /// </summary>
        public String OperacaoDescricao { get { return EnumHelper.RetornaDescricaoDoEnumerado(Operacao, typeof(GeradorRelatoriosOperacao), true); } }
        public String TipoComponenteDescricao { get { return EnumHelper.RetornaDescricaoDoEnumerado(TipoComponente, typeof(GeradorRelatoriosTipoComponente), true); } }
        public String TipoRegistroDescricao { get { return EnumHelper.RetornaDescricaoDoEnumerado(TipoRegistro, typeof(GeradorRelatoriosTipoRegistro), true); } }
        public String TipoParametroDescricao { get { return EnumHelper.RetornaDescricaoDoEnumerado(TipoParametro, typeof(GeradorRelatoriosTipoParametro), true); } }
    }
}
