/*
 * Holds helpers for option lists: an attribute that ties enum members to menu modules, a check of
 * those modules against the active plan, and a color item whose hex code becomes a Color.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Web.UI.WebControls;
using AtualizacaoDataBase.Enumerados;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes
{
    public class ModulosHelperAttribute : Attribute
    {
        public ModuloMenuEnum.ModuloMenu[] _modulo { get; set; }

        public ModulosHelperAttribute(params ModuloMenuEnum.ModuloMenu[] modulo)
        {
            this._modulo = modulo;
        }
    }

    public class ModuloAtivo
    {
        public DataBaseEntities _db { get; set; }

        public ModuloAtivo(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Returns true when the member has no ModulosHelperAttribute, or when any module listed in
        /// any such attribute makes ConfGeral.PlanoAtivo return true. The database context comes
        /// from the constructor or is created there.
        /// </summary>
        public bool VerificaModuloAtivo<T>(T item) where T : Enum
        {
            var fieldInfo = item.GetType().GetField(item.ToString());

            var attributes = fieldInfo.GetCustomAttributes(
                typeof(ModulosHelperAttribute), false) as ModulosHelperAttribute[];

            return !(attributes == null || !attributes.Any(x => x._modulo.Any(y => _db.ConfGeral.PlanoAtivo(y)))) || attributes.Length == 0;

        }
    }

    public class RadComboBoxCoresItem
    {
        public int Cod { get; set; }

        public string Descricao { get; set; }

        public string CorHexadecimal { get; set; }

        /// <summary>
        /// The '#' is added here, so CorHexadecimal holds only the hex digits, e.g. "FF0000".
        /// </summary>
        public Color Cor => ColorTranslator.FromHtml("#" + CorHexadecimal);

    }

    public class RadComboBoxCoresParametros : Attribute
    {
        public string CorHexadecimal { get; set; }
    }
}
