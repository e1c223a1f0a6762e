// Stand-in for Aspose.Cells.License and Aspose.Pdf.License, as root.vb calls them:
// New License().SetLicense("<name>.lic"). The stand-in holds no licence key and accepts none:
// a missing file throws FileNotFoundException, any other file is refused; the caller swallows
// both, and nothing in the stand-in depends on a licence.
using System;
using System.IO;

namespace Aspose
{
    internal static class LicenseCheck
    {
        internal static void Refuse(string licenseName)
        {
            if (!File.Exists(licenseName)) throw new FileNotFoundException("Licence file not found.", licenseName);
            throw new InvalidOperationException("The licence " + licenseName + " is not accepted: this stand-in holds no licence key.");
        }
    }
}

namespace Aspose.Cells
{
    public class License
    {
        public void SetLicense(string licenseName)
        {
            Aspose.LicenseCheck.Refuse(licenseName);
        }
    }
}

namespace Aspose.Pdf
{
    public class License
    {
        public bool Embedded { get; set; }

        public void SetLicense(string licenseName)
        {
            Aspose.LicenseCheck.Refuse(licenseName);
        }
    }
}
