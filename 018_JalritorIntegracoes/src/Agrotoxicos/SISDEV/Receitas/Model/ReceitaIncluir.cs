/*
 * Body of the registration POST: the agronomist's CPF, the ART and prescription numbers, and one
 * itens entry per diagnosis. MontaJsonCadastro fills it from a Receita.
 */
using Newtonsoft.Json;
using System.Collections.Generic;

namespace Jalritor.Integracoes.Agrotoxicos.SISDEV.Receitas.Model
{
    class ReceitaIncluir
    {
        public ReceitaIncluir()
        {
            // The list is created here so that MontaJsonCadastro can add items without first
            // checking for null.
            this.itens = new List<itens>();
        }

        public string cpfAgronomo { get; set; }
        public string nrArt { get; set; }
        public string nrReceita { get; set; }
        public List<itens> itens { get; set; }
    }

    public class itens
    {
        public int codRegMapaAgrotoxico { get; set; }
        public int codUnidadeMedida { get; set; }
        public int codTipoAplicacao { get; set; }
        /// <summary>
        /// Nullable so that a culture code of 0 can be sent as null.
        /// </summary>
        public int? codCultura { get; set; }
        public int codPraga { get; set; }
        public decimal quantidade { get; set; }
        public decimal areaTratada { get; set; }
    }

}
