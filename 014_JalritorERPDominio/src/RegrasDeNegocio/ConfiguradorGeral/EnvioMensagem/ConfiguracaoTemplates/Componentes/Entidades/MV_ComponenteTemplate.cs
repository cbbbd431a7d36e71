/*
 * Carries one template component (its name, value and type) between the screens and the
 * TAB_TemplatesMensagensComponentes table. MapearEntidade turns it into a new entity row, and the
 * two read-only properties get the type's id and description from EnumHelper.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates.Componentes.Entidades
{
    public class MV_ComponenteTemplate : IComparable<MV_ComponenteTemplate>
    {
        public MV_ComponenteTemplate()
        {
        }
        public int Cod { get; set; }
        public string Nome { get; set; }
        public string Valor { get; set; }
        public int CodTemplatesMensagens { get; set; }
        public TipoComponenteTemplate TipoComponente { get; set; }
        public int IdTipoComponente { get { return EnumHelper.RetornaIdDoEnumerado(TipoComponente); } }
        public string TipoComponenteDescricao { get { return EnumHelper.RetornaDescricaoDoEnumerado(TipoComponente, true); } }

        /// <summary>
        /// Returns 1 when either Nome or Valor equals the other component's, ignoring case, and 0
        /// otherwise. It never returns a negative number, so it reports a clash rather than an
        /// order. Nome and Valor must be non-null on this instance.
        /// </summary>
        public int CompareTo(MV_ComponenteTemplate outro)
        {
            if (this.Nome.Equals(outro.Nome, StringComparison.OrdinalIgnoreCase) || this.Valor.Equals(outro.Valor, StringComparison.OrdinalIgnoreCase))
            {
                return 1;
            }
            return 0;
        }

        
        /// <summary>
        /// A non-null argument replaces this instance's CodTemplatesMensagens. Cod is not copied
        /// onto the entity.
        /// </summary>
        public TAB_TemplatesMensagensComponentes MapearEntidade(int? codTemplatesMensagens = null)
        {
            return new TAB_TemplatesMensagensComponentes() {
                Nome=Nome,
                Valor=Valor,
                CodTemplatesMensagens=codTemplatesMensagens ?? CodTemplatesMensagens,
                TipoComponente=TipoComponente
                
            };
            
        }
    }
}
