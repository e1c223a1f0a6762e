// Stand-in for Aspose.Pdf.Document, written from the callers in VALVIRIO.SystemDrawing (ReportManeger: open from a
// path or a stream, pages, merge, optimize, save back to the stream or to a path;
// PrintPreviewDialog: pages to images). PDFsharp holds the document.
using System;
using System.IO;
using PdfSharp.Pdf;
using PdfSharp.Pdf.IO;

namespace Aspose.Pdf
{
    public class Document : IDisposable
    {
        private readonly Stream _stream;
        private byte[] _content;
        private bool _readOnly;

        public Document(string filename)
        {
            Open(File.ReadAllBytes(filename));
        }

        // Save() writes back to this stream.
        public Document(Stream input)
        {
            _stream = input;
            MemoryStream copy = new MemoryStream();
            input.Position = 0;
            input.CopyTo(copy);
            Open(copy.ToArray());
        }

        internal PdfDocument Pdf { get; private set; }

        public PageCollection Pages { get; private set; }

        // A document protected by an owner password is opened for reading only: its pages can be
        // read, drawn and copied into another document, as ReportManeger does with attached PDFs.
        private void Open(byte[] content)
        {
            FontResolver.Install();
            _content = content;
            try
            {
                Pdf = PdfReader.Open(new MemoryStream(content), PdfDocumentOpenMode.Modify);
                _readOnly = false;
            }
            catch (PdfReaderException)
            {
                Pdf = PdfReader.Open(new MemoryStream(content), PdfDocumentOpenMode.Import);
                _readOnly = true;
            }
            Pages = new PageCollection(this);
        }

        // The document as it is now, opened again for PDFsharp to import pages from.
        internal PdfDocument OpenForImport()
        {
            return PdfReader.Open(new MemoryStream(Content()), PdfDocumentOpenMode.Import);
        }

        // The document's bytes as it is now.
        internal byte[] Content()
        {
            return _readOnly ? _content : ToBytes();
        }

        // Saves the document and reopens it from what was saved, so it can be changed and saved again.
        internal byte[] ToBytes()
        {
            MemoryStream output = new MemoryStream();
            Pdf.Save(output, false);
            byte[] content = output.ToArray();
            if (!Pdf.SecuritySettings.IsEncrypted) Open(content);
            return content;
        }

        public void Save()
        {
            if (_stream == null) throw new InvalidOperationException("The document was not opened from a stream.");
            byte[] content = ToBytes();
            _stream.Position = 0;
            _stream.SetLength(0);
            _stream.Write(content, 0, content.Length);
            _stream.Flush();
        }

        public void Save(string outputFileName)
        {
            File.WriteAllBytes(outputFileName, ToBytes());
        }

        // PDFsharp writes only the objects that the pages reach; compressing the content streams
        // is the optimization it offers.
        public void OptimizeResources(OptimizationOptions strategy)
        {
            Pdf.Options.CompressContentStreams = true;
        }

        public void Dispose()
        {
            if (Pdf != null) Pdf.Dispose();
            Pdf = null;
        }

        public class OptimizationOptions
        {
            public bool LinkDuplcateStreams { get; set; }
            public bool RemoveUnusedObjects { get; set; }
            public bool RemoveUnusedStreams { get; set; }
            public bool UnembedFonts { get; set; }
        }
    }
}
