/*
 * Builds two fixtures for NF-e tests: a self-signed RSA certificate that exists only in memory,
 * and an NFe entity with one item and one payment. Certificado makes a key pair and signs a
 * certificate whose issuer and subject are the same name. It then wraps the key and certificate in
 * a PKCS#12 blob, which X509Certificate2 loads back together with its private key. Nota fills the
 * header, issuer, recipient, totals, item and payment so that their amounts agree. Only the
 * printing type depends on the document model passed in.
 */
using System;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using Jalritor.NF_e.Entidade;
using Org.BouncyCastle.Asn1.X509;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Crypto.Generators;
using Org.BouncyCastle.Crypto.Operators;
using Org.BouncyCastle.Math;
using Org.BouncyCastle.Pkcs;
using Org.BouncyCastle.Security;
using Org.BouncyCastle.X509;

namespace Jalritor.NF_e.Tests
{
    /// <summary>
    /// A test company certificate made on the spot, and an invoice of one item filled the way the
    /// ERP and the PDV fill the entity.
    /// </summary>
    internal static class NotaTeste
    {
        /// <summary>
        /// Nothing is cached: each call generates a new 2048-bit key pair and a new serial, so
        /// every caller gets its own certificate.
        /// </summary>
        public static X509Certificate2 Certificado()
        {
            var random = new SecureRandom();
            var geradorChaves = new RsaKeyPairGenerator();
            geradorChaves.Init(new KeyGenerationParameters(random, 2048));
            var chaves = geradorChaves.GenerateKeyPair();

            var nome = new X509Name("CN=EMPRESA TESTE LTDA:61099008000141");
            var gerador = new X509V3CertificateGenerator();
            // The serial is a random 120-bit probable prime, which keeps it positive and lets it
            // change from run to run.
            gerador.SetSerialNumber(BigInteger.ProbablePrime(120, random));
            gerador.SetIssuerDN(nome);
            gerador.SetSubjectDN(nome);
            // Validity starts one day back, so the certificate is already valid on a machine whose
            // clock differs a little, and it ends one year ahead.
            gerador.SetNotBefore(DateTime.UtcNow.AddDays(-1));
            gerador.SetNotAfter(DateTime.UtcNow.AddYears(1));
            gerador.SetPublicKey(chaves.Public);
            // The certificate is signed with its own private key, and issuer and subject are the
            // same name, so it is self-signed.
            var certificado = gerador.Generate(new Asn1SignatureFactory("SHA256WITHRSA", chaves.Private, random));

            var pfx = new Pkcs12StoreBuilder().Build();
            // The key entry pairs the private key with its one-certificate chain under one alias;
            // without a key entry, the loaded certificate would carry no private key.
            pfx.SetKeyEntry("teste", new AsymmetricKeyEntry(chaves.Private), new[] { new X509CertificateEntry(certificado) });
            using (var bytes = new MemoryStream())
            {
                // The PFX is saved with the same password that opens it on the next line.
                pfx.Save(bytes, "teste".ToCharArray(), random);
                // Exportable lets the private key be exported again from the loaded certificate.
                return new X509Certificate2(bytes.ToArray(), "teste", X509KeyStorageFlags.Exportable);
            }
        }

        /// <summary>
        /// Model 65 gets printing type 4 and any other model gets type 1; every other field is the
        /// same for both models.
        /// </summary>
        public static NFe Nota(string modelo)
        {
            var nfe = new NFe
            {
                TransmitirNFe4_00 = true,
                nrLote = "1",
                FusoHorario = "-03:00",
                CSC_EmpresaContribuinte = "0123456789",
                CodIdToken = "000001",
                Ide_CodUFEmitente = 35,
                Ide_NaturezaOperacao = "VENDA DE MERCADORIA",
                Ide_ModeloDocumento = modelo,
                Ide_Serie = 1,
                Ide_NumeroNF = 1234,
                Ide_DataHoraEmissao = new DateTime(2026, 3, 15, 10, 0, 0),
                Ide_DataHoraSaidaEntrada = new DateTime(2026, 3, 15, 10, 0, 0),
                Ide_TipoOperacao = 1,
                Ide_IdentLocalDestino = 1,
                Ide_CodMunicipioGerador = 3550308,
                Ide_TipoEmissao = 1,
                Ide_TipoImpressao = modelo == "65" ? 4 : 1,
                Ide_Ambiente = 2,
                Ide_FinalidadeNFe = 1,
                Ide_ProcessoNFe = 0,
                Ide_VersaoProcesso = "1.0",
                Ide_Final = 1,
                Ide_Presencial = 1,
                Emit_CNPJ = "61099008000141",
                Emit_CPF = "",
                Emit_NomeRazaoSocial = "EMPRESA TESTE LTDA",
                Emit_NomeFantasia = "EMPRESA TESTE",
                Emit_Logradouro = "RUA DAS FLORES",
                Emit_Numero = "100",
                Emit_Bairro = "CENTRO",
                Emit_Complemento = "",
                Emit_NomeMunicipio = "SAO PAULO",
                Emit_CodMunicipio = 3550308,
                Emit_SiglaUF = "SP",
                Emit_CEP = "01001000",
                Emit_CodPais = 1058,
                Emit_DDD = "11",
                Emit_Telefone = "33334444",
                Emit_InscricaoEstadual = "111111111111",
                Emit_InscricaoMunicipal = "",
                Emit_CodigoRegimeTributario = 1,
                Dest_CNPJ = "",
                Dest_CPF = "12345678909",
                Dest_NomeRazaoSocial = "CONSUMIDOR TESTE",
                Dest_Logradouro = "AV PAULISTA",
                Dest_Numero = "1000",
                Dest_Bairro = "BELA VISTA",
                Dest_Complemento = "",
                Dest_CodMunicipio = 3550308,
                Dest_NomeMunicipio = "SAO PAULO",
                Dest_SiglaUF = "SP",
                Dest_CEP = "01310100",
                Dest_CodPais = 1058,
                Dest_NomePais = "BRASIL",
                Dest_IndicadorIE = 9,
                Trans_ModoFrete = 9,
                Icms_ValorTotalProdServicos = 21m,
                Icms_ValorNF = 21m,
                Info_Complementares = "PEDIDO 77"
            };
            // There is one item: 2 units at 10.5 make 21, which equals the product total and note
            // value set above and the payment below.
            nfe.ListaItens.Add(new NFeItem
            {
                NumeroSequencialItem = 1,
                Prod_Codigo = "7",
                Prod_CodigoEAN = "",
                Prod_Descricao = "ARROZ TIPO 1 5KG",
                Prod_NCM = "10063021",
                Prod_CFOP = 5102,
                Prod_UnidadeComercial = "UN",
                Prod_UnidadeTributavel = "UN",
                Prod_QuantidadeComercial = 2m,
                Prod_QuantidadeTributavel = 2m,
                Prod_ValorUnitario = 10.5m,
                Prod_ValorUnitarioTrib = 10.5m,
                Prod_ValorTotalProdutos = 21m,
                Prod_IndicadorTotal = 1,
                Prod_IcmsOrig = 0,
                Prod_IcmsCst = 102,
                Prod_IpiCST = -1,
                Prod_PisCst = 7,
                Prod_CofinsCst = 7
            });
            // A single payment of 21 covers the note value exactly.
            nfe.ListaFormasPagamento.Add(new NFeFormaPagamento { FormaPagamento = 1, Valor = 21m });
            return nfe;
        }
    }
}
