/*
 * Tests ZipFile_Ionic and the GZipStream helper by compressing into a temporary folder, extracting
 * again and reading the files back. xUnit builds a new instance for each test, so the field
 * initializer and constructor give each test its own folder holding origem/sub/nota.xml and
 * origem/erro.log, and Dispose removes it afterwards. The directory tests pin down the archive
 * layout: a single folder's contents land at the top of the zip, while the list overload roots
 * each folder under its own name.
 */
using System;
using System.IO;
using Evvavex.Compression;
using Xunit;

namespace Evvavex.Compression.Tests
{
    public class CompressaoTests : IDisposable
    {
        /// <summary>
        /// A GUID in N format (32 hex digits, no hyphens) keeps the folders of separate test
        /// instances apart.
        /// </summary>
        private readonly string _pasta = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));

        public CompressaoTests()
        {
            Directory.CreateDirectory(Path.Combine(_pasta, "origem", "sub"));
            File.WriteAllText(Path.Combine(_pasta, "origem", "sub", "nota.xml"), "<nota/>");
            File.WriteAllText(Path.Combine(_pasta, "origem", "erro.log"), "x");
        }

        public void Dispose()
        {
            // A recursive delete is needed because the folder holds files and subfolders.
            Directory.Delete(_pasta, true);
        }

        [Fact]
        public void CompactaPastaSemAsExcecoesEDescompacta()
        {
            string zip = Path.Combine(_pasta, "backup.zip");
            string destino = Path.Combine(_pasta, "destino");

            // The third argument excludes matching files; the returned text is the error, which is
            // empty on success.
            string erro = new ZipFile_Ionic().CompressDirectory(Path.Combine(_pasta, "origem"), zip, "*.log");
            new ZipFile_Ionic().DecompressFile(zip, destino);

            Assert.Equal(string.Empty, erro);
            // The contents of origem sit at the zip root, so sub appears directly under destino.
            Assert.Equal("<nota/>", File.ReadAllText(Path.Combine(destino, "sub", "nota.xml")));
            Assert.False(File.Exists(Path.Combine(destino, "erro.log")));
        }

        [Fact]
        public void ExcecaoDePastaNaoTiraPastaCujoNomeTerminaIgual()
        {
            Directory.CreateDirectory(Path.Combine(_pasta, "origem", "bin"));
            Directory.CreateDirectory(Path.Combine(_pasta, "origem", "robin"));
            File.WriteAllText(Path.Combine(_pasta, "origem", "bin", "a.dll"), "a");
            File.WriteAllText(Path.Combine(_pasta, "origem", "robin", "b.txt"), "b");
            string zip = Path.Combine(_pasta, "backup.zip");
            string destino = Path.Combine(_pasta, "destino");

            // Excluding bin drops that folder alone: robin, whose name merely ends in bin, stays
            // in the archive.
            new ZipFile_Ionic().CompressDirectory(Path.Combine(_pasta, "origem"), zip, "bin");
            new ZipFile_Ionic().DecompressFile(zip, destino);

            Assert.False(File.Exists(Path.Combine(destino, "bin", "a.dll")));
            Assert.Equal("b", File.ReadAllText(Path.Combine(destino, "robin", "b.txt")));
        }

        [Fact]
        public void CompactaVariasPastasComONomeDeCadaUma()
        {
            Directory.CreateDirectory(Path.Combine(_pasta, "outra", "sub"));
            File.WriteAllText(Path.Combine(_pasta, "outra", "sub", "nota.xml"), "<outra/>");
            string zip = Path.Combine(_pasta, "backup.zip");
            string destino = Path.Combine(_pasta, "destino");

            string erro = new ZipFile_Ionic().CompressDirectory(new System.Collections.Generic.List<string> { Path.Combine(_pasta, "origem"), Path.Combine(_pasta, "outra") }, zip, "");
            Assert.Equal(string.Empty, erro);
            new ZipFile_Ionic().DecompressFile(zip, destino);

            Assert.Equal("<nota/>", File.ReadAllText(Path.Combine(destino, "origem", "sub", "nota.xml")));
            // With several folders, each keeps its own name as the top entry, unlike the
            // single-folder call above.
            Assert.Equal("<outra/>", File.ReadAllText(Path.Combine(destino, "outra", "sub", "nota.xml")));
        }

        [Fact]
        public void CompactaArquivoEDescompacta()
        {
            string zip = Path.Combine(_pasta, "nota.zip");
            // A single file is stored at the zip root, so it extracts straight into saida.
            new ZipFile_Ionic().CompressFile(Path.Combine(_pasta, "origem", "sub", "nota.xml"), zip);
            new ZipFile_Ionic().DecompressFile(zip, Path.Combine(_pasta, "saida"));

            Assert.Equal("<nota/>", File.ReadAllText(Path.Combine(_pasta, "saida", "nota.xml")));
        }

        [Fact]
        public void CompactaArquivoDeNovoNoMesmoZipTrocaAEntrada()
        {
            string zip = Path.Combine(_pasta, "nota.zip");
            string arquivo = Path.Combine(_pasta, "origem", "sub", "nota.xml");
            new ZipFile_Ionic().CompressFile(arquivo, zip);
            File.WriteAllText(arquivo, "<nova/>");
            // Compressing the same file into an existing zip replaces the entry, so extraction
            // yields the new content.
            new ZipFile_Ionic().CompressFile(arquivo, zip);
            new ZipFile_Ionic().DecompressFile(zip, Path.Combine(_pasta, "saida"));

            Assert.Equal("<nova/>", File.ReadAllText(Path.Combine(_pasta, "saida", "nota.xml")));
        }

        [Fact]
        public void GZipDeTextoIdaEVolta()
        {
            var gzip = new GZipStream();
            // The accented characters check that compressing and decompressing use the same text
            // encoding.
            Assert.Equal("ação", gzip.DecompressString(gzip.CompressString("ação")));
        }
    }
}
