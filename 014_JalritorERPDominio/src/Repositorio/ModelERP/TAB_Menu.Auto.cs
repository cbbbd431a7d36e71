/*
 * Entity shape for a menu entry: its target page, display flags, order, icon and image, required
 * type and optional subtype, plus the access and user-menu records that reference it. Its key Cod
 * is marked as not generated by the database, so it must be assigned before saving.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.Core.Objects.DataClasses;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Menu
    {
        // Qualquer regra de validação deve ser codificada em TAB_Menu.cs e não aqui.

        public TAB_Menu()
        {
            // The three collections start empty rather than null, so records can be added to a new
            // menu without initialising them first.
            this.TAB_Acessos = new HashSet<TAB_Acessos>();
            this.TAB_UsuariosAcessos = new HashSet<TAB_UsuariosAcessos>();
            this.TAB_UsuariosMenu = new HashSet<TAB_UsuariosMenu>();
        }

        // Propriedades principais
        [DatabaseGenerated(DatabaseGeneratedOption.None)]
        public int Cod { get; set; }

        // Propriedades 
        public int CodMenuSelecionar { get; set; }
        public string Descricao { get; set; }
        public string PaginaChamar { get; set; }
        public bool Ativo { get; set; }
        public bool Visivel { get; set; }
        public int Ordem { get; set; }
        public string ToolTipTop { get; set; }
        public string Icone { get; set; }
        public string Imagem { get; set; }
        public bool Mosaico { get; set; }
        public int CodMenuTipo { get; set; }
        /// <summary>
        /// Nullable, so a menu may have no subtype, matching the optional TAB_MenuSubTipo
        /// navigation, while CodMenuTipo is always required.
        /// </summary>
        public Nullable<int> CodMenuSubTipo { get; set; }
        
        // Propriedades relacionadas (chave estrangeira)
        public virtual TAB_MenuSubTipo TAB_MenuSubTipo { get; set; }
        public virtual TAB_MenuTipo TAB_MenuTipo { get; set; }
        public virtual ICollection<TAB_Acessos> TAB_Acessos { get; set; }
        public virtual ICollection<TAB_UsuariosAcessos> TAB_UsuariosAcessos { get; set; }
        public virtual ICollection<TAB_UsuariosMenu> TAB_UsuariosMenu { get; set; }
    }
}
