// Small working replacement for the content-inspector API of the Mime-Detective package as the code calls it (the
// served version names its default definitions DefaultDefinitions, not Definitions.Default): a file type is known by
// the bytes it starts with.
using MimeDetective.Engine;
using MimeDetective.Storage;
using System;
using System.Collections.Generic;
using System.Linq;

namespace MimeDetective.Storage
{
    /// <summary>
    /// A file type: the bytes found at Offset in its files, its usual extensions and its MIME type.
    /// </summary>
    public class Definition
    {
        public Definition(string mimeType, byte[] signature, params string[] extensions) : this(mimeType, 0, signature, extensions) { }

        public Definition(string mimeType, int offset, byte[] signature, params string[] extensions)
        {
            MimeType = mimeType;
            Offset = offset;
            Signature = signature;
            Extensions = extensions;
        }

        public string MimeType { get; private set; }
        public int Offset { get; private set; }
        public byte[] Signature { get; private set; }
        public string[] Extensions { get; private set; }
    }
}

namespace MimeDetective.Definitions
{
    public static class Default
    {
        /// <summary>
        /// Signatures of the common document, image, archive and media types.
        /// </summary>
        public static IList<Definition> All()
        {
            // Only these sixteen signatures are known, so a file of any other type gives no match
            // in this stub, where the package's default definitions recognise many more types.
            return new List<Definition>
            {
                new Definition("application/pdf", new byte[] { 0x25, 0x50, 0x44, 0x46 }, "pdf"),
                new Definition("image/png", new byte[] { 0x89, 0x50, 0x4E, 0x47, 0x0D, 0x0A, 0x1A, 0x0A }, "png"),
                new Definition("image/jpeg", new byte[] { 0xFF, 0xD8, 0xFF }, "jpg", "jpeg"),
                new Definition("image/gif", new byte[] { 0x47, 0x49, 0x46, 0x38 }, "gif"),
                new Definition("image/bmp", new byte[] { 0x42, 0x4D }, "bmp"),
                new Definition("image/tiff", new byte[] { 0x49, 0x49, 0x2A, 0x00 }, "tif", "tiff"),
                new Definition("image/tiff", new byte[] { 0x4D, 0x4D, 0x00, 0x2A }, "tif", "tiff"),
                new Definition("image/webp", 8, new byte[] { 0x57, 0x45, 0x42, 0x50 }, "webp"),
                new Definition("application/zip", new byte[] { 0x50, 0x4B, 0x03, 0x04 }, "zip"),
                new Definition("application/x-rar-compressed", new byte[] { 0x52, 0x61, 0x72, 0x21, 0x1A, 0x07 }, "rar"),
                new Definition("application/x-7z-compressed", new byte[] { 0x37, 0x7A, 0xBC, 0xAF, 0x27, 0x1C }, "7z"),
                new Definition("application/gzip", new byte[] { 0x1F, 0x8B }, "gz"),
                new Definition("application/rtf", new byte[] { 0x7B, 0x5C, 0x72, 0x74, 0x66 }, "rtf"),
                new Definition("application/xml", new byte[] { 0x3C, 0x3F, 0x78, 0x6D, 0x6C }, "xml"),
                new Definition("audio/mpeg", new byte[] { 0x49, 0x44, 0x33 }, "mp3"),
                new Definition("video/mp4", 4, new byte[] { 0x66, 0x74, 0x79, 0x70 }, "mp4"),
            };
        }
    }
}

namespace MimeDetective.Engine
{
    public class DefinitionMatch
    {
        public DefinitionMatch(Definition definition) { Definition = definition; }
        public Definition Definition { get; private set; }
    }

    public class FileExtensionMatch
    {
        public string Extension { get; set; }
    }

    public class MimeTypeMatch
    {
        public string MimeType { get; set; }
    }
}

namespace MimeDetective
{
    public class ContentInspector
    {
        private readonly IList<Definition> definitions;

        internal ContentInspector(IList<Definition> definitions) { this.definitions = definitions; }

        /// <summary>
        /// The definitions whose signature the content holds, longest signature first.
        /// </summary>
        public DefinitionMatch[] Inspect(byte[] content)
        {
            return definitions
                .Where(d => content != null && content.Length >= d.Offset + d.Signature.Length
                    && content.Skip(d.Offset).Take(d.Signature.Length).SequenceEqual(d.Signature))
                .OrderByDescending(d => d.Signature.Length)
                .Select(d => new DefinitionMatch(d))
                .ToArray();
        }
    }

    public class ContentInspectorBuilder
    {
        public IList<Definition> Definitions { get; set; }

        public ContentInspector Build()
        {
            return new ContentInspector(Definitions ?? MimeDetective.Definitions.Default.All());
        }
    }

    public static class DefinitionMatchExtensions
    {
        public static FileExtensionMatch[] ByFileExtension(this DefinitionMatch[] matches)
        {
            return matches.SelectMany(m => m.Definition.Extensions).Distinct()
                .Select(e => new FileExtensionMatch { Extension = e }).ToArray();
        }

        public static MimeTypeMatch[] ByMimeType(this DefinitionMatch[] matches)
        {
            return matches.Select(m => m.Definition.MimeType).Distinct()
                .Select(t => new MimeTypeMatch { MimeType = t }).ToArray();
        }
    }
}
