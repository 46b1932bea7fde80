// Stands in for LicenceInfo, the product's licence flags, which are absent. It answers the most
// restricted licence: Viewer, the lowest tier that the checks know, is true; Standard, Professional
// and Premium are false. Nothing here raises the tier. IsPortable is whatever the program's own
// code sets (SipServerComm's SetPortable), false until then.
// A module for Visual Basic (StandardModule), since callers read its members also unqualified
// under "Imports LicenceInfo".
using Microsoft.VisualBasic.CompilerServices;
using LicenceInfo.Information;

namespace LicenceInfo
{
    [StandardModule]
    public static class LicenceInfo
    {
        private const Licences Licence = Licences.Viewer;

        public static bool IsPortable { get; set; }

        public static bool IsViewer { get { return Licence == Licences.Viewer; } }
        public static bool IsStandard { get { return Licence == Licences.Standard; } }
        public static bool IsProfessional { get { return Licence == Licences.Professional; } }
        public static bool IsPremium { get { return Licence == Licences.Premium; } }
    }
}

namespace LicenceInfo.Information
{
    // The licence tiers, lowest first.
    public enum Licences
    {
        Viewer,
        Standard,
        Professional,
        Premium
    }
}
