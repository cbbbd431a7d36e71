using System;
using System.Collections.Generic;
using System.Linq;
using AtualizacaoDataBase.Enumerados;
using Evvavex.Cryptography.Aes;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ConfiguradorGeral
    {
        private List<int> _modulosPlanoContratado;

        /// <summary>
        /// Whether the contracted plan holds the module. The plan (PlanoContratado) is kept
        /// encrypted; its text is '#'-separated fields, field 0 the client code and field 3 the
        /// comma-separated module codes (the ModuloMenu values). A plan that cannot be read holds
        /// no module.
        /// </summary>
        public bool PlanoAtivo(ModuloMenuEnum.ModuloMenu modulo)
        {
            if (_modulosPlanoContratado == null)
                _modulosPlanoContratado = ModulosPlanoContratado(PlanoContratado);

            return _modulosPlanoContratado.Contains((int)modulo);
        }

        private static List<int> ModulosPlanoContratado(string planoContratado)
        {
            if (string.IsNullOrEmpty(planoContratado))
                return new List<int>();

            string[] campos;
            try
            {
                campos = AesHelper.DecryptText(planoContratado).Split('#');
            }
            catch (Exception ex) when (ex is FormatException || ex is System.Security.Cryptography.CryptographicException)
            {
                return new List<int>();
            }

            if (campos.Length < 4 || string.IsNullOrEmpty(campos[3]))
                return new List<int>();

            return campos[3].Split(',').Select(int.Parse).ToList();
        }
    }
}
