// Stands in for SecureBlackbox's SBPGPConstants (EldoS SecureBlackbox, not served): the constants
// that the callers use.
namespace SBPGPConstants
{
    public enum TSBPGPProtectionType
    {
        ptLow
    }
}
