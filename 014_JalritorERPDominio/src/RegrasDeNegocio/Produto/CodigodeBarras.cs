// The label barcode search the product search by barcode (ConsultaProdutoCodigoBarras) calls, written
// from its caller and from the label configurations (TAB_ConfiguradorCodigoBarrasEtiquetas) that the
// mobile app also receives: which length and leading digits a label has, and at which positions it
// carries the product code or reference, the grid/lot and the value.
using System;
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto
{
    public class CodigodeBarras
    {
        private readonly DataBaseEntities _db;

        public CodigodeBarras(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// Reads the code by the first label configuration it fits (its length, when set, and its
        /// leading digits, when set); null when it fits none. Positions are 1-based and inclusive;
        /// the value is read in cents. With a price type on the configuration and a value on the
        /// label, the unit price is the product's price of that type in the user's company and the
        /// quantity the value divided by it (a scale label priced by weight).
        /// </summary>
        public BuscaCodigodeBarras Buscar(string codigo)
        {
            if (string.IsNullOrWhiteSpace(codigo))
                return null;
            codigo = codigo.Trim();

            var configuracao = _db.TAB_ConfiguradorCodigoBarrasEtiquetas.AsNoTracking().OrderBy(c => c.Cod).ToList()
                .FirstOrDefault(c => (c.TamanhoCodigoBarras.GetValueOrDefault() <= 0 || c.TamanhoCodigoBarras == codigo.Length)
                                     && (string.IsNullOrEmpty(c.DigitoInicialCodigoBarras) || codigo.StartsWith(c.DigitoInicialCodigoBarras)));
            if (configuracao == null)
                return null;

            var etiqueta = new BuscaCodigodeBarras
            {
                BuscarPor = configuracao.BuscaPor,
                CodProdutosPrecosTipos = configuracao.CodProdutosPrecosTipos
            };
            if (configuracao.BuscaPor == CodigoBarrasEtiquetasBuscaPor.Referencia)
                etiqueta.Referencia = Trecho(codigo, configuracao.DigitoInicialReferencia, configuracao.DigitoFinalReferencia);
            else
                etiqueta.CodigoBarra = Trecho(codigo, configuracao.DigitoInicialProduto, configuracao.DigitoFinalProduto);

            string gradeLote = Trecho(codigo, configuracao.DigitoInicialGradeLote, configuracao.DigitoFinalGradeLote);
            if (!string.IsNullOrEmpty(gradeLote) && configuracao.ConverterGradeCodigoExterno.GetValueOrDefault())
            {
                var codGradeTipo = _db.TAB_ProdutosGradeTipoCodigosExterno.Where(g => g.CodigoExterno == gradeLote).Select(g => (int?)g.CodProdutosGradeTipo).FirstOrDefault();
                gradeLote = codGradeTipo.HasValue ? codGradeTipo.Value.ToString() : string.Empty;
            }
            etiqueta.LoteGrade = gradeLote;

            string valor = Trecho(codigo, configuracao.DigitoInicialValor, configuracao.DigitoFinalValor);
            if (valor.IsNumeric())
                etiqueta.ValorCodigoBarra = decimal.Parse(valor) / 100m;

            if (etiqueta.ValorCodigoBarra > 0 && configuracao.CodProdutosPrecosTipos.GetValueOrDefault() > 0 && etiqueta.CodigoBarra.IsNumeric())
            {
                int codProduto = int.Parse(etiqueta.CodigoBarra);
                int codEmpresa = _db.SessionUser?.CodEmpresa ?? 0;
                int codPrecoTipo = configuracao.CodProdutosPrecosTipos.Value;
                decimal? preco = _db.TAB_ProdutosPrecos.Where(p => p.CodProdutos == codProduto && p.CodEmpresas == codEmpresa && p.CodProdutosPrecosTipos == codPrecoTipo)
                                    .Select(p => p.Preco).FirstOrDefault();
                if (preco.GetValueOrDefault() > 0)
                {
                    etiqueta.ValorUnitario = preco;
                    etiqueta.QuantidadeProduto = Math.Round(etiqueta.ValorCodigoBarra / preco.Value, 3);
                }
            }
            return etiqueta;
        }

        private static string Trecho(string codigo, int? inicial, int? final)
        {
            int inicio = inicial.GetValueOrDefault();
            int fim = Math.Min(final.GetValueOrDefault(), codigo.Length);
            if (inicio <= 0 || fim < inicio)
                return string.Empty;
            return codigo.Substring(inicio - 1, fim - inicio + 1);
        }
    }
}
