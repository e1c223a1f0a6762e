// Part of the Aspose stand-in: the fonts PDFsharp draws with. PDFsharp finds no system fonts off
// Windows, so every family name is mapped to a DejaVu face installed on this machine
// (fonts-dejavu-core: Sans, Serif, Sans Mono; bold and italic where the file exists).
using System;
using System.Collections.Generic;
using System.IO;
using PdfSharp.Fonts;

namespace Aspose
{
    internal class FontResolver : IFontResolver
    {
        private static readonly string[] FontFolders = { "/usr/share/fonts", "/usr/local/share/fonts", Environment.GetFolderPath(Environment.SpecialFolder.Fonts) };
        private readonly Dictionary<string, string> _files = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        // Sets this resolver once for the process, unless another one is already set.
        internal static void Install()
        {
            lock (FontFolders)
            {
                if (GlobalFontSettings.FontResolver == null) GlobalFontSettings.FontResolver = new FontResolver();
            }
        }

        private FontResolver()
        {
            foreach (string folder in FontFolders)
            {
                if (string.IsNullOrEmpty(folder) || !Directory.Exists(folder)) continue;
                foreach (string file in Directory.GetFiles(folder, "DejaVu*.ttf", SearchOption.AllDirectories))
                {
                    string face = Path.GetFileNameWithoutExtension(file);
                    if (!_files.ContainsKey(face)) _files.Add(face, file);
                }
            }
        }

        public FontResolverInfo ResolveTypeface(string familyName, bool isBold, bool isItalic)
        {
            string name = (familyName ?? "").ToLowerInvariant();
            string family = name.Contains("mono") || name.Contains("courier") ? "DejaVuSansMono"
                : name.Contains("serif") && !name.Contains("sans") || name.Contains("times") || name.Contains("mincho") ? "DejaVuSerif"
                : "DejaVuSans";
            string style = isBold && isItalic ? "-BoldOblique" : isBold ? "-Bold" : isItalic ? "-Oblique" : "";
            if (family == "DejaVuSerif" && isItalic) style = style.Replace("Oblique", "Italic");
            string face = family + style;
            if (_files.ContainsKey(face)) return new FontResolverInfo(face);
            if (_files.ContainsKey(family)) return new FontResolverInfo(family, isBold, isItalic);
            if (_files.ContainsKey("DejaVuSans")) return new FontResolverInfo("DejaVuSans", isBold, isItalic);
            throw new FileNotFoundException("No DejaVu font found under " + string.Join(", ", FontFolders) + " (install fonts-dejavu-core).");
        }

        public byte[] GetFont(string faceName)
        {
            return File.ReadAllBytes(_files[faceName]);
        }
    }
}
