/// <summary>
/// Provides the label texts for the exported document, most of them looked up in the localisation
/// database by a numeric key on every access, so nothing is cached and each read reflects the
/// current language. Many labels append a colon so they can serve as field captions. Some keys back
/// several labels: key 72 gives LegalStatusFamily and LegalStatusShort unchanged and LegalStatus
/// with a colon, and key 2419 gives FilingDate plain and AppNoDate with a colon. PDFLink is a fixed
/// literal that is not localised.
/// </summary>
public static class WordStrings
{
    public static string PDFLink
    {
        get
        {
            return "PDF";
        }

    }
    public static string AddtionalFields
    {
        get { return LngSelect.LocalisationDb.GetLng(1772); }
    }
    public static string AppNoDate
    {
        get { return LngSelect.LocalisationDb.GetLng(2419) + ":"; }
    }
    public static string OppositionDate
    {
        get { return LngSelect.LocalisationDb.GetLng(5032) + ":"; }
    }
    public static string PubNoDate
    {
        get { return LngSelect.LocalisationDb.GetLng(1863) + ":"; }
    }
    public static string PrioNoDate
    {
        get { return LngSelect.LocalisationDb.GetLng(2450) + ":"; }
    }
    public static string LegalStatusFamily
    {
        get { return LngSelect.LocalisationDb.GetLng(72); }
    }
    public static string LegalStatus
    {
        get { return LngSelect.LocalisationDb.GetLng(72) + ":"; }
    }
    public static string Applicant
    {
        get { return LngSelect.LocalisationDb.GetLng(120) + ":"; }
    }
    public static string ApplicantPlural
    {
        get { return LngSelect.LocalisationDb.GetLng(78) + ":"; }
    }
    public static string Inventor
    {
        get { return LngSelect.LocalisationDb.GetLng(828) + ":"; }
    }
    public static string InventorPlural
    {
        get { return LngSelect.LocalisationDb.GetLng(79) + ":"; }
    }
    public static string IPC
    {
        get { return LngSelect.LocalisationDb.GetLng(1771) + ":"; }
    }
    public static string CPC
    {
        get { return LngSelect.LocalisationDb.GetLng(7090) + ":"; }
    }
    public static string LinkAltText
    {
        get { return LngSelect.LocalisationDb.GetLng(7100); }
    }
    public static string ZenvaTec
    {
        get { return LngSelect.LocalisationDb.GetLng(1100); }
    }
    public static string PubNo
    {
        get { return LngSelect.LocalisationDb.GetLng(7102); }
    }
    public static string PubDate
    {
        get { return LngSelect.LocalisationDb.GetLng(2420); }
    }

    public static string FilingDate
    {
        get { return LngSelect.LocalisationDb.GetLng(2419); }
    }

    public static string LegalStatusShort
    {
        get { return LngSelect.LocalisationDb.GetLng(72); }
    }
    /// <summary>
    /// Puts the count before the localised word with one space between them; for example, More(3)
    /// returns "3 " followed by the text for key 7101.
    /// </summary>
    public static string More(int cnt) { return cnt.ToString() + " " + LngSelect.LocalisationDb.GetLng(7101); }
    public static string Comments
    {
        get { return LngSelect.LocalisationDb.GetLng(7113); }
    }
    public static string CorporateAbstract
    {
        get { return LngSelect.LocalisationDb.GetLng(2429); }
    }

    public static string Abstract
    {
        get { return LngSelect.LocalisationDb.GetLng(81); }
    }
    public static string Claim
    {
        get { return LngSelect.LocalisationDb.GetLng(2235); }
    }
    public static string Description
    {
        get { return LngSelect.LocalisationDb.GetLng(65); }
    }
    public static string Image
    {
        get { return LngSelect.LocalisationDb.GetLng(1350); }
    }
}
