// Stands in for SecureBlackbox's SBUtils (EldoS SecureBlackbox, not served): only the licence call
// that the callers make. The key is kept in their code as it is; this replacement checks no key.
namespace SBUtils
{
    public static class __Global
    {
        public static void SetLicenseKey(string key)
        {
        }
    }
}
