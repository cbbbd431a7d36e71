/*
 * Builds a one-element array of software house records holding hard-coded registration, contact,
 * phone and e-mail data.
 */
using System.Collections.Generic;
using Jalritor.EFDReinf.Entidade;

namespace Jalritor.EFDReinf
{
    public class SoftwareHouse
    {
        /// <summary>
        /// The array built here is discarded, so callers must call CarregaSoftwareHouses to obtain
        /// it.
        /// </summary>
        public SoftwareHouse()
        {
            CarregaSoftwareHouses();
        }

        /// <summary>
        /// Each call creates a fresh list and entity, so returned arrays share no objects.
        /// </summary>
        public Entidade.SoftwareHouse[] CarregaSoftwareHouses()
        {
            List<Entidade.SoftwareHouse> Lista = new List<Entidade.SoftwareHouse>();
            Entidade.SoftwareHouse tSoftwareHouse = new Entidade.SoftwareHouse();
            tSoftwareHouse.CNPJ = "11222333000181";
            tSoftwareHouse.Razao = "EMPRESA EXEMPLO S.A.";
            tSoftwareHouse.Contato = "Direção";
            tSoftwareHouse.Telefone = "11 5555 0100";
            tSoftwareHouse.Email = "contato@softwarehouse.example";

            Lista.Add(tSoftwareHouse);

            return (Lista.ToArray());
        }
    }
}
